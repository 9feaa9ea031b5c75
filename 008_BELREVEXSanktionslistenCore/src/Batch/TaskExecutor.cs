/*
 * Runs one stored batch task without a user interface. It checks the license, loads the task by
 * name through TaskManager and optionally downloads fresh sanction lists. It then hands every
 * enabled target to its plugin with one shared SanctionListInquiry and finally stores the run time
 * through TaskLogFileStorage. Errors are caught and logged at two levels, for the whole run and
 * for each target, so one failing target does not stop the others.
 */
using BELREVEX.Sanktionslisten.Core.Batch.Tasks;
using BELREVEX.Sanktionslisten.Core.Files.Download;
using BELREVEX.Sanktionslisten.Core.Harmonization;
using BELREVEX.Sanktionslisten.Core.Licensing;
using BELREVEX.Sanktionslisten.Core.Main;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Plugins;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using BELREVEX.Sanktionslisten.Core.Shared.Logging;
using BELREVEX.Sanktionslisten.Core.Shared.Math;
using System;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch
{
    /// <summary>
    /// Automatisch aufgerufene Aktionen und Prozeduren.
    /// </summary>
    public static class TaskExecutor
    {
        /// <summary>
        /// Führt den angegebenen Auftrag aus.
        /// </summary>
        public static void RunTask(string taskName)
        {
            try
            {
                TraceLog.LogInfo(String.Format(StringResources.TaskStart, taskName), "");

                // The license is checked before anything else. An invalid license throws and ends
                // the run through the catch below, so no task is loaded.
                LicenseProvider.Execute(noView: true);
                if (License.Valid == false)
                {
                    throw new Exception(StringResources.LicenseInvalid);
                }

                TraceLog.LogInfo(License.LicenseInfoString, "");

                var context = new ApplicationContext();
                var manager = new TaskManager(context);

                // A fresh TaskManager has no tasks in its list yet, so GetTask loads the task from
                // its .dtsk file; a load failure ends the run.
                var task = manager.GetTask(taskName);
                var taskEvalRunData = new TaskLogInfo(taskName);

                if (task.DownloadNewFilesFirst)
                {
                    var downloader = new SanctionListDownloader(context.Config.Reguvis);
                    downloader.ExecuteSafe();  // Kein throw, falls ein Download nicht geklappt hat (Webseite nicht verfügbar).
                }



                // One inquiry object built from the configuration is reused for all targets of the
                // task.
                var inquiry = new SanctionListInquiry(context.Config);

                foreach (var trg in from target in task.Targets where target.Enabled == true select target)
                {
                    ExecuteBatchInquiryTarget(context, inquiry, trg, task.Name);
                }

                // Laufzeit beenden und speichern
                taskEvalRunData.End = DateTime.Now;
                // End is set only after all targets have run. A failure before this point skips
                // writing the task log.
                TaskLogFileStorage.ProcessFile(taskEvalRunData);

                TraceLog.LogInfo(String.Format(StringResources.TaskFinished, taskName), "");

            }
            catch (Exception ex)
            {
                TraceLog.LogException(ex, "");
            }


        }




        private static void ExecuteBatchInquiryTarget(
                ApplicationContext context,
                SanctionListInquiry inquiry,
                Batch.TaskTargets.BatchInquiryPluginTarget target,
                string taskName)
        {
            try
            {
                TraceLog.LogInfo(String.Format(StringResources.TaskTargetExec, target.TargetID, target.PluginName), "");

                // The plugin is looked up by GUID in AllPlugins. An unlicensed plugin is therefore
                // found here and then rejected by the license check below.
                var plugin = context.AllPlugins.Where(pl => pl.PluginGUID == target.PluginGUID).FirstOrDefault();
                if (plugin is null)
                {
                    throw new Exception(String.Format(StringResources.PluginNotFoundError, target.PluginName));
                }
                if (License.LicenseForPlugin(plugin) == false)
                {
                    throw new Exception(String.Format(StringResources.LicenseInvalidForPlugin, plugin.Name));
                }
                if (target.Scopes != null)
                {
                    // Unlicensed scopes are switched off on the target object itself and logged.
                    // The plugin still runs with the remaining enabled scopes instead of the whole
                    // target failing.
                    foreach (var scope in (from s in target.Scopes where s.Enabled == true select s))
                    {
                        if (License.LicenseForBatchScope(plugin, scope) == false)
                        {
                            scope.Enabled = false;
                            TraceLog.LogError(String.Format(StringResources.LicenseInvalidForBatchScope, scope.DisplayName), "");
                        }
                    }
                }

                plugin.ExecuteBatchInquiry(target, inquiry, taskName);
            }
            catch (Exception ex)
            {
                TraceLog.LogException(ex, "");
            }
        }
    }
}
