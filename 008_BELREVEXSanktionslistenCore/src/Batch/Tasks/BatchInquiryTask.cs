using BELREVEX.Sanktionslisten.Core.Batch.Recurrence;
using BELREVEX.Sanktionslisten.Core.Batch.TaskTargets;
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using BELREVEX.Sanktionslisten.Core.Shared.Logging;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Tasks
{
    /// <summary>
    /// Represents a scheduled Sanctions Information Services download and update.
    /// </summary>
    public class BatchInquiryTask : BatchInquiryTaskBase
    {
        private readonly DateTime? lastRunTime;

        public DateTime? LastRunTime => this.lastRunTime;

        /// <summary>
        /// Targets are mapped before anything else so that _ReadXml can enable the matching
        /// entries.
        /// </summary>
        internal BatchInquiryTask(List<BatchInquiryPluginTarget> availableTargets)
        {
            this.MapTargets(availableTargets);
        }

        /// <summary>
        /// Initializes a task from an existing xml configuration file. While the <see cref="BatchHelper"/> class is the normal way to edit the configuration, it is also possible to create a task configuration directly from file.
        /// </summary>
        /// <param name="path">The path to the task configuration xml file</param>
        /// <param name="availableTargets">The targets that can be selected for this task.</param>
        internal BatchInquiryTask(List<BatchInquiryPluginTarget> availableTargets, string path)
        {
            // Must precede _LoadFile, because the overridden _ReadXml looks up entries in Targets.
            this.MapTargets(availableTargets);
            this._LoadFile(path);

            // Read after loading because the log file is keyed by Name, which _LoadFile sets from
            // the file name.
            this.lastRunTime = TaskLogFileStorage.GetLogTime(this.Name);
        }

        /// <summary>
        /// Gets the plugin and target that this task will execute.
        /// </summary>
        public List<BatchInquiryPluginTarget> Targets { get; internal set; }

        /// <summary>
        /// Gets a target description for this task.
        /// </summary>
        public string TargetsInfo => this.GetTargetsString();

        #region Methods

        /// <summary>
        /// Saves this task to a xml file.
        /// </summary>
        public void Save()
        {
            // An unsaved task, or one without a path, is stored under the tasks folder as Name
            // plus ".dtsk".
            if (!this.FileExists || string.IsNullOrWhiteSpace(this.FilePath))
            {
                this.FilePath = Path.Combine(FolderProvider.GetTasksFolder(),
                    this.Name + ".dtsk");
            }

            // Creates the folder on first save so that writing the file does not fail.
            Directory.CreateDirectory(Path.GetDirectoryName(this.FilePath));

            var task = this.ToXml();

            // Now we have to add the targets to the Task node
            task.Add(this.Targets
                .Where(t => t.Enabled)
                .Select(t => t.ToXml()));

            // save the XML config file
            XmlFileTools.SaveXml(task, this.FilePath);

            // Later saves keep FilePath even if Name changes.
            this.FileExists = true;
        }

        protected override void _ReadXml(XElement xml)
        {
            base._ReadXml(xml);
            //Get the targets
            foreach (var target in xml.Elements(nameof(BatchInquiryPluginTarget)))
            {
                // A target element missing PluginName or TargetID throws here, although the error
                // message below tolerates missing elements.
                var matchedTarget = this.Targets.Where(l => l.PluginName == target.Element("PluginName").Value &&
                                                            l.TargetID == target.Element("TargetID").Value).FirstOrDefault();
                // Targets in the file that no longer exist are logged and skipped instead of
                // failing the whole load.
                if (matchedTarget != null)
                    matchedTarget.ReadXmlAndApply(target);
                else
                {
                    TraceLog.LogError(string.Format(StringResources.TaskErrorTargetUnknown, this.Name, target.Element("PluginName")?.Value, target.Element("TargetID")?.Value));
                }
            }
        }

        private void MapTargets(List<BatchInquiryPluginTarget> availableTargets)
        {
            this.Targets = new List<BatchInquiryPluginTarget>();

            foreach (var target in availableTargets)
            {
                // Each task gets its own copies, so enabling a target for one task does not change
                // the shared list.
                this.Targets.Add(new BatchInquiryPluginTarget(target));
            }
        }

        private string GetTargetsString()
        {
            if (this.Targets != null)
            {
                // An empty string is returned both when no target is selected and when Targets is
                // null.
                if (this.Targets.Where(t => t.Enabled).Any())
                    return string.Join(", ",
                        this.Targets.Where(t => t.Enabled)
                        .Select(t => t.TargetName));
            }

            return string.Empty;
        }
        #endregion
    }
}
