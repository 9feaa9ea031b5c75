using BELREVEX.Sanktionslisten.Core.Batch.Recurrence;
using BELREVEX.Sanktionslisten.Core.Tools;
using BELREVEX.Sanktionslisten.Core.Shared.Files;
using System;
using System.IO;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Tasks
{
    /// <summary>
    /// Represents a scheduled Sanctions Information Services download and update.
    /// </summary>
    public class BatchInquiryTaskBase
    {
          /// <summary>
              /// Gets or sets the recurrence configuration that defines how often the task should run.
              /// </summary>
              /// <remarks>
              /// This property serves as the backing storage for the <see cref="Recurrence"/> property.
              /// Initialized to a one-time recurrence.
              /// </remarks>
        protected IRecurrence _Recurrence { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the task should be executed automatically.
        /// If set to <c>false</c> the saved task will be disabled and not executed.
        /// </summary>
        public bool Enabled { get; set; }

        /// <summary>
        /// Gets or sets the name of the task.
        /// </summary>
        /// <remarks>
        /// This name is used to identify the task and produce a path to store output.
        /// </remarks>
        public string Name { get; set; }

        /// <summary>
        /// Gets the path of the XML configuration where this task is stored.
        /// </summary>
        public string FilePath { get; protected set; }

        /// <summary>
        /// Gets or sets a description of the task.
        /// </summary>
        public string Description { get; set; }

        /// <summary>
        /// Gets or sets the date and time when the task should first run.
        /// </summary>
        /// <seealso cref="EndDate"/>
        public DateTime? StartDate { get; set; }

        /// <summary>
        /// Gets or sets the date and time when task execution should stop.
        /// </summary>
        /// <seealso cref="StartDate"/>
        public DateTime? EndDate { get; set; }

        /// <summary>
        /// Gets a description of the task scheduling.
        /// </summary>
        /// <seealso cref="Recurrence"/>
        public string RecurrenceInfo => Recurrence?.Description;

        /// <summary>
        /// Gets or sets the recurrence configuration that defines how often the task should run.
        /// </summary>
        /// <remarks>
        /// Setting a new recurrence automatically clears <see cref="EndDate"/> when the new
        /// <see cref="IRecurrence.Type"/> is <see cref="RecurrenceType.Once"/>.
        /// </remarks>
        public IRecurrence Recurrence
        {
            get
            {
                return this._Recurrence;
            }

            set
            {
                this._Recurrence = value;
                // A null value throws here after the backing field is already replaced.
                if (this._Recurrence.Type == RecurrenceType.Once)
                {
                    // Keeps EndDate consistent with CanHaveEndDate, so a one-time task never
                    // carries a stale end date.
                    this.EndDate = null;
                }
            }
        }

        /// <summary>
        /// Gets whether an end date can be specified for this task.
        /// </summary>
        /// <seealso cref="Recurrence"/>
        public bool CanHaveEndDate => this.Recurrence.Type != RecurrenceType.Once;

        /// <summary>
        /// Gets a value indicating whether the task configuration file exists on disk.
        /// </summary>
        public bool FileExists { get; protected set; }

        /// <summary>
        /// Gets or sets a value indicating if NEW files should be downloaded before updating local data for each target that is selected.
        /// </summary>
        public bool DownloadNewFilesFirst { get; set; }

        /// <summary>
        /// Defaults for a new, unsaved task: a one-time recurrence, enabled, and download-first on.
        /// FileExists stays false until Save or a load succeeds.
        /// </summary>
        internal BatchInquiryTaskBase()
        {
            this._Recurrence = new RecurrenceOnce();
            this.Enabled = true;
            this.DownloadNewFilesFirst = true;
        }

        internal BatchInquiryTaskBase(string path)
        {
            this._Recurrence = new RecurrenceOnce();
            this.Enabled = true;
            this.DownloadNewFilesFirst = true;
            // Loading runs after the defaults, so values present in the file override them.
            this._LoadFile(path);
        }

        protected void _LoadFile(string path)
        {
            this.FilePath = path;
            // The name always comes from the file name, not from the XML content, so renaming the
            // file renames the task.
            this.Name = Path.GetFileNameWithoutExtension(path);
            var xml = XDocument.Load(path, LoadOptions.PreserveWhitespace);
            // If the root element is not "Task", this passes null and _ReadXml throws; FileExists
            // then stays false.
            this._ReadXml(xml.Element("Task"));
            this.FileExists = true;
        }

        protected virtual void _ReadXml(XElement xml)
        {
            this.Description = xml.Element("Description")?.Value.NormalizeNewLines();
            // A missing element gives null, which Convert.ToBoolean turns into false, so a file
            // without Enabled loads as disabled rather than keeping the constructor default.
            this.Enabled = Convert.ToBoolean(xml.Element("Enabled")?.Value);
            // Dates are written with DateTime.ToString and read with TryParse under the current
            // culture; an empty element from a null date, or unparseable text, yields null.
            this.StartDate = DateTime.TryParse(xml.Element("StartDate")?.Value, out var startDate) ? startDate : (DateTime?)null;
            this.EndDate = DateTime.TryParse(xml.Element("EndDate")?.Value, out var endDate) ? endDate : (DateTime?)null;
            // Assigned through the property so that a one-time recurrence clears the EndDate read
            // just above.
            this.Recurrence = this.ReadRecurrence(xml.Element("Recurrence"));
            // Like Enabled, a missing element reads as false, not as the constructor default of
            // true.
            this.DownloadNewFilesFirst = Convert.ToBoolean(xml.Element("DownloadNewFilesFirst")?.Value);
        }

        protected XElement ToXml()
        {
            return new XElement("Task",
                new XElement("Description", this.Description),
                new XElement("Enabled", this.Enabled.ToString()),
                new XElement("StartDate", this.StartDate.ToString()),
                new XElement("EndDate", this.EndDate.ToString()),
                new XElement("DownloadNewFilesFirst", this.DownloadNewFilesFirst.ToString()),
                this.Recurrence.ToXml());
        }

        private IRecurrence ReadRecurrence(XElement node)
        {
            IRecurrence result;
            // A missing "Type" attribute throws on the explicit cast; an unknown value returns
            // null, and assigning null to Recurrence then throws.
            switch ((RecurrenceType)(int)node.Attribute("Type"))
            {
                case RecurrenceType.Once:
                    result = new RecurrenceOnce();
                    break;
                case RecurrenceType.Daily:
                    result = new RecurrenceDaily();
                    break;
                case RecurrenceType.Weekly:
                    result = new RecurrenceWeekly();
                    break;
                case RecurrenceType.Monthly:
                    // The monthly variant is chosen by RecurrenceMontlySubType; any value other than
                    // RecurrenceMontlySubType yields the weekday-based variant.
                    if ((short)(int)node.Element("RecurrenceMontlySubType") == RecurrenceMonthly.RecurrenceMontlySubType)
                    {
                        result = new RecurrenceMonthly();
                    }
                    else
                    {
                        result = new RecurrenceMonthlyWeekday();
                    }

                    break;
                default:
                    return null;
            }

            // Type-specific settings are read only after the concrete recurrence is chosen.
            result.ReadXml(node);
            return result;
        }
    }
}
