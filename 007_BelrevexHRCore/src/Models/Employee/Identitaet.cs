/*
 * Data holder with no logic that mixes typed and dynamic properties; the dynamic ones accept any
 * value and defer member checks to run time.
 */
namespace Belrevex.HR.Core.Models.Employee
{
    public class Identitaet
    {
        public dynamic SteuerID { get; set; }
        public bool? VersicherungsnummerBekannt { get; set; }
        public string? Versicherungsnummer { get; set; }
        public bool? VersicherungsAusweisLiegtVor { get; set; }
        /// <summary>
        /// Land is a class, so both country properties are null until assigned.
        /// </summary>
        public Land Nationalitaet { get; set; }
        public Land GeburtsLand { get; set; }
        public string GeburtsOrt { get; set; }
        public dynamic?Aufenthaltserlaubnis { get; set; }
        public dynamic?Passgueltigkeit { get; set; }
        public dynamic?Arbeitserlaubnis { get; set; }
        public dynamic? EUVersicherungsnummer { get; set; }
        public bool? ErstmaligeAufnahmeBesch {get;set;}
    }
}
