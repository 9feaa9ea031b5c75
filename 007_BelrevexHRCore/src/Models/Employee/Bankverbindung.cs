/*
 * Plain mutable data holder with no logic; every property is nullable and stays null until set, so
 * readers must expect any field to be missing.
 */
using Belrevex.HR.Core.Models.Shared;

namespace Belrevex.HR.Core.Models.Employee
{
    public class Bankverbindung
    {
        /// <summary>
        /// Uses the shared IDTextItem type rather than a plain string.
        /// </summary>
        public IDTextItem? Schluesselart { get; set; }
        public string? Verwendungszweck { get; set; }
        public string? IBAN { get; set; }
        public string? BIC { get; set; }
        public string? Bank { get; set; }
        public string? Kontonummer { get; set; }
        public string? Bankleitzahl { get; set; }
        public string? Empfaenger {get;set;}
        public Verrechnungueber? VerrechnungUeber {get;set;}
        public string? Zahlungsart {get;set;}

    }
}
