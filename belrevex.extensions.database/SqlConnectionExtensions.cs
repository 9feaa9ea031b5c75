using System.Collections.Generic;
using System.Data.SqlClient;
using Belrevex.Essentials;

namespace belrevex.extensions.database
{
    /// <summary>SQL helpers on an SqlConnection, handed on to the helpers on any connection.</summary>
    public static class SqlConnectionExtensions
    {
        public static bool TableExists(this SqlConnection connection, string table) =>
            !string.IsNullOrEmpty(table) && DatabaseExtensions.TableExists(connection, table);

        public static int ExecuteSQL(this SqlConnection connection, string sql, IDictionary<string, object> parameters = null) =>
            DatabaseExtensions.ExecuteSQL(connection, sql, parameters);

        /// <summary>The first column of the first row as T; default(T) for no row or NULL.</summary>
        public static T ExcecuteScalar<T>(this SqlConnection connection, string sql, IDictionary<string, object> parameters = null) =>
            DatabaseExtensions.ExcecuteScalar<T>(connection, sql, parameters);
    }
}
