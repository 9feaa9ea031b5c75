/*
 * Keeps one XML run log per task in the tasks folder, named after the task plus ".log", with a Log
 * root. ProcessFile appends one Run entry per call and creates the file on first use, while
 * GetLogTime reads back the latest Start over all entries.
 */
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Tasks
{
    internal class TaskLogFileStorage
    {
        internal static void ProcessFile(TaskLogInfo loginfo)
        {
            string path = GetLogFilePath(loginfo.TaskName);
            if (!File.Exists(path))
            {
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                XmlFileTools.SaveXml(new XElement("Log", loginfo.ToXml()), path);
            }
            else
            {
                // The whole file is loaded, extended and rewritten; a file without a Log root
                // throws here.
                XDocument xml = XDocument.Load(path);
                xml.Element("Log").Add(loginfo.ToXml());
                xml.Save(path);
            }
        }

        internal static DateTime? GetLogTime(string taskName)
        {
            string path = GetLogFilePath(taskName);
            if (!File.Exists(path))
                return null;

            try
            {
                // This is the latest start time in the log file.
                return XDocument.Load(path, LoadOptions.PreserveWhitespace)
                    .Descendants("Run")
                    .Select(e => DateTime.Parse(e.Element("Start").Value))
                    .Max();
            }
            catch (Exception)
            {
                // An empty log makes Max throw, so it returns null, like any load or date-parse
                // failure.
                return null;
            }
        }

        public static string GetLogFilePath(string taskName)
        {
            return Path.Combine(FolderProvider.GetTasksFolder(), taskName + ".log");
        }
    }
}
