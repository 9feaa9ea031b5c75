/*
 * Daily schedule rule that repeats every DayInterval days. It builds a readable description and
 * round-trips through a Recurrence XML element whose Type attribute holds the integer value of
 * RecurrenceType.Daily.
 */
using BELREVEX.Sanktionslisten.Core.Resources;
using System;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Recurrence
{
    public class RecurrenceDaily : IRecurrence
    {
        private int dayInterval;

        public RecurrenceType Type
        {
            get { return RecurrenceType.Daily; }
        }
        public string Description
        {
            get
            {
                // An interval of 1 uses the fixed every-day text; any other value, for example 3,
                // is inserted into the daily format string.
                return (DayInterval != 1) ? String.Format(StringResources.RecurrenceDescDaily, DayInterval) : StringResources.EveryDay;
            }
        }

        public int DayInterval
        {
            get
            {
                return dayInterval;
            }
            set
            {
                dayInterval = value;
            }
        }

        public RecurrenceDaily()
        {
            this.DayInterval = 1;
        }

        public void ReadXml(XElement xml)
        {
            // Only the DayInterval element is read. If that element is missing, the int conversion
            // throws instead of keeping the default of 1.
            this.DayInterval = (int)xml?.Element("DayInterval");
        }

        public XElement ToXml()
        {
            return new XElement("Recurrence",
                new XAttribute("Type", (int)this.Type),
                new XElement("DayInterval", this.DayInterval)
                );
        }
    }
}
