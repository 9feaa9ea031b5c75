/*
 * Dispatches the program's first command-line argument to one of three actions: a batch task, the
 * diagnostics, or a plugin's settings window found by reflection. Trace listeners for the console
 * and the log file are set up first, and the license is checked and logged before any argument is
 * read. Main returns 0 when an action ran and 1 when the argument is missing or matches nothing.
 */
using BELREVEX.Sanktionslisten.Core.Batch;
using BELREVEX.Sanktionslisten.Core.Diagnostics;
using BELREVEX.Sanktionslisten.Core.Licensing;
using BELREVEX.Sanktionslisten.Core.Main;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using BELREVEX.Sanktionslisten.Core.Shared.Logging;
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;

namespace BELREVEX.Sanktionslisten
{
    /// <summary>
    /// The sanction-list program: runs the batch task named on its command line
    /// (--task:&lt;name&gt;), the diagnostics (--diagnose), or the settings window of a plugin
    /// (--settings:&lt;plugin name&gt;). Its log goes to the console and to
    /// BELREVEX.Sanktionslisten.log in its base folder.
    /// </summary>
    public static class Program
    {
        public const string TaskParameter = "--task:";
        public const string DiagnosticsParameter = "--diagnose";
        public const string SettingsParameter = "--settings:";

        public static int Main(string[] args)
        {
            // The listener name marks that setup already happened, so a second call of Main in one
            // process adds no duplicate listeners and no log line is written twice.
            if (Trace.Listeners[nameof(Program)] == null)
            {
                Trace.AutoFlush = true;
                Trace.Listeners.Add(new ConsoleTraceListener { Name = nameof(Program) });
                Trace.Listeners.Add(new TextWriterTraceListener(Path.Combine(FolderProvider.GetBaseFolder(), "BELREVEX.Sanktionslisten.log"), nameof(Program) + "Log"));
            }

            LicenseProvider.Execute(noView: true);
            TraceLog.LogInfo(License.LicenseInfoString);

            // Only the first argument counts; any further ones are ignored.
            var parameter = args.FirstOrDefault();
            if (string.IsNullOrWhiteSpace(parameter))
            {
                TraceLog.LogError(StringResources.ConsoleParameterMissing);
                return 1;
            }
            if (parameter.StartsWith(TaskParameter, StringComparison.OrdinalIgnoreCase))
            {
                // The prefix is matched case-insensitively and the rest is the task name, e.g.
                // --TASK:Import passes "Import"; "--task:" alone passes an empty name.
                TaskExecutor.RunTask(parameter.Substring(TaskParameter.Length));
                return 0;
            }
            if (string.Equals(parameter, DiagnosticsParameter, StringComparison.OrdinalIgnoreCase))
            {
                DiagnosticsProvider.Run();
                return 0;
            }
            if (parameter.StartsWith(SettingsParameter, StringComparison.OrdinalIgnoreCase))
            {
                // The plugin contract has no settings member: a plugin with settings offers a
                // public ShowSettings().
                var name = parameter.Substring(SettingsParameter.Length);
                var plugin = new ApplicationContext().AllPlugins?.FirstOrDefault(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));
                // GetMethod with Type.EmptyTypes finds only a public parameterless ShowSettings;
                // an unknown plugin or one without it falls through to the unknown-parameter error
                // and exit code 1.
                var show = plugin?.GetType().GetMethod("ShowSettings", Type.EmptyTypes);
                if (show != null)
                {
                    show.Invoke(plugin, null);
                    return 0;
                }
            }
            TraceLog.LogError(string.Format(StringResources.ConsoleParameterUnknown, parameter));
            return 1;
        }
    }
}
