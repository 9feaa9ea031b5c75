using System;
using System.Diagnostics;

namespace BELREVEX.Sanktionslisten.Core.Shared.Logging
{
    /// <summary>
    /// Writes the program's log lines to System.Diagnostics.Trace; the program decides through its
    /// trace listeners where they end up.
    /// </summary>
    public static class TraceLog
    {
        /// <summary>
        /// Category of messages meant for the user, such as the diagnostics output.
        /// </summary>
        public const string CustomTraceCategory = "Custom";

        public static void LogInfo(string message, string category = "")
        {
            Write("INFO", message, category);
        }

        public static void LogError(string message, string category = "")
        {
            Write("ERROR", message, category);
        }

        public static void LogException(Exception exception, string category = "")
        {
            Write("ERROR", exception.ToString(), category);
        }

        private static void Write(string level, string message, string category)
        {
            Trace.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {level} {message}",
                string.IsNullOrEmpty(category) ? null : category);
        }
    }
}
