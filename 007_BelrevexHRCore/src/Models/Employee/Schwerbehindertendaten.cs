/*
 * Data holder without logic; most fields are dynamic, so their stored types are decided by
 * whatever assigns them and checked only at run time.
 */
using Belrevex.HR.Core.Models.Shared;

namespace Belrevex.HR.Core.Models.Employee
{
    public class Schwerbehindertendaten
    {
        public dynamic EmployeeKey { get; set; }
        /// <summary>
        /// A non-nullable int, so it reads 0 when never set.
        /// </summary>
        public int Id { get; set; }
        public IDTextItem? Kennzeichnung { get; set; }
        public dynamic? GradDerBehinderung { get; set; }
        public dynamic? GueltigAb { get; set; }
        public dynamic? GueltigBis { get; set; }
        /// <summary>
        /// A plain bool, so it reads false when never set.
        /// </summary>
        public bool Unbefristet {get;set;}
        public int? AbweichenderSonderurlaub {get;set;}
        public dynamic? ZustaendigesAmt {get;set;}
        public dynamic? Standort {get;set;}
        public dynamic? Aktenzeichen {get;set;}
        public dynamic? Pflichtplaetze { get; set; }
        public dynamic? BeginnBehinderung { get; set; }
    }
}
