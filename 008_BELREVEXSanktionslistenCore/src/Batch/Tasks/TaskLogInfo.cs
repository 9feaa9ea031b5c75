/*
 * Records one task run: Start comes from the local clock at construction, End is assigned later,
 * and ToXml writes both as a Run element.
 */
using System;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Tasks
{
    internal class TaskLogInfo
    {
        private readonly string taskName;
        private readonly DateTime start;
        private DateTime end;

        public string TaskName => this.taskName;

        public DateTime Start => this.start;

        public DateTime End
        {
            get { return this.end; }
            internal set { this.end = value; }
        }

        internal TaskLogInfo(string taskName)
        {
            this.taskName = taskName;
            this.start = DateTime.Now;
        }

        public XElement ToXml()
        {
            // Both times use current-culture ToString, which GetLogTime reads back with
            // DateTime.Parse; an unset End is written as the default DateTime.
            return new XElement("Run",
                new XElement("Start", this.Start.ToString()),
                new XElement("End", this.End.ToString()));
        }
    }
}
