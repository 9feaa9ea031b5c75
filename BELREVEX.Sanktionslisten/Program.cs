using BELREVEX.Sanktionslisten.Core.Batch;
using BELREVEX.Sanktionslisten.Core.Diagnostics;
using BELREVEX.Sanktionslisten.Core.Licensing;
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
    /// (--task:&lt;name&gt;), or the diagnostics (--diagnose). Its log goes to the console and to
    /// BELREVEX.Sanktionslisten.log in its base folder.
    /// </summary>
    public static class Program
    {
        public const string TaskParameter = "--task:";
        public const string DiagnosticsParameter = "--diagnose";

        public static int Main(string[] args)
        {
            if (Trace.Listeners[nameof(Program)] == null)
            {
                Trace.AutoFlush = true;
                Trace.Listeners.Add(new ConsoleTraceListener { Name = nameof(Program) });
                Trace.Listeners.Add(new TextWriterTraceListener(Path.Combine(FolderProvider.GetBaseFolder(), "BELREVEX.Sanktionslisten.log"), nameof(Program) + "Log"));
            }

            LicenseProvider.Execute(noView: true);
            TraceLog.LogInfo(License.LicenseInfoString);

            var parameter = args.FirstOrDefault();
            if (string.IsNullOrWhiteSpace(parameter))
            {
                TraceLog.LogError(StringResources.ConsoleParameterMissing);
                return 1;
            }
            if (parameter.StartsWith(TaskParameter, StringComparison.OrdinalIgnoreCase))
            {
                TaskExecutor.RunTask(parameter.Substring(TaskParameter.Length));
                return 0;
            }
            if (string.Equals(parameter, DiagnosticsParameter, StringComparison.OrdinalIgnoreCase))
            {
                DiagnosticsProvider.Run();
                return 0;
            }
            TraceLog.LogError(string.Format(StringResources.ConsoleParameterUnknown, parameter));
            return 1;
        }
    }
}
