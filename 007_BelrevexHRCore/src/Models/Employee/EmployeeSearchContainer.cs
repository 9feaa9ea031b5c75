/*
 * Shapes a paged search result: the container bundles one page of EmployeeSearch rows with the
 * paging parameters in Search and two totals. No logic runs here, so keeping these values
 * consistent is up to the code that fills them.
 */
using System;

namespace Belrevex.HR.Core.Models.Employee
{
    public class EmployeeSearchContainer
    {
        /// <summary>
        /// Has no initializer, so it is null until assigned, not an empty array.
        /// </summary>
        public EmployeeSearch[] Results { get; set; }
        public Search Search { get; set; }
        public int TotalCount { get; set; }
        public int UnfilteredTotalCount { get; set; }
    }

    public class Search
    {
        /// <summary>
        /// Typed dynamic, so member access on it is resolved at run time, not checked by the
        /// compiler.
        /// </summary>
        public dynamic? Expression { get; set; }
        public int PageNumber { get; set; }
        public int PageSize { get; set; }
    }

    public class EmployeeSearch
    {
        public int MdNr { get; set; }
        public int AnNr { get; set; }
        public DateTime Periode { get; set; }
        public string Anzeigename { get; set; }
        public string Vorname { get; set; }
        public string Nachname { get; set; }
        public string Geschlecht { get; set; }
        public DateTime? Ersteintritt { get; set; }
        public DateTime? Eintritt { get; set; }
        public DateTime? Austritt { get; set; }
        public bool HatPassbild { get; set; }
        public int Personengruppenschluessel { get; set; }
        public string DivisionKey { get; set; }
    }
}
