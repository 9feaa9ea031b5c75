/*
 * Pairs an SQL text with its parameters as a name-to-value dictionary.
 */
using System.Collections.Generic;
using System.Linq;

namespace Belrevex.Essentials.Models
{
    /// <summary>An SQL statement with its named parameters.</summary>
    public class SqlQuery
    {
        public SqlQuery(string sql, params (string name, object value)[] parameters)
        {
            Sql = sql;
            // A repeated name throws ArgumentException; names stay as given, and Run adds a
            // missing "@".
            Parameters = parameters.ToDictionary(p => p.name, p => p.value);
        }

        public string Sql { get; }

        public Dictionary<string, object> Parameters { get; }
    }
}
