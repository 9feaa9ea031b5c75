/*
 * Extension methods on IConnectionData that hand out per-key counter values called Tans from SQL
 * Server. GetTan opens its own connection from the data's ToString. When a KHKTan table exists, it
 * calls the spSysTan stored procedure. Otherwise it falls back to a SYS_Tan table it creates on
 * demand, raising the row for the key under lock inside one transaction. The private helpers build
 * open connections and turn a dictionary into SqlParameters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using renralin.core.Contracts;
using Belrevex.Essentials;

namespace renralin.core.Extensions
{
    public static class DatabaseConnection
    {
        private const int TIMEOUT = int.MaxValue;

        /// <summary>
        /// Uses mandant 0; the mandant only reaches the spSysTan path, and the SYS_Tan fallback
        /// does not use it.
        /// </summary>
        public static int GetTan(this IConnectionData data, string key) => GetTan(data, key, 0);

        public static int GetTan(this IConnectionData data, string key, short mandant)
        {
            // The fallback's batches all run on this one connection, which is what keeps the
            // transaction begun in the first batch open until the last batch commits.
            using var con = data.CreateConnection();

            // When KHKTan exists the stored procedure produces the number and SYS_Tan is never
            // touched.
            if (con.TableExists("KHKTan"))
            {
                using var cmd = con.CreateCommand();

                cmd.CommandText = "spSysTan";
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.Add(new SqlParameter("@Table", key));
                cmd.Parameters.Add(new SqlParameter("@Mandant", (int)mandant));
                // Asks for one step per call; the resulting value comes back through the @Tan
                // output parameter below.
                cmd.Parameters.Add(new SqlParameter("@Increment", 1));

                var parameter = new SqlParameter { ParameterName = "@Tan", DbType = DbType.Int32, Direction = ParameterDirection.Output };
                cmd.Parameters.Add(parameter);

                try
                {
                    cmd.ExecuteNonQuery();
                    // The output value is available only after ExecuteNonQuery has run, and is
                    // converted to int through its string form.
                    var tan = parameter.Value.ToString();
                    return Convert.ToInt32(tan);
                }
                catch (Exception)
                {
                    throw;
                }
            }

            // Created on the first call against a database without it, keyed by Tabelle so each
            // key has exactly one row.
            if (!con.TableExists("SYS_Tan"))
            {
                const string command = @"CREATE TABLE [dbo].[SYS_Tan](
	                               [Tabelle] [varchar](64) NOT NULL,
	                               [Tan] [int] NOT NULL,
                              CONSTRAINT [PK_SYS_Tan] PRIMARY KEY CLUSTERED 
                              (
	                               [Tabelle] ASC
                              )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]
                              ) ON [PRIMARY]";

                con.ExecuteSQL(command);
            }

            var param = new Dictionary<string, object>
            {
                { "@Tabelle", key }
            };

            // XACT_ABORT makes most run-time errors roll back the whole transaction; UPDLOCK with
            // HOLDLOCK keeps the row, or the empty key range, locked so concurrent callers for the
            // same key wait instead of reading the same value.
            var sql = "SET XACT_ABORT ON; BEGIN TRAN; SELECT [TAN] FROM [SYS_TAN] WITH (UPDLOCK, HOLDLOCK) WHERE [Tabelle] = @Tabelle";

            using (var dt = con.GetQueryData(sql, param))
            {
                // No row yet means insert 1, so the first call for a key returns 1; an existing
                // row holding 5 is raised to 6 and 6 is returned.
                sql = dt == null || dt.Rows.Count <= 0 ? "INSERT INTO [SYS_TAN] ([Tabelle], [TAN]) VALUES (@Tabelle, 1)"
                                                       : "UPDATE [SYS_TAN] SET [TAN] = [TAN] + 1 WHERE [Tabelle] = @Tabelle ";

                con.ExecuteSQL(sql, param);
            }

            // Reads the new value and commits in the same batch, releasing the locks taken by the
            // first select.
            sql = "SELECT [TAN] FROM [SYS_TAN] WHERE [Tabelle] = @Tabelle; COMMIT TRAN;";

            using (var dt = con.GetQueryData(sql, param))
            {
                // Reached only if the row for the key is still missing after the insert or update.
                if (dt == null || dt.Rows.Count <= 0) throw new Exception("Ermittlung einer Tan war nicht möglich.");
                return dt.Rows[0].Field<int>("TAN");
            }
        }

        private static SqlConnection CreateConnection(this IConnectionData data)
        {
            // The connection string is whatever the data's ToString returns; the connection comes
            // back already open and the caller owns and disposes it.
            var result = new SqlConnection(data.ToString());
            result.Open();

            return result;
        }

        private static IEnumerable<SqlParameter> ToSQLParameter(IDictionary<string, object> values)
        {
            // A null dictionary gives an empty list, and null values become DBNull.Value so they
            // are sent as SQL NULL.
            return values != null ? values.Select(param => new SqlParameter(AddToStart(param.Key, "@"), param.Value ?? DBNull.Value))
                                  : new List<SqlParameter>();
        }

        private static string AddToStart(string value, string addingValue) => (!value.StartsWith(addingValue) ? addingValue : string.Empty) + value;
    }
}
