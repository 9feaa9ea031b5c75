/*
 * Builds SQL command text piece by piece, with a map of named parameters kept beside it. Every
 * constructor and Append overload sends text through Append(string) and parameters through
 * AppendParamter(string, object). Merging another combiner copies both its text and its parameters
 * by the same path.
 */
using System.Collections.Generic;
using System.Text;
namespace renralin.core.FSQL {
    public class SQLCombiner {
        public StringBuilder Query { get; set; } = new StringBuilder();
        public Dictionary<string, object> Parameter { get; set; } = new Dictionary<string, object>();
        public SQLCombiner() {
        }
        public SQLCombiner(string query) {
            Append(query);
        }
        public SQLCombiner(string query, params KeyValuePair<string, object>[] parameter) {
            Append(query);
            AppendParamter(parameter);
        }
        public SQLCombiner(string query, Dictionary<string, object> parameter) {
            Append(query);
            AppendParamter(parameter);
        }
        public void Append(string query) {
            // AppendLine ends each fragment with a line break, so "SELECT *" followed by "FROM t"
            // joins without needing a trailing space.
            Query.AppendLine(query);
        }
        public void Append(SQLCombiner combiner) {
            Append(combiner.Query.ToString());
            AppendParamter(combiner.Parameter);
        }
        public void Append(string query, Dictionary<string, object> parameter) {
            Append(query);
            AppendParamter(parameter);
        }
        public void Append(string query, string key, object value) {
            Append(query);
            AppendParamter(key, value);
        }
        public void AppendParamter(Dictionary<string, object> parameter) {
            if (parameter != null) {
                foreach (var item in parameter)
                    AppendParamter(item.Key, item.Value);
            }
        }
        public void AppendParamter(params KeyValuePair<string, object>[] parameter) {
            if (parameter != null) {
                foreach (var item in parameter)
                    AppendParamter(item.Key, item.Value);
            }
        }
        public void AppendParamter(string key, object value) {
            // The first value for a key wins: adding "@id"=1 and then "@id"=2 keeps 1, and the
            // duplicate is dropped with no error.
            if (!Parameter.ContainsKey(key))
                Parameter.Add(key, value);
        }
        public string Command => Query.ToString();
        /// <summary>
        /// Lets a plain string stand wherever a combiner is expected; the result starts with no
        /// parameters.
        /// </summary>
        public static implicit operator SQLCombiner(string v) {
            return new SQLCombiner(v);
        }
    }
}
