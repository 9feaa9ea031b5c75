/*
 * Carries an entity's header data: issue, entry and validity dates, kind and source designations,
 * source text, description and a journal link. SanctionList.ParseHeader fills every field except
 * JournalUrl. The internal setters limit writes to this assembly, while any caller can read the
 * values.
 */
using System;

namespace BELREVEX.Sanktionslisten.Core.Main.SanctionLists
{
    public class SanctionListEntityHeader
    {
        /// <summary>
        /// Parsed from dateofissue. It is one of the dates EditDateEffective compares.
        /// </summary>
        private DateTime editDate;
        public DateTime EditDate
        {
            get { return editDate; }
            internal set { editDate = value; }
        }

        private string entityType;
        public string EntityType
        {
            get { return entityType; }
            internal set { entityType = value; }
        }


        private string sourceType;
        public string SourceType
        {
            get { return sourceType; }
            internal set { sourceType = value; }
        }

        private DateTime entryDate;
        public DateTime EntryDate
        {
            get { return entryDate; }
            internal set { entryDate = value; }
        }

        /// <summary>
        /// ParseHeader stores DateTime.MinValue here when validfrom cannot be parsed.
        /// </summary>
        private DateTime validFrom;
        public DateTime ValidFrom
        {
            get { return validFrom; }
            internal set { validFrom = value; }
        }

        /// <summary>
        /// ParseHeader stores DateTime.MaxValue here when validto cannot be parsed, so date
        /// comparisons treat the entry as having no end.
        /// </summary>
        private DateTime validTo;
        public DateTime ValidTo
        {
            get { return validTo; }
            internal set { validTo = value; }
        }


        private string source;
        public string Source
        {
            get { return source; }
            internal set { source = value; }
        }

        private string description;
        public string Description
        {
            get { return description; }
            internal set { description = value; }
        }

        /// <summary>
        /// ParseHeader leaves this unassigned.
        /// </summary>
        private string journalUrl;
        public string JournalUrl
        {
            get { return journalUrl; }
            internal set { journalUrl = value; }
        }
    }
}
