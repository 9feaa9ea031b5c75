/*
 * Monthly schedule rule defined by which weeks of the month and which weekdays to run in which
 * months. It reports RecurrenceType.Monthly like RecurrenceMonthly, and ToXml writes
 * RecurrenceMontlySubType 1 alongside it, so readers of the XML can tell the two apart.
 * Description and ToXml both draw on the three properties. ReadXml restores them from child
 * elements of the same names.
 */
using BELREVEX.Sanktionslisten.Core.Resources;
using BELREVEX.Sanktionslisten.Core.Shared.DateRelated;
using System;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Recurrence
{
    public class RecurrenceMonthlyWeekday : IRecurrence
    {
        private Months months;
        private WeeksOfMonth weeksOfMonth;
        private WeekDays weekdays;

        /// <summary>
        /// Always 1 here, against 0 in RecurrenceMonthly.
        /// </summary>
        public static short RecurrenceMontlySubType
        {
            get { return 1; }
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

        public WeeksOfMonth WeeksOfMonth
        {
            get
            {
                return weeksOfMonth;
            }
            set
            {
                weeksOfMonth = value;
            }
        }

        public WeekDays Weekdays
        {
            get
            {
                return weekdays;
            }
            set
            {
                weekdays = value;
            }
        }
        public string Description
        {
            get
            {
                var weeksOfMonth = StringResourceHelper.WeekOfMonthName(this.WeeksOfMonth);
                var weekDays = StringResourceHelper.WeekdaysName(this.Weekdays);
                var months = StringResourceHelper.MonthName(this.Months);

                // The arguments are passed as week of month, weekdays, months, and the
                // RecurrenceDescMonthlyWeekday format string must follow that order.
                return String.Format(StringResources.RecurrenceDescMonthlyWeekday, weeksOfMonth, weekDays, months);
            }
        }

        public void ReadXml(XElement xml)
        {
            this.Months = (Months)(int)xml.Element("Months");
            this.WeeksOfMonth = (WeeksOfMonth)(int)xml.Element("WeeksOfMonth");
            // Each value is read as int; a missing element makes the conversion throw.
            this.Weekdays = (WeekDays)(int)xml.Element("Weekdays");
        }

        public XElement ToXml()
        {
            return new XElement("Recurrence",
                new XAttribute("Type", (int)this.Type),
                new XElement("RecurrenceMontlySubType", RecurrenceMontlySubType),
                new XElement("Months", (int)this.Months),
                new XElement("WeeksOfMonth", (int)this.WeeksOfMonth),
                new XElement("Weekdays", (int)this.Weekdays)
            );
        }

        /// <summary>
        /// A new instance starts at the first week and Monday, while Months stays at the default
        /// value of its type.
        /// </summary>
        public RecurrenceMonthlyWeekday()
        {
            this.WeeksOfMonth = WeeksOfMonth.First;
            this.Weekdays = WeekDays.Monday;
        }
    }
}
