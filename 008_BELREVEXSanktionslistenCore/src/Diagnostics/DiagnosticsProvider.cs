/*
 * Writes a diagnostic report to the trace log under the custom category. Run builds an
 * ApplicationContext, lists the loaded plugins, and then, if a configuration exists, checks the
 * newest local file of each configured sanction list and lists the scheduled tasks. An exception
 * while building the context, or anywhere outside the per-list checks, ends the report early; only
 * its message is logged, followed by the closing footer. Each sanction list is checked in its own
 * try block, so one invalid file does not stop the checks of the other lists.
 */
using BELREVEX.Sanktionslisten.Core.Config;
using BELREVEX.Sanktionslisten.Core.Files;
using BELREVEX.Sanktionslisten.Core.Main;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.Logging;
using System;
using System.Linq;

namespace BELREVEX.Sanktionslisten.Core.Diagnostics
{
	public static class DiagnosticsProvider
	{
		#region Öffentliche Methoden

		/// <summary>
		/// The try block covers everything between the header and the footer, so the "done" line
		/// and the separator are always written, even after an exception.
		/// </summary>
		public static void Run()
		{
			TraceInfo(new string('-', 30));
			TraceInfo(ResourceProvider.DiagnosticsStart);
			TraceInfo(new string('-', 30));

			try
			{
				TraceInfo(ResourceProvider.DiagnosticsCheckContext);
				// Building the context is the check itself: if the constructor throws, the plugin,
				// list and task sections are all skipped.
				var applicationContext = new ApplicationContext();
				TraceInfo(ResourceProvider.DiagnosticsEndCheckContext);
				TraceInfo(new string('-', 30));

				// Only null counts as "no plugins"; an empty collection takes the else branch and
				// writes just the heading.
				if (applicationContext.AllPlugins == null)
				{
					TraceInfo(ResourceProvider.DiagnosticsNoPluginsLoaded);
					TraceInfo(new string('-', 30));
				}
				else
				{
					TraceInfo(ResourceProvider.DiagnosticsAvailablePlugins);

					foreach (var p in applicationContext.AllPlugins)
					{
						TraceInfo(ResourceProvider.DiagnosticsPluginName + p.Name);
						TraceInfo(string.Format(ResourceProvider.DiagnosticsPluginGUID, p.PluginGUID));
						// The folders are joined with newlines, so each resolve folder appears on
						// its own line inside a single trace message.
						TraceInfo(ResourceProvider.DiagnosticsAssemblyResolveFolders + string.Join(Environment.NewLine, p.AssemblyResolveFolders));
						TraceInfo(new string('-', 30));
					}
				}

				// Lists and tasks are checked only when the configuration exists; otherwise a
				// single hint is written.
				if (!applicationContext.Config.ConfigExists)
				{
					TraceInfo(ResourceProvider.DiagnosticsCheckContext_NoConfigExisting);
				}
				else
				{
					ValidateSanctionLists(applicationContext.Config);
					ValidateTasks(applicationContext);
				}
			}
			catch (Exception exception)
			{
				TraceInfo(exception.Message);
			}

			TraceInfo(ResourceProvider.DiagnosticsDone);
			TraceInfo(new string('-', 30));
		}

		/// <summary>
		/// Prüft anhand der Konfiguration, ob die definierten Sanktionslisten zur Verfügung stehen.
		/// </summary>
		public static void ValidateSanctionLists(MainConfig config)
		{
			// Disabled lists are also checked; their Enabled flag is only printed.
			foreach (var sanctionList in config.Reguvis.ListTypes)
			{
				TraceInfo(ResourceProvider.Prefix_List + sanctionList.DisplayName + ResourceProvider.Prefix_ListID + sanctionList.ListId + "]");

				TraceInfo(string.Format(ResourceProvider.DiagnosticsEnabled, sanctionList.Enabled));

				// A null result means no local file was found for this list, which is reported as
				// missing.
				var fileInfo = SanctionListFileProvider.GetLatestSanctionListFileInfo(config.Reguvis, sanctionList);
				if (fileInfo != null)
				{
					try
					{
						TraceInfo(ResourceProvider.DiagnosticsFile + fileInfo.FilePath + "]");
						TraceInfo(string.Format(ResourceProvider.DiagnosticsFileDate, fileInfo.FileDate));
						TraceInfo(string.Format(ResourceProvider.DiagnosticsDownloadDate, fileInfo.DownloadDate));

						// Validation reports an invalid file by throwing, so the "valid file" line
						// below is reached only when validation returns.
						SanctionListFileProvider.ValidateSanctionListFile(sanctionList, fileInfo.FilePath);

						TraceInfo(ResourceProvider.Prefix_File + "[" + fileInfo.FileName + ResourceProvider.Hint_ValidFile);
					}
					catch (Exception exception)
					{
						TraceInfo(exception.Message);
					}
				}
				else
				{
					TraceInfo(ResourceProvider.DiagnosticsFileMissing);
				}

				TraceInfo(new string('-', 30));
			}
		}

		/// <summary>
		/// Prüft anhand der Konfiguration, ob die definierten Planungsvorgänge korrekt sind.
		/// </summary>
		private static void ValidateTasks(ApplicationContext c)
		{
			TraceInfo(ResourceProvider.DiagnosticsCheckTaskManager);

			// ReadTasks must run before Tasks is enumerated, because the manager is new and has
			// read nothing yet.
			var manager = new Batch.TaskManager(c);
			manager.ReadTasks();

			foreach (var task in manager.Tasks)
			{
				TraceInfo(ResourceProvider.Prefix_Task + task.Name);
				TraceInfo(string.Format(ResourceProvider.Prefix_TaskEnabled, task.Enabled));
				TraceInfo(ResourceProvider.Prefix_TaskListsAndInquiries + task.TargetsInfo);
				TraceInfo(string.Format(ResourceProvider.Prefix_DownloadNewFiles, task.DownloadNewFilesFirst));
				TraceInfo(ResourceProvider.Prefix_Recurrence + task.RecurrenceInfo);

				TraceInfo(ResourceProvider.Prefix_StartDate + task.StartDate.ToString());

				// An end date is printed only for recurring tasks that have one; for one-off tasks
				// it is never printed.
				if (task.Recurrence.Type != Batch.Recurrence.RecurrenceType.Once)
				{
					if (task.EndDate.HasValue)
					{
						TraceInfo(ResourceProvider.Prefix_EndDate + task.EndDate.Value.ToString());
					}
				}

				if (task.LastRunTime.HasValue)
				{
					TraceInfo(ResourceProvider.Prefix_LastRun + task.LastRunTime.Value.ToString());
				}
				else
				{
					TraceInfo(ResourceProvider.Hint_LastRunNotKnown);
				}

				TraceInfo(new string('-', 30));
			}
		}

		/// <summary>
		/// Schreibt alle Informationen der Diagnose als eine Trace-Meldung mit der Kategorie Custom.
		/// </summary>
		private static void TraceInfo(string message)
		{
			// Every line of the report goes through this method, so all of it shares one trace
			// category.
			TraceLog.LogInfo(message, TraceLog.CustomTraceCategory);
		}
		#endregion

	}
}
