/*
 * Runs parameterised SQL and maps the results to scalars, tables, typed lists and dictionaries.
 * Helpers on a connection go through Run, which builds the command and opens the connection only
 * if it was closed; overloads on a provider go through Use, which creates one connection per call
 * and disposes it. Each result is read fully into memory before the connection is released, and
 * database values reach .NET types through ConvertTo.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using Belrevex.Essentials.Contracts;
using Belrevex.Essentials.Models;

namespace Belrevex.Essentials
{
    /// <summary>
    /// SQL helpers on a connection, with named parameters ("@" is added where it is missing). Those on
    /// an <see cref="IConnectionProvider"/> open a connection for the one call and dispose it.
    /// </summary>
    public static class DatabaseExtensions
    {
        /// <summary>
        /// Counts user tables (xtype 'U') of that name in SQL Server's sysobjects; a view of that
        /// name gives false.
        /// </summary>
        public static bool TableExists(this IDbConnection connection, string table) =>
            connection.ExcecuteScalar<int>("SELECT COUNT(*) FROM sysobjects WHERE name = @name AND xtype = 'U'",
                new Dictionary<string, object> { { "@name", table } }) > 0;

        public static int ExecuteSQL(this IDbConnection connection, string sql, IDictionary<string, object> parameters = null) =>
            Run(connection, sql, parameters, command => command.ExecuteNonQuery());

        /// <summary>The first column of the first row as T; default(T) for no row or NULL.</summary>
        public static T ExcecuteScalar<T>(this IDbConnection connection, string sql, IDictionary<string, object> parameters = null) =>
            (T)ConvertTo(Run(connection, sql, parameters, command => command.ExecuteScalar()), typeof(T));

        public static DataTable GetQueryData(this IDbConnection connection, string sql, IDictionary<string, object> parameters = null) =>
            Run(connection, sql, parameters, command =>
            {
                var table = new DataTable();
                // The reader is consumed and disposed inside Run, before Run closes a connection
                // it opened, so the returned table stays usable afterwards.
                using (var reader = command.ExecuteReader())
                    table.Load(reader);
                return table;
            });

        /// <summary>One T a row, its writable properties filled from the columns of the same name.</summary>
        public static List<T> GetList<T>(this IDbConnection connection, string sql, IDictionary<string, object> parameters = null) where T : class, new()
        {
            using (var table = connection.GetQueryData(sql, parameters))
            {
                // Only public writable properties named like a column are filled; others keep what
                // new T() gave them, and columns without a property are ignored.
                var properties = typeof(T).GetProperties().Where(p => p.CanWrite && table.Columns.Contains(p.Name)).ToList();
                return table.Rows.Cast<DataRow>().Select(row =>
                {
                    var entry = new T();
                    foreach (var p in properties)
                        p.SetValue(entry, ConvertTo(row[p.Name], p.PropertyType));
                    return entry;
                }).ToList();
            }
        }

        /// <summary>The first column as key, the second as value.</summary>
        public static Dictionary<K, V> GetDictionary<K, V>(this IDbConnection connection, SqlQuery query)
        {
            using (var table = connection.GetQueryData(query.Sql, query.Parameters))
                return table.Rows.Cast<DataRow>().ToDictionary(r => (K)ConvertTo(r[0], typeof(K)), r => (V)ConvertTo(r[1], typeof(V)));
        }

        /// <summary>
        /// Each of these overloads opens its own connection, so separate calls do not run on one
        /// connection.
        /// </summary>
        public static bool TableExists(this IConnectionProvider data, string table) => Use(data, c => c.TableExists(table));

        public static int ExecuteSQL(this IConnectionProvider data, string sql, IDictionary<string, object> parameters = null) =>
            Use(data, c => c.ExecuteSQL(sql, parameters));

        public static T ExcecuteScalar<T>(this IConnectionProvider data, string sql, IDictionary<string, object> parameters = null) =>
            Use(data, c => c.ExcecuteScalar<T>(sql, parameters));

        public static DataTable GetQueryData(this IConnectionProvider data, string sql, IDictionary<string, object> parameters = null) =>
            Use(data, c => c.GetQueryData(sql, parameters));

        public static List<T> GetList<T>(this IConnectionProvider data, string sql, IDictionary<string, object> parameters = null) where T : class, new() =>
            Use(data, c => c.GetList<T>(sql, parameters));

        public static Dictionary<K, V> GetDictionary<K, V>(this IConnectionProvider data, SqlQuery query) =>
            Use(data, c => c.GetDictionary<K, V>(query));

        private static T Use<T>(IConnectionProvider data, Func<IDbConnection, T> action)
        {
            // The connection is disposed even when the action throws, so the action must return a
            // result that no longer needs it.
            using (var connection = data.CreateConnection())
                return action(connection);
        }

        private static T Run<T>(IDbConnection connection, string sql, IDictionary<string, object> parameters, Func<IDbCommand, T> action)
        {
            // A connection the caller opened stays open for further commands; only one opened here
            // is closed again, also on error.
            bool close = connection.State != ConnectionState.Open;
            if (close) connection.Open();
            try
            {
                using (var command = connection.CreateCommand())
                {
                    command.CommandText = sql;
                    foreach (var p in parameters ?? new Dictionary<string, object>())
                    {
                        var parameter = command.CreateParameter();
                        // E.g. key "name" becomes "@name"; "@name" is kept as it is.
                        parameter.ParameterName = p.Key.StartsWith("@") ? p.Key : "@" + p.Key;
                        // A null Value counts as no value in ADO.NET; DBNull.Value sends SQL NULL.
                        parameter.Value = p.Value ?? DBNull.Value;
                        command.Parameters.Add(parameter);
                    }
                    return action(command);
                }
            }
            finally
            {
                if (close) connection.Close();
            }
        }

        private static object ConvertTo(object value, Type type)
        {
            var target = Nullable.GetUnderlyingType(type) ?? type;
            if (value == null || value == DBNull.Value)
                return type.IsValueType && Nullable.GetUnderlyingType(type) == null ? Activator.CreateInstance(type) : null;
            if (target.IsInstanceOfType(value)) return value;
            // A byte array must hold exactly 16 bytes; any other value is parsed from its string
            // form.
            if (target == typeof(Guid)) return value is byte[] bytes ? new Guid(bytes) : new Guid(value.ToString());
            if (target.IsEnum) return Enum.ToObject(target, value);
            // The invariant culture makes "1.5" convert to 1.5 whatever the thread's culture; an
            // int COUNT(*) read as long also converts here.
            return Convert.ChangeType(value, target, CultureInfo.InvariantCulture);
        }
    }
}
