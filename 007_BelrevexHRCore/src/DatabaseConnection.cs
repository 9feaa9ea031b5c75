/*
 * Runs SQL Server commands for a DBFramework. Each public entry point on a DBFramework opens a
 * fresh SqlConnection through ToConnection, hands it to the matching SqlConnection overload, and
 * disposes the connection when that call returns. ToParams turns dictionary parameters into
 * SqlParameter objects, adding a missing "@" prefix and mapping null values to DBNull. Queries
 * come back as a DataTable, which the list and dictionary helpers project into typed collections.
 * GetTan builds a per-key running counter on top of these, using a stored procedure when one
 * exists and the TANStore table otherwise.
 */
using Belrevex.HR.Core.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;

namespace Belrevex.HR.Core
{
    public static class DatabaseConnection
    {
        /// <summary>
        /// Same as the out overload below but discards the exception, so callers only learn whether
        /// a connection could be opened.
        /// </summary>
        public static bool TestConnection(this DBFramework framework)
        {
            Exception ex;
            return framework.TestConnection(out ex);
        }

        /// <summary>
        /// Returns true only if a connection opens; any exception, including one raised while
        /// building the connection string, is caught, handed back through exception, and yields
        /// false.
        /// </summary>
        public static bool TestConnection(this DBFramework framework, out Exception exception)
        {
            try
            {
                SqlConnectionStringBuilder connectionBuilder = framework;
                // Limits the open attempt to 5 seconds so an unreachable server fails fast instead
                // of waiting out the default timeout.
                connectionBuilder.ConnectTimeout = 5;
                using (SqlConnection connection = new SqlConnection(connectionBuilder.ConnectionString))
                {
                    // Opening is the whole test; the using block closes the connection again
                    // before true reaches the caller.
                    connection.Open();
                    exception = null;
                    return true;
                }
            }
            catch (Exception ex)
            {
                exception = ex;
                return false;
            }
        }

        #region Execution

        public static int ExecuteSQL(this DBFramework framework, string query)
        {
            return framework.ExecuteSQL(query, null);
        }

        /// <summary>
        /// Opens a connection for this one call and returns the count from the SqlConnection
        /// overload, or -1 when the query is blank.
        /// </summary>
        public static int ExecuteSQL(this DBFramework framework, string query, IDictionary<string, object> @params)
        {
            using (var connection = framework.ToConnection())
                return connection.ExecuteSQL(query, @params);
        }

        private static int ExecuteSQL(this SqlConnection c, string q)
        {
            return c.ExecuteSQL(q, null);
        }

        /// <summary>
        /// A null, empty or whitespace query returns -1 without touching the database; otherwise
        /// the result is ExecuteNonQuery's value, the affected row count for INSERT, UPDATE and
        /// DELETE and -1 for other statements.
        /// </summary>
        private static int ExecuteSQL(this SqlConnection c, string q, IDictionary<string, object> p)
        {
            if (string.IsNullOrWhiteSpace(q)) return -1;

            IDbCommand cmd = c.CreateCommand();
            var retValue = 0;

            try
            {
                cmd.CommandText = q;
                // int.MaxValue seconds effectively removes the client-side command timeout, so
                // long statements are not cut off.
                cmd.CommandTimeout = int.MaxValue;

                try
                {
                    // A null dictionary yields an empty sequence from ToParams, so the loop simply
                    // adds nothing.
                    var @params = p.ToParams();
                    if (@params != null && @params.Any())
                        foreach (var param in @params) cmd.Parameters.Add(param);
                }
                catch (Exception)
                {
                    throw;
                }

                retValue = cmd.ExecuteNonQuery();
            }
            finally
            {
                // The command is disposed here even when execution throws; the connection belongs
                // to the caller and stays open.
                if (cmd != null) cmd.Dispose();
            }

            return retValue;
        }

        

        #endregion Execution

        #region Query

        public static DataTable GetQueryData(this DBFramework framework, string query)
        {
            return framework.GetQueryData(query, null);
        }

        /// <summary>
        /// The DataTable is fully loaded before the connection is disposed, so it stays usable
        /// after the using block ends.
        /// </summary>
        public static DataTable GetQueryData(this DBFramework framework, string query, IDictionary<string, object> @params)
        {
            using (var connection = framework.ToConnection())
            {
                return connection.GetQueryData(query, @params);
            }
        }

        public static DataTable GetQueryData(this SqlConnection connection, string query)
        {
            return connection.GetQueryData(query, null);
        }

        /// <summary>
        /// Returns null for a blank query, which is why the helpers below check for null; a query
        /// that matches nothing gives an empty table instead.
        /// </summary>
        public static DataTable GetQueryData(this SqlConnection connection, string query, IDictionary<string, object> @params)
        {
            if (string.IsNullOrWhiteSpace(query)) return null;

            DataTable retValue = new DataTable();
            IDbCommand cmd = connection.CreateCommand();
            cmd.CommandTimeout = int.MaxValue;

            try
            {
                cmd.CommandText = query;
                try
                {
                    var sqlParams = @params.ToParams();
                    if (sqlParams != null && sqlParams.Any())
                        foreach (var param in sqlParams) cmd.Parameters.Add(param);
                }
                catch (Exception)
                {
                    throw;
                }

                // DataTable.Load copies the reader's schema and rows into retValue, so the table
                // holds its data independently of the command and connection.
                var values = cmd.ExecuteReader();
                retValue.Load(values);
            }
            finally
            {
                if (cmd != null) cmd.Dispose();
            }

            return retValue;
        }

        #endregion Query

        #region Scalar

        public static t ExcecuteScalar<t>(this DBFramework framework, string query)
        {
            return framework.ExcecuteScalar<t>(query, null);
        }

        public static t ExcecuteScalar<t>(this DBFramework framework, string query, IDictionary<string, object> @params)
        {
            using (var connection = framework.ToConnection())
                return connection.ExcecuteScalar<t>(query, @params);
        }

        public static t ExcecuteScalar<t>(this SqlConnection connection, string query)
        {
            return connection.ExcecuteScalar<t>(query, null);
        }

        /// <summary>
        /// The scalar is first tried as a direct cast, then through Convert.ChangeType, and if both
        /// fail default(t) is returned instead of an exception.
        /// </summary>
        public static t ExcecuteScalar<t>(this SqlConnection connection, string query, IDictionary<string, object> @params)
        {
            IDbCommand cmd = connection.CreateCommand();
            cmd.CommandTimeout = int.MaxValue;

            var result = default(t);

            try
            {
                cmd.CommandText = query;

                try
                {
                    var sqlParams = @params.ToParams();
                    if (sqlParams != null && sqlParams.Any())
                        foreach (var param in sqlParams) cmd.Parameters.Add(param);
                }
                catch (Exception)
                {
                    throw;
                }

                var value = cmd.ExecuteScalar();

                try
                {
                    // A direct unboxing cast succeeds only when the boxed value is exactly t; for
                    // example, an int column requested as long fails here and falls through to the
                    // conversion below.
                    result = (t)value;
                    return result;
                }
                catch (Exception) { }

                try
                {
                    // ChangeType handles numeric widening and string parsing, so a boxed int 1
                    // requested as long becomes 1L. A null result (no row) or DBNull cannot become
                    // a value type, so default(t) comes back; this is how TableExists and
                    // FieldExists get 0 for a missing object.
                    result = (t)Convert.ChangeType(value, typeof(t));
                    return result;
                }
                catch (Exception) { return result; }
            }
            finally
            {
                if (cmd != null) cmd.Dispose();
            }
        }

        #endregion Scalar

        #region Helpers

        public static List<t> GetSimpleList<t>(this DBFramework framework, string query)
        {
            return framework.GetSimpleList<t>(query, null);
        }

        /// <summary>
        /// Reads only the first column of each row and returns an empty list for a blank query.
        /// Field&lt;t&gt; does not convert, so the column's values must already be of type t; an
        /// int column read as long throws.
        /// </summary>
        public static List<t> GetSimpleList<t>(this DBFramework framework, string query, Dictionary<string, object> parameter)
        {
            using (var data = framework.GetQueryData(query, parameter))
            {
                if (data != null)
                {
                    return data.AsEnumerable().Select(row => row.Field<t>(data.Columns[0].ColumnName)).ToList();
                }
            }
            return new List<t>();
        }

        public static Dictionary<t, q> GetDictionary<t, q>(this DBFramework framework, string query)
        {
            return framework.GetDictionary<t, q>(query, null);
        }

        public static Dictionary<t, q> GetDictionary<t, q>(this DBFramework framework, string query, Dictionary<string, object> @params)
        {
            return framework.GetDictionary<t, q>(query, @params, string.Empty, string.Empty);
        }

        /// <summary>
        /// Without both field names, the first column becomes the key and the second the value, so
        /// the query must then return at least two columns. A duplicate or null key makes
        /// ToDictionary throw.
        /// </summary>
        public static Dictionary<t, q> GetDictionary<t, q>(this DBFramework framework, string query, Dictionary<string, object> @params, string keyfield, string valuefield)
        {
            using (var data = framework.GetQueryData(query, @params))
            {
                if (data == null || data.Rows.Count == 0)
                    return new Dictionary<t, q>();

                if (string.IsNullOrEmpty(keyfield) || string.IsNullOrEmpty(valuefield))
                {
                    // Caption returns ColumnName unless a caption was set, so it serves as the
                    // field name here.
                    keyfield = data.Columns.OfType<DataColumn>().First().Caption;
                    valuefield = data.Columns.OfType<DataColumn>().Skip(1).First().Caption;
                }

                return data.AsEnumerable().ToDictionary(f => f.Field<t>(keyfield), k => k.Field<q>(valuefield));
            }
        }

        public static List<t> GetList<t>(this DBFramework framework, string query) where t : class, new()
        {
            return framework.GetList<t>(query, null);
        }

        /// <summary>
        /// Maps each row onto a new t by matching writable public property names to column names.
        /// Columns without a property and properties without a column are ignored, and DBNull
        /// leaves the property at its default.
        /// </summary>
        public static List<t> GetList<t>(this DBFramework framework, string query, Dictionary<string, object> parameter) where t : class, new()
        {
            var retValue = new List<t>();
            using (DataTable data = framework.GetQueryData(query, parameter))
            {
                if (data != null && data.Rows.Count > 0)
                {
                    List<System.Reflection.PropertyInfo> mappingProperty = null;
                    foreach (DataRow row in data.AsEnumerable())
                    {
                        t value = new t();

                        if (mappingProperty == null)
                        {
                            // The writable property list is built once from the first instance and
                            // reused for every row.
                            mappingProperty = value.GetType().GetProperties().Where(p => p.CanWrite).ToList();
                        }

                        foreach (var property in mappingProperty)
                        {
                            if (data.Columns.Contains(property.Name))
                            {
                                try
                                {
                                    var objVal = row[property.Name];
                                    if (objVal != null && !objVal.Equals(DBNull.Value))
                                    {
                                        // The value is assigned as read, with no conversion of its
                                        // own, so its type must be assignable to the property type
                                        // or SetValue throws.
                                        property.SetValue(value, objVal, null);
                                    }
                                }
                                catch (Exception)
                                {
                                    throw;
                                }
                            }
                        }

                        retValue.Add(value);
                    }
                    return retValue;
                }
            }
            return new List<t>();
        }

        #endregion Helpers

        #region Tan

        /// <summary>
        /// A null or empty name returns false without opening a connection.
        /// </summary>
        public static bool TableExists(this DBFramework framework, string table)
        {
            if (string.IsNullOrEmpty(table)) return false;
            using (SqlConnection connection = framework.ToConnection())
                return connection.TableExists(table);
        }

        private static bool TableExists(this SqlConnection c, string tableName)
        {
            if (string.IsNullOrEmpty(tableName))
                return false;
            // type N'U' restricts the match to user tables, so a view or procedure with the same
            // name does not count.
            string sqlText = "select 1 from sysobjects where name = @name and type = N'U'";
            try
            {
                // Any failure, including a connection error, is reported as false rather than
                // thrown; when no row matches, ExcecuteScalar gives the default 0, which also
                // reads as false.
                return c.ExcecuteScalar<int>(sqlText, new Dictionary<string, object> { { "@name", tableName } }) == 1;
            }
            catch (Exception) { return false; }
        }

        public static bool FieldExists(this DBFramework framework, string table, string field)
        {
            if (string.IsNullOrWhiteSpace(table)) return false;
            if (string.IsNullOrWhiteSpace(field)) return false;

            using (SqlConnection connection = framework.ToConnection())
                return connection.FieldExists(table, field);
        }

        private static bool FieldExists(this SqlConnection c, string table, string field)
        {
            if (string.IsNullOrWhiteSpace(table)) return false;
            if (string.IsNullOrWhiteSpace(field)) return false;

            // The join on sys.tables matches by table name only, so a table of that name in any
            // schema satisfies the check.
            string sqlText = "select 1 from sys.columns cols inner join sys.tables tbls on cols.object_id = tbls.object_id and tbls.name = @table where cols.name = @cols";
            try
            {
                return c.ExcecuteScalar<int>(sqlText, new Dictionary<string, object> { { "@table", table }, { "@cols", field } }) == 1;
            }
            catch (Exception) { return false; }
        }

        /// <summary>
        /// Returns the next running number for the key. The stored procedure path is used when the
        /// procedure exists; otherwise the TANStore table is read and written directly.
        /// </summary>
        public static int GetTan(this DBFramework framework, string key)
        {
            using (var connection = framework.ToConnection())
            {
                // type N'P' checks whether a stored procedure named stp_get_tan_value exists in
                // this database; the answer picks the procedure path or the table path.
                if (connection.ExcecuteScalar<int>("select 1 from sysobjects where name = @name and type = N'P'", new Dictionary<string, object> { { "@name", "stp_get_tan_value" } }) == 1)
                {
                    using (var cmd = connection.CreateCommand())
                    {
                        cmd.CommandText = "stp_get_tan_value";
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(new SqlParameter("@key", key));
                        cmd.Parameters.Add(new SqlParameter("@type", SqlDbType.BigInt));
                        cmd.Parameters.Add(new SqlParameter("@increase", 1));
                        var p = new SqlParameter()
                        {
                            ParameterName = "@retValue",
                            DbType = System.Data.DbType.Int32,
                            Direction = ParameterDirection.Output
                        };
                        cmd.Parameters.Add(p);
                        try
                        {
                            cmd.ExecuteNonQuery();
                            // The output parameter is read after execution and parsed as Int32
                            // through its string form.
                            return Convert.ToInt32(p.Value.ToString());
                        }
                        catch (Exception)
                        {
                            throw;
                        }
                    }
                }
                else
                {
                    if (!(TableExists(connection, "sysobjects")))
                    {
                        string sqlText = @"SELECT 
                                                so1.name
                                                , sc.colid 
                                                , sc.name 
                                            FROM dbo.sysobjects so1 
                                                INNER JOIN syscolumns SC 
                                                    ON so1.id = sc.id 
                                            WHERE so1.xtype = 'u'  AND so1.type in ('u')  
                                            ORDER BY sc.colid";

                        ExecuteSQL(connection, sqlText);
                    }

                    // One parameter dictionary serves the select, the insert or update, and the
                    // final read, since each of those queries uses only @key.
                    var parameters = new Dictionary<string, object> { { "@key", key } };
                    string query = @"SELECT TANValue FROM TANStore WHERE TanKey = @key";

                    using (var data = connection.GetQueryData(query, parameters))
                    {
                        // A missing key gets a new row with value 0 and an Id one above the
                        // current maximum (1 for an empty table, through ISNULL); an existing key
                        // is incremented by one. So the first call for a key returns 0 and the
                        // second returns 1.
                        if (data == null || data.Rows.Count <= 0)
                            query = @"INSERT INTO TANStore (Id, TanKey, TANValue) SELECT ISNULL(MAX(ID),0)+1 AS ID, @key, 0 FROM TANStore";
                        else
                            query = @"UPDATE TANStore SET TANValue = (TANValue + 1) WHERE  TanKey = @key";

                        ExecuteSQL(connection, query, parameters);
                    }

                    query = @"SELECT * FROM TANStore WHERE TanKey = @key";

                    // Reading back after the write returns the stored value; if no row exists at
                    // this point, an exception is thrown.
                    using (var data = connection.GetQueryData(query, parameters))
                    {
                        if (data == null || data.Rows.Count <= 0)
                        {
                            throw new Exception("Error retrieving tan value.");
                        }
                        else
                        {
                            // Field<int> requires TANValue to come back as an int; a bigint column
                            // would throw InvalidCastException here.
                            return data.Rows[0].Field<int>("TANValue");
                        }
                    }
                }
            }
        }

       

        #endregion Tan

       

        #region Internal

        /// <summary>
        /// The returned connection is already open and owned by the caller, which is why every use
        /// is wrapped in using.
        /// </summary>
        private static SqlConnection ToConnection(this DBFramework c)
        {
            var retValue = new SqlConnection(c.ToString());
            retValue.Open();
            return retValue;
        }

        private static IEnumerable<SqlParameter> ToParams(this IDictionary<string, object> c)
        {
            if (c == null) return new List<SqlParameter>();
            // Keys with or without a leading "@" both work, so "name" and "@name" both become
            // @name. Null values are sent as DBNull.Value because ADO.NET treats a parameter whose
            // Value is null as not supplied.
            return c.Select(param => new SqlParameter(param.Key.CheckParam("@"), (param.Value == null ? DBNull.Value : param.Value)));
        }

        private static string CheckParam(this string c, string p)
        {
            // Prepends p only when c does not already start with it.
            return (c.StartsWith(p) ? string.Empty : p) + c;
        }

        #endregion Internal
    }
}
