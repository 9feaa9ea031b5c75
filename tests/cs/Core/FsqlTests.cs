/*
 * Exercises the FSQL data layer against the test databases: a generic provider over a table keyed
 * by ID plus a company column, the SQLCombiner that joins command text and parameters, and the
 * GetTan counters. Each provider test drops and recreates its own table first, so no result
 * depends on an earlier run. The sageTan case runs on the OfficeLine database and every other key
 * type runs on App.
 */
using System.Collections.Generic;
using Belrevex.Essentials;
using renralin.core.Extensions;
using renralin.core.FSQL;
using Xunit;

namespace tests.cs.Core
{
    public class FsqlRow
    {
        public int ID { get; set; }
        public string Name { get; set; }
        public short Mandant { get; set; }
    }

    public class FsqlGuidRow
    {
        public System.Guid ID { get; set; }
        public string Name { get; set; }
    }

    /// <summary>FSQL's Provider and SQLCombiner, and GetTan, on the console's databases.</summary>
    public class FsqlTests
    {
        /// <summary>
        /// Builds an empty table named "fsql_" plus the enum name, so each key type gets its own
        /// table. Only AutoIncrement gets an IDENTITY column, so for None the caller supplies IDs
        /// and the tan types must take theirs from the provider. The primary key is (ID, Mandant),
        /// and Mandant is also passed to the provider as its extra key column.
        /// </summary>
        private static ProviderImplementer<FsqlRow> NewProvider(IDType type)
        {
            var db = type == IDType.sageTan ? CoreFixture.OfficeLine : CoreFixture.App;
            var table = "fsql_" + type;
            db.ExecuteSQL($"IF OBJECT_ID('{table}') IS NOT NULL DROP TABLE {table}");
            db.ExecuteSQL($"CREATE TABLE {table} (ID int {(type == IDType.AutoIncrement ? "IDENTITY(1,1)" : "")} NOT NULL, Name nvarchar(50) NULL, Mandant smallint NOT NULL, PRIMARY KEY (ID, Mandant))");
            return new ProviderImplementer<FsqlRow>(new ProviderConstructor(type, table, "ID", new List<string> { "Mandant" }), db);
        }

        [Theory]
        [InlineData(IDType.None)]
        [InlineData(IDType.AutoIncrement)]
        [InlineData(IDType.abxTan)]
        [InlineData(IDType.sageTan)]
        public void Provider_CreatesReadsUpdatesDeletesAndClears(IDType type)
        {
            var p = NewProvider(type);
            // For None the caller's IDs 7 and 8 are kept; for the other types IDs are passed as 0
            // and the asserts expect 1 and then 2 from the empty table.
            var a = p.Create(new FsqlRow { ID = type == IDType.None ? 7 : 0, Name = "A", Mandant = 2 });
            var b = p.Save(new FsqlRow { ID = type == IDType.None ? 8 : 0, Name = "B", Mandant = 2 });
            Assert.Equal(type == IDType.None ? 7 : 1, a.ID);
            Assert.Equal(type == IDType.None ? 8 : 2, b.ID);
            // The expected Exists result differs by key type: true when the provider assigns keys,
            // false for IDType.None.
            Assert.Equal(type != IDType.None, p.Exists(a));

            a.Name = "A2";
            Assert.Equal(1, p.Update(a));
            Assert.Equal("A2", p.ReadSingle(a.ID, (short)2).Name);
            // A (column, value) pair filters the read; the value is boxed as a short, the type of
            // FsqlRow.Mandant. Both rows come back, in the order A2, B.
            Assert.Equal(new[] { "A2", "B" }, p.Read(("Mandant", (object)(short)2)).ConvertAll(r => r.Name));

            Assert.Equal(1, p.Delete(a));
            Assert.False(p.Exists(a));
            // An empty filter reads every row, and one is left after the delete.
            Assert.Single(p.Read(""));

            p.ClearTable();
            Assert.Empty(p.Read(""));
            // After ClearTable a generated key starts again at 1, so clearing must reset the key
            // counter as well as remove rows; for None the caller's 9 is kept.
            Assert.Equal(type == IDType.None ? 9 : 1, p.Create(new FsqlRow { ID = type == IDType.None ? 9 : 0, Name = "C", Mandant = 2 }).ID);
        }

        [Fact]
        public void Provider_Uniqueidentifier_GivesNewKeysAndKeepsAGivenOne()
        {
            var db = CoreFixture.App;
            db.ExecuteSQL("IF OBJECT_ID('fsql_guid') IS NOT NULL DROP TABLE fsql_guid");
            db.ExecuteSQL("CREATE TABLE fsql_guid (ID uniqueidentifier NOT NULL PRIMARY KEY, Name nvarchar(50) NULL)");
            // A uniqueidentifier key with no extra key columns, so ReadSingle below takes the ID
            // alone.
            var p = new ProviderImplementer<FsqlGuidRow>(new ProviderConstructor(IDType.Uniqueidentifier, "fsql_guid", "ID"), db);
            var given = System.Guid.NewGuid();

            // Save with Guid.Empty inserts and assigns a new key, and with a given key it inserts
            // under that key. Saving a again updates it, as the row count of 2 at the end shows.
            var a = p.Save(new FsqlGuidRow { Name = "A" });
            p.Save(new FsqlGuidRow { ID = given, Name = "B" });
            a.Name = "A2";
            p.Save(a);

            Assert.NotEqual(System.Guid.Empty, a.ID);
            Assert.Equal("A2", p.ReadSingle(a.ID).Name);
            // ReadSingle also takes a WHERE fragment with a named-parameter dictionary.
            Assert.Equal("B", p.ReadSingle("ID = @ID", new Dictionary<string, object> { { "ID", given } }).Name);
            Assert.Equal(2, p.Read("").Count);
        }

        [Fact]
        public void Provider_DeletesFromATableNamedLikeAKeyword()
        {
            var db = CoreFixture.App;
            // Order is a T-SQL reserved word and is bracketed here, while the provider gets the
            // bare name, so its insert, delete and read must quote the table themselves.
            db.ExecuteSQL("IF OBJECT_ID('Order') IS NOT NULL DROP TABLE [Order]");
            db.ExecuteSQL("CREATE TABLE [Order] (ID int NOT NULL, Name nvarchar(50) NULL, Mandant smallint NOT NULL, PRIMARY KEY (ID, Mandant))");
            var p = new ProviderImplementer<FsqlRow>(new ProviderConstructor(IDType.None, "Order", "ID", new List<string> { "Mandant" }), db);
            var a = p.Create(new FsqlRow { ID = 1, Name = "A", Mandant = 2 });

            Assert.Equal(1, p.Delete(a));
            Assert.Empty(p.Read(""));
        }

        [Fact]
        public void SQLCombiner_JoinsTextAndKeepsTheFirstValueOfAParameter()
        {
            // A string converts to a SQLCombiner with no parameters.
            SQLCombiner sql = "SELECT * FROM T";
            sql.Append(new SQLCombiner("WHERE A = @A", new Dictionary<string, object> { { "@A", 1 } }));
            // This fragment's parameter is named "@A", which already holds 1, so the first value
            // stays and no "@B" entry is added.
            sql.Append("AND B = @B", "@A", 2);

            // The expected text is written with CRLF and converted to Environment.NewLine, so it
            // holds on any platform.
            Assert.Equal("SELECT * FROM T\r\nWHERE A = @A\r\n\r\nAND B = @B\r\n".Replace("\r\n", System.Environment.NewLine), sql.Command);
            Assert.Equal(new Dictionary<string, object> { { "@A", 1 } }, sql.Parameter);
        }

        [Fact]
        public void GetTan_CountsPerKey_InSysTanOrPerCompanyInKHKTan()
        {
            // Dropping SYS_Tan shows that GetTan on App creates it again. Each key counts on its
            // own from 1.
            CoreFixture.App.ExecuteSQL("DROP TABLE SYS_Tan");
            Assert.Equal(1, CoreFixture.App.GetTan("Belege"));
            Assert.Equal(2, CoreFixture.App.GetTan("Belege"));
            Assert.Equal(1, CoreFixture.App.GetTan("Artikel"));

            // On OfficeLine the counter lives in KHKTan and counts per key and company. The last
            // assert checks that no SYS_Tan table was made there.
            CoreFixture.OfficeLine.ExecuteSQL("DELETE FROM KHKTan");
            Assert.Equal(1, CoreFixture.OfficeLine.GetTan("Belege", 1));
            Assert.Equal(2, CoreFixture.OfficeLine.GetTan("Belege", 1));
            Assert.Equal(1, CoreFixture.OfficeLine.GetTan("Belege", 2));
            Assert.Equal(0, CoreFixture.OfficeLine.ExcecuteScalar<int>("SELECT COUNT(*) FROM sysobjects WHERE name = 'SYS_Tan'"));
        }
    }
}
