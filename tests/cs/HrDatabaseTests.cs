/*
 * Checks DBFramework's SQL helpers on a SQL Server database named by the HR_SQL_* variables. The
 * Schema field creates that database through master on first use and runs the HR schema file batch
 * by batch; every test then reuses the same DBFramework. The tests cover parameterised writes and
 * reads, table and field lookups, connection checks and the TAN counter. The counter is exercised
 * once through stored procedure stp_get_tan_value and once with that procedure dropped and then
 * restored from the schema file.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Belrevex.HR.Core;
using Belrevex.HR.Core.Models;
using Xunit;

namespace tests.cs
{
    /// <summary>
    /// The SQL helpers of Belrevex.HR.Core against the SQL Server stand-in (stubs/SqlServer), in a
    /// database with the HR schema file. Server, login and database from HR_SQL_SERVER, HR_SQL_USER,
    /// HR_SQL_PASSWORD, HR_SQL_DATABASE.
    /// </summary>
    public class HrDatabaseTests
    {
        /// <summary>
        /// Row type for GetList; its property names match the selected columns Id and Name.
        /// </summary>
        public class Row
        {
            public int Id { get; set; }
            public string Name { get; set; }
        }

        private static string Env(string name, string fallback) => Environment.GetEnvironmentVariable(name) ?? fallback;

        private static DBFramework Db(string password = null) => new DBFramework(Env("HR_SQL_SERVER", "127.0.0.1,14330"),
            Env("HR_SQL_USER", "sa"), password ?? Env("HR_SQL_PASSWORD", "Stand1n!"), Env("HR_SQL_DATABASE", "hr007test"));

        /// <summary>
        /// Lazy makes the create-and-schema work run once for the whole class, whichever test asks
        /// first.
        /// </summary>
        private static readonly Lazy<DBFramework> Schema = new Lazy<DBFramework>(() =>
        {
            var db = Db();
            // Connects to master with the same server and login, since the target database may not
            // exist yet.
            using (var master = new System.Data.SqlClient.SqlConnection(new System.Data.SqlClient.SqlConnectionStringBuilder(db.ToString()) { InitialCatalog = "master" }.ConnectionString))
            {
                master.Open();
                using (var cmd = master.CreateCommand())
                {
                    // DB_ID takes the name as a parameter, but CREATE DATABASE accepts no
                    // parameter for the name, so the name goes into the statement text in
                    // brackets.
                    cmd.CommandText = "IF DB_ID(@name) IS NULL CREATE DATABASE [" + db.Database + "]";
                    cmd.Parameters.AddWithValue("@name", db.Database);
                    cmd.ExecuteNonQuery();
                }
            }
            foreach (string batch in SchemaBatches()) db.ExecuteSQL(batch);
            return db;
        });

        // The HR schema file's batches (split at GO); [2] creates stp_get_tan_value.
        private static string[] SchemaBatches()
        {
            string root = Path.GetDirectoryName(Path.GetDirectoryName(typeof(HrDatabaseTests).Assembly.Location));
            string sql = File.ReadAllText(Path.Combine(root, "009_BELREVEX", "src", "db", "hr.sql"));
            // GO is a batch separator for client tools, not T-SQL, so the script is cut at lines
            // holding only GO; empty pieces are dropped, and the [2] index counts only what
            // remains.
            return Regex.Split(sql, @"^\s*GO\s*$", RegexOptions.Multiline).Where(b => b.Trim().Length > 0).ToArray();
        }

        [Fact]
        public void HelpersWriteAndReadWithParameters()
        {
            var db = Schema.Value;
            db.ExecuteSQL("IF OBJECT_ID(N'HR007_Person') IS NOT NULL DROP TABLE HR007_Person");
            db.ExecuteSQL("CREATE TABLE HR007_Person (Id int NOT NULL PRIMARY KEY, Name nvarchar(50) NULL)");
            // The first parameter key has no @ prefix and the second has one, so each insert
            // reporting one row checks both spellings; id 3 gets a NULL name.
            foreach (var (id, name) in new[] { (1, "Müller"), (2, "Schmidt"), (3, null) })
                Assert.Equal(1, db.ExecuteSQL("INSERT INTO HR007_Person (Id, Name) VALUES (@id, @name)", new Dictionary<string, object> { { "id", id }, { "@name", name } }));

            Assert.Equal(2, db.ExcecuteScalar<int>("SELECT COUNT(*) FROM HR007_Person WHERE Name IS NOT NULL"));
            Assert.Equal("Schmidt", db.ExcecuteScalar<string>("SELECT Name FROM HR007_Person WHERE Id = @id", new Dictionary<string, object> { { "@id", 2 } }));
            // No row found gives the type's default, 0.
            Assert.Equal(0, db.ExcecuteScalar<int>("SELECT Id FROM HR007_Person WHERE Id = 99"));

            var rows = db.GetList<Row>("SELECT Id, Name FROM HR007_Person WHERE Id >= @min ORDER BY Id", new Dictionary<string, object> { { "@min", 2 } });
            Assert.Equal(new[] { 2, 3 }, rows.Select(r => r.Id));
            Assert.Null(rows[1].Name);

            // The first column becomes the key and the second the value; the NULL name of id 3
            // still counts as an entry.
            var names = db.GetDictionary<int, string>("SELECT Id, Name FROM HR007_Person ORDER BY Id");
            Assert.Equal("Müller", names[1]);
            Assert.Equal(3, names.Count);
        }

        [Fact]
        public void TablesAndFieldsAreFoundAndConnectionsTested()
        {
            var db = Schema.Value;
            Assert.True(db.TableExists("TANStore"));
            Assert.False(db.TableExists("NoSuchTable"));
            Assert.True(db.FieldExists("TANStore", "TANValue"));
            Assert.False(db.FieldExists("TANStore", "NoSuchField"));
            Assert.True(db.TestConnection());
            Assert.False(Db("wrong").TestConnection(out var error));
            Assert.NotNull(error);
        }

        [Fact]
        public void TanCountsUpPerKeyThroughTheProcedureAndTheTable()
        {
            var db = Schema.Value;
            // A fresh key per run keeps the counts starting at 1, whatever earlier runs left in
            // TANStore.
            string key = "HR007_" + Guid.NewGuid().ToString("N").Substring(0, 8);
            Assert.Equal(1, db.GetTan(key));
            Assert.Equal(2, db.GetTan(key));
            Assert.Equal(1, db.GetTan(key + "b"));

            // Without the procedure the table is read and written directly.
            db.ExecuteSQL("DROP PROCEDURE stp_get_tan_value");
            try
            {
                // The direct table path continues the same counter to 3, while a key that has no
                // row yet gives 0.
                Assert.Equal(3, db.GetTan(key));
                Assert.Equal(0, db.GetTan(key + "c"));
            }
            finally
            {
                // Batch [2] recreates the procedure so that later tests and runs find it; the
                // count of 4 afterwards shows that procedure and table share one counter.
                db.ExecuteSQL(SchemaBatches()[2]);
            }
            Assert.Equal(4, db.GetTan(key));
        }
    }
}
