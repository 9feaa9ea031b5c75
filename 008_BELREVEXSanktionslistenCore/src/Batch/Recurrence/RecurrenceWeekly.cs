using BELREVEX.Sanktionslisten.Core.Shared.DateRelated;
using System;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Recurrence
{
    /// <summary>
    /// Stellt den wöchentlichen Ablauf des Prozesses dar.
    /// </summary>
    public class RecurrenceWeekly : IRecurrence
    {
        private int _weekInterval;
        /// <summary>
        /// Monday is the default until a value is set or read from XML; the interval starts at
        /// zero.
        /// </summary>
        private WeekDays _weekDays = WeekDays.Monday;

        /// <summary>
        /// Gibt den <see cref="RecurrenceType"/> des Zeitplans an.
        /// </summary>
        public RecurrenceType Type
        {
            get { return RecurrenceType.Weekly; }
        }

        /// <summary>
        /// Gibt die Wochenintervall-Angabe in Wochen wieder.
        /// </summary>
        public int WeekInterval
        {
            get { return _weekInterval; }
            set { _weekInterval = value; }
        }

        /// <summary>
        /// Bestimmt anhand eines <see cref="WeekDays"/> Values, welcher Tage an denen Die Liste erstellt wird.
        /// </summary>
        public WeekDays Weekdays
        {
            get { return _weekDays; }
            set { _weekDays = value; }
        }

        /// <summary>
        /// Gibt eine kurze Beschreibung des Zeitplans wieder.
        /// </summary>
        public string Description
        {
            get
            {
                string weekDays = Resources.StringResourceHelper.WeekdaysName(Weekdays);
                // An interval of one uses a separate resource text without the count; any other
                // value, including zero, is formatted into the general text.
                if(WeekInterval == 1)
                {
                    return string.Format(Resources.StringResources.RecurrenceDescWeeklyIntervalOne, weekDays);
                }
                else
                {
                    return string.Format(Resources.StringResources.RecurrenceDescWeekly, WeekInterval, weekDays);
                }
            }
        }

        /// <summary>
        /// Serialisiet das Objekt <see cref="RecurrenceWeekly"/> aus einem XML.
        /// </summary>
        /// <param name="xml">Das in XML serialisierte Objekt.</param>
        public void ReadXml(XElement xml)
        {
            // The explicit XElement casts throw if the element is missing or not an integer, so
            // both elements must be present in the XML being read.
            this.WeekInterval = (int)xml.Element(nameof(WeekInterval));
            // The day set is stored as the integer value of the WeekDays enum and cast back
            // without range checking.
            this.Weekdays = (WeekDays)(int)xml.Element(nameof(Weekdays));
        }

        /// <summary>
        /// Serialisiert das <see cref="RecurrenceWeekly"/>-Objekt in XML.
        /// </summary>
        /// <returns></returns>
        public XElement ToXml()
        {
            return new XElement("Recurrence",
                new XAttribute(nameof(Type), (int)Type),
                new XElement(nameof(WeekInterval), WeekInterval),
                new XElement(nameof(Weekdays), (int)Weekdays));
        }
    }
}
