/*
 * Plain data classes with only auto-properties and no logic, holding job-posting application
 * statistics and employee records. Listentry nests arrays of Spreadoverstate, each listing
 * Application id pairs, and Stategrouptimeline entries, whose input list uses Applicationsinput.
 * EmployeeListData pairs an Employeekey and Name with dates, and Employee groups Key, Person,
 * Adresse and further sections. Nothing sets defaults, so reference-typed properties and arrays
 * stay null until a caller assigns them.
 */
using Belrevex.HR.Core.Models.Shared;
using System;

namespace Belrevex.HR.Core.Models.Employee
{
    public class Listentry
    {
        public string JobPostingKey { get; set; }
        public string JobPostingName { get; set; }
        public string JobPostingNr { get; set; }
        public string JobPostingFrom { get; set; }
        public int ApplicantCount { get; set; }
        /// <summary>
        /// Stored independently of ApplicantCount; nothing in this class computes or checks one
        /// from the other.
        /// </summary>
        public float ApplicantPercent { get; set; }
        public Spreadoverstate[] SpreadOverStates { get; set; }
        /// <summary>
        /// Untyped elements, so readers must cast each item before using it.
        /// </summary>
        public object[] SourceOfApplications { get; set; }
        public Stategrouptimeline[] StategroupTimeline { get; set; }
    }

    public class Spreadoverstate
    {
        public int StateGroupId { get; set; }
        public string StateGroupName { get; set; }
        public int StateId { get; set; }
        public string StateName { get; set; }
        /// <summary>
        /// Kept separately from Applications, so it need not equal Applications.Length.
        /// </summary>
        public int ApplicationCount { get; set; }
        public Application[] Applications { get; set; }
    }

    public class Application
    {
        public int ApplicantId { get; set; }
        public int ApplicationId { get; set; }
    }

    public class Stategrouptimeline
    {
        public DateTime Date { get; set; }
        /// <summary>
        /// Four parallel name, count and list groups per Date; only the input list is typed, while
        /// the completed, selection and decision lists are object arrays.
        /// </summary>
        public string StateGroupNameCompleted { get; set; }
        public string StateGroupNameInput { get; set; }
        public string StateGroupNameSelection { get; set; }
        public string StateGroupNameDecision { get; set; }
        public int StateGroupCountCompleted { get; set; }
        public int StateGroupCountInput { get; set; }
        public int StateGroupCountSelection { get; set; }
        public int StateGroupCountDecision { get; set; }
        public object[] ApplicationsCompletet { get; set; }
        public Applicationsinput[] ApplicationsInput { get; set; }
        public object[] ApplicationsSelection { get; set; }
        public object[] ApplicationsDecision { get; set; }
    }

    /// <summary>
    /// Same shape as Application but a distinct type, so instances of one cannot be assigned to the
    /// other without copying.
    /// </summary>
    public class Applicationsinput
    {
        public int ApplicantId { get; set; }
        public int ApplicationId { get; set; }
    }

    public class EmployeeListData
    {
        public Employeekey EmployeeKey { get; set; }
        /// <summary>
        /// MdNr and AnNr also appear inside EmployeeKey; nothing here keeps the two copies equal.
        /// </summary>
        public Int32 MdNr { get; set; }
        public Int32 AnNr { get; set; }
        public Name Name { get; set; }
        /// <summary>
        /// Nullable, so an unset date is null rather than DateTime.MinValue.
        /// </summary>
        public DateTime? Entry { get; set; }
        public DateTime? Exit { get; set; }
        public bool Active { get; set; }
    }

    public class Employeekey
    {
        public Int32 MdNr { get; set; }
        public Int32 AnNr { get; set; }
        /// <summary>
        /// Assigned independently of MdNr and AnNr; no code here builds it from them.
        /// </summary>
        public string CombinedKey { get; set; }
        public bool IsEmpty { get; set; }
    }

    public class Name
    {
        public string Firstname { get; set; }
        public string Lastname { get; set; }
        public string Fullname { get; set; }
    }

    public class Employee
    {
        public Key Key { get; set; }
        public Person Person { get; set; }
        public Adresse Adresse { get; set; }
        public Kontakt Kontakt { get; set; }
        public Identitaet Identitaet { get; set; }
        public Bankverbindung Bankverbindung { get; set; }
        public Schwerbehindertendaten Schwerbehindertendaten { get; set; }
    }

    public class Key
    {
        public DateTime Date { get; set; }
        public int MdNr { get; set; }
        public int AnNr { get; set; }
        public string CombinedKey { get; set; }
        /// <summary>
        /// Nullable here, unlike Employeekey.IsEmpty, so it can also be unknown.
        /// </summary>
        public bool? IsEmpty { get; set; }
    }

    public class Person
    {
        public Titel Titel { get; set; }
        public string Vorname { get; set; }
        public string Nachname { get; set; }
        public string Geburtsname { get; set; }
        public string Geschlecht { get; set; }
        /// <summary>
        /// Not nullable, so an unset value is DateTime.MinValue rather than null.
        /// </summary>
        public DateTime Geburtsdatum { get; set; }
        public IDTextItem Familienstand { get; set; }
        public string Vorsatzworte { get; set; }
        public string Namenszusatz { get; set; }
    }

    public class Titel
    {
        public int Id { get; set; }
        public string Title { get; set; }
    }

    public class Adresse
    {
        public string Strasse { get; set; }
        public string Adresszusatz { get; set; }
        public string Postleitzahl { get; set; }
        /// <summary>
        /// Separate from Postleitzahl; nothing in this class chooses between the two or between Ort
        /// and OrtAusland.
        /// </summary>
        public string PostleitzahlAusland { get; set; }
        public string Ort { get; set; }
        public string OrtAusland { get; set; }
        public Land Land { get; set; }
    }
}
