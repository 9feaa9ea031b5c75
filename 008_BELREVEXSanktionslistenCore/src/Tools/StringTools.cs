using System;
using System.Linq;
using System.Text.RegularExpressions;

namespace BELREVEX.Sanktionslisten.Core.Tools
{
    public static class StringTools
    {
        /// <summary>
        /// Joins the parts that are not empty, e.g. ("/", "a", "", "b") gives "a/b".
        /// </summary>
        public static string AssembleNonEmpty(string separator, params string[] parts)
        {
            return string.Join(separator, parts.Where(p => !string.IsNullOrEmpty(p)));
        }

        /// <summary>
        /// Turns every line break (CR LF, CR or LF) into Environment.NewLine.
        /// </summary>
        public static string NormalizeNewLines(this string value)
        {
            return value == null ? null : Regex.Replace(value, "\r\n|\r|\n", Environment.NewLine);
        }
    }
}
