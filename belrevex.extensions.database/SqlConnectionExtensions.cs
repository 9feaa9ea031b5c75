using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace belrevex.extensions.database
{
    /// <summary>SQL helpers on an SqlConnection, with named parameters from a dictionary.</summary>
    public static class SqlConnectionExtensions
    {
        public static bool TableExists(this SqlConnection connection, string table) =>
            !string.IsNullOrEmpty(table) &&
            connection.ExcecuteScalar<int>("select 1 from sysobjects where name = @name and type = N'U'",
                new Dictionary<string, object> { { "@name", table } }) == 1;

        public static int ExecuteSQL(this SqlConnection connection, string sql, IDictionary<string, object> parameters = null) =>
            Run(connection, sql, parameters, command => command.ExecuteNonQuery());

        /// <summary>The first column of the first row as T; default(T) for no row or NULL.</summary>
        public static T ExcecuteScalar<T>(this SqlConnection connection, string sql, IDictionary<string, object> parameters = null) =>
            Run(connection, sql, parameters, command =>
            {
                var value = command.ExecuteScalar();
                if (value == null || value == DBNull.Value) return default(T);
                var type = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
                return (T)(value is T ? value : Convert.ChangeType(value, type));
            });

        private static T Run<T>(SqlConnection connection, string sql, IDictionary<string, object> parameters, Func<SqlCommand, T> action)
        {
            bool close = connection.State != ConnectionState.Open;
            if (close) connection.Open();
            try
            {
                using (var command = connection.CreateCommand())
                {
                    command.CommandText = sql;
                    if (parameters != null)
                        foreach (var p in parameters) command.Parameters.AddWithValue(p.Key, p.Value ?? DBNull.Value);
                    return action(command);
                }
            }
            finally
            {
                if (close) connection.Close();
            }
        }
    }
}
