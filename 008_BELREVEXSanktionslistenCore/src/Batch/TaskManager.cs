/*
 * Keeps the in-memory list of batch inquiry tasks and the pool of batch targets they can use. The
 * constructor builds that pool from the licensed plugins, and every task created or loaded from a
 * .dtsk file in the tasks folder receives it. ReadTasks loads tasks in bulk, GetTask loads them
 * one at a time, and DeleteTask removes a task's file, its result log and its list entry. The
 * static helpers load only a task's base data or start an external helper program to register or
 * delete a task.
 */
using BELREVEX.Sanktionslisten.Core.Batch.TaskTargets;
using BELREVEX.Sanktionslisten.Core.Batch.Tasks;
using BELREVEX.Sanktionslisten.Core.Licensing;
using BELREVEX.Sanktionslisten.Core.Main;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using BELREVEX.Sanktionslisten.Core.Shared.Logging;
using MoreLinq;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch
{
    public class TaskManager
    {
        /// <summary>
        /// Filled by UpdateAvailableTargets, with one entry per plugin batch target that passes the
        /// license check.
        /// </summary>
        private List<Batch.TaskTargets.BatchInquiryPluginTarget> m_batchInquiryTargets;
        private readonly List<BatchInquiryTask> m_tasks;

        /// <summary>
        /// Alle Aufträge.
        /// </summary>
        public List<BatchInquiryTask> Tasks
        {
            get { return this.m_tasks; }
        }

        /// <summary>
        /// Erzeut eine neue Instanz.
        /// </summary>
        public TaskManager(ApplicationContext context)
        {
            this.m_tasks = new List<BatchInquiryTask>();
            // Tasks is left empty here; callers fill it with ReadTasks or GetTask.
            this.UpdateAvailableTargets(context);
        }


        /// <summary>
        /// Aktualisiert die Lizenzierten Plugins mit Batch-Interface für den Aufruf ohne Benutzeroberfläche.
        /// </summary>
        public void UpdateAvailableTargets(ApplicationContext context)
        {
            // For example, a licensed plugin offering three batch targets, two of them licensed
            // for batch inquiry, adds two entries.
            this.m_batchInquiryTargets = context.LicensedPlugins.SelectMany(p =>
                     p.GetBatchTargets()
                     .Where(t => License.LicenseForPluginBatchInquiry(p, t))
                     .Select(t => new Batch.TaskTargets.BatchInquiryPluginTarget(p, t))).ToList();
        }

        /// <summary>
        /// Erstellt alle konfigurierten Aufträge neu.
        /// </summary>
        public void ReadTasks()
        {
            this.Tasks.Clear();

            foreach (var file in Directory.EnumerateFiles(FolderProvider.GetTasksFolder(), "*.dtsk"))
            {
                try
                {
                    // A file that fails to load is skipped without logging, so one broken task
                    // file does not prevent loading the rest.
                    this.Tasks.Add(new BatchInquiryTask(this.m_batchInquiryTargets, file));
                }
                catch (Exception) { }
            }
        }

        /// <summary>
        /// Erzeugt eine neue Aufgabe.
        /// </summary>
        public BatchInquiryTask CreateNewTask()
        {
            return new BatchInquiryTask(this.m_batchInquiryTargets);
        }

        public BatchInquiryTask GetTask(string taskName)
        {
            // A task already in the list is returned as is, matched by its Name. Otherwise the
            // file named after taskName is loaded and added to the list.
            var task = this.Tasks.Where(t => t.Name == taskName).FirstOrDefault();
            if (task != null)
            {
                return task;
            }

            try
            {
                var taskFilePath = System.IO.Path.Combine(FolderProvider.GetTasksFolder(), $"{taskName}.dtsk");
                task = new BatchInquiryTask(this.m_batchInquiryTargets, taskFilePath);
                this.Tasks.Add(task);
                return task;
            }
            catch (Exception ex)
            {
                // Load errors are rethrown with the task name and the original message, keeping
                // the original as the inner exception.
                throw new Exception(String.Format(StringResources.TaskLoadException, taskName, ex.Message), ex);
            }
        }

        /// <summary>
        /// Löscht einen existierenden Task.
        /// </summary>
        public void DeleteTask(BatchInquiryTask task)
        {
            var taskFilePath = task.FilePath;
            if (File.Exists(taskFilePath))
            {
                File.Delete(taskFilePath);
            }


            ///Lösche auch die ggf. vorhandene Ergebnis-Datei.
            var taskResultFilePath = TaskLogFileStorage.GetLogFilePath(task.Name);
            // TaskLogFileStorage derives the result file path from the task name. Each file is
            // deleted only when it is present.
            if (File.Exists(taskResultFilePath))
            {
                File.Delete(taskResultFilePath);
            }


            this.Tasks.Remove(task);
        }

        /// <summary>
        /// Lädt die Basisdaten eines Tasks.
        /// </summary>
        public static BatchInquiryTaskBase LoadTaskBase(string taskName)
        {
            try
            {
                var taskFilePath = System.IO.Path.Combine(FolderProvider.GetTasksFolder(), $"{taskName}.dtsk");
                // Unlike GetTask, this needs no target pool and adds nothing to a list.
                return new BatchInquiryTaskBase(taskFilePath);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format(StringResources.TaskLoadException, taskName, ex.Message), ex);
            }
        }

        public static void ExecRegisterTaskAsAdmin(BatchInquiryTask Task)
        {
            ExecRegisterTask("--register-geotask:" + Task.Name);
        }
        public static void ExecDeleteTaskAsAdmin(BatchInquiryTask Task)
        {
            ExecRegisterTask("--delete-geotask:" + Task.Name);
        }

        private static void ExecRegisterTask(string cmd)
        {
            // Quotes are escaped and a trailing backslash is doubled so the helper receives the
            // command as one quoted argument. For example, --delete-geotask:abc\ becomes
            // "--delete-geotask:abc\\", whose closing quote is then not escaped.
            var escapedCmd = cmd.Replace("\"", "\\\"");
            if (escapedCmd.EndsWith("\\"))
            {
                escapedCmd += "\\";
            }

            var startInfo = new ProcessStartInfo();
            startInfo.FileName = FolderProvider.GetTaskRegisterHelperExePath();
            startInfo.Arguments = "\"" + escapedCmd + "\"";

            var proc = new Process();
            proc.StartInfo = startInfo;

            proc.Start();
            // The call blocks until the helper program exits.
            proc.WaitForExit();
        }
    }
}
