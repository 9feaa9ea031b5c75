using BELREVEX.Sanktionslisten.Core.Resources;
using System;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Recurrence
{
    /// <summary>
    /// Stellt ein einmaliges durchlaufen des Prozesses für einen Stichtag dar.
    /// Zum Angegebenen Stichttag wird unmittelbar mit der Prüfung begonnen (sofern das Programm zu diesem Zeitpunkt läuft).
    /// </summary>
    public class RecurrenceOnce : IRecurrence
    {
        /// <summary>
        /// Gibt den <see cref="RecurrenceType"/> des Zeitplans an.
        /// </summary>
        public RecurrenceType Type {
            // The type is fixed per class, so the Type attribute written by ToXml can be used to
            // decide which class to instantiate when reading.
            get { return RecurrenceType.Once; }
        }

        /// <summary>
        /// Gibt die Angabe für die iCal Recurrence-Rule an.
        /// <para>
        /// Bei <see cref="RecurrenceOnce"/> immer leer.
        /// </para>
        /// </summary>
        public string RecurrenceRule
        {
            get { return string.Empty; }
        }

        /// <summary>
        /// Gibt eine kurze Beschreibung des Zeitplans wieder.
        /// </summary>
        public string Description
        {
            get { return Resources.StringResources.RecurrenceDescOnce; }
        }

        /// <summary>
        /// Serialisiert <see cref="RecurrenceOnce"/> aus einer XML.
        /// </summary>
        /// <param name="xml">Die zuvor mit <see cref="ToXml"/> serialisierte daten.</param>
        public void ReadXml(XElement xml)
        {
        }

        /// <summary>
        /// Serialisiert <see cref="RecurrenceOnce"/> in XML.
        /// </summary>
        /// <returns></returns>
        public XElement ToXml()
        {
            // Only the Type attribute is written; there is no other state, which is why ReadXml
            // has nothing to restore.
            return new XElement("Recurrence", new XAttribute(nameof(Type), (int)Type));
        }
    }
}
