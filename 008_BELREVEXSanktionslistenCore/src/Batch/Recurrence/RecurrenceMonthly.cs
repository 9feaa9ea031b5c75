/*
 * Monthly schedule rule that runs on chosen days of chosen months. It shares
 * RecurrenceType.Monthly with the weekday-based monthly rule, so ToXml also writes
 * RecurrenceMontlySubType 0 to tell the two apart. ReadXml restores only Months and Days.
 */
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.DateRelated;
using System;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Recurrence
{
    public class RecurrenceMonthly : IRecurrence
    {
        private Months months;
        private DaysOfMonth days;

        /// <summary>
        /// Always 0 for this class; the weekday-based monthly rule uses 1.
        /// </summary>
        public static short RecurrenceMontlySubType
        {
            get { return 0; }
        }

        public RecurrenceType Type
        {
            get { return RecurrenceType.Monthly; }
        }

        public Months Months
        {
            get
            {
                return months;
            }
            set
            {
                months = value;
            }
        }

        /// <summary>
        /// Zu bearbeitende Tage
        /// </summary>
        public DaysOfMonth Days
        {
            get
            {
                return days;
            }
            set
            {
                days = value;
            }
        }
        public string Description
        {
            get
            {
                // Both values go through StringResourceHelper, so the format string receives
                // display names rather than raw enum numbers.
                var days = StringResourceHelper.DayOfMonthName(this.Days);
                var month = StringResourceHelper.MonthName(this.Months);

                return String.Format(StringResources.RecurrenceDescMonthly, days, month);
            }
        }

        public void ReadXml(XElement xml)
        {
            this.Months = (Months)(int)xml.Element("Months");
            // Days is read back as uint to match how ToXml writes it. A missing Months or Days
            // element makes the conversion throw.
            this.Days = (DaysOfMonth)(uint)xml.Element("Days");
        }

        public XElement ToXml()
        {
            return new XElement("Recurrence",
                new XAttribute("Type", (int)this.Type),
                new XElement("RecurrenceMontlySubType", RecurrenceMontlySubType),
                new XElement("Months", (int)this.Months),
                new XElement("Days", (uint)this.Days)
            );
        }
    }
}
