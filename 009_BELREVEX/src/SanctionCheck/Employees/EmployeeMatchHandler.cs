using Belrevex.HR.Core;
using Belrevex.HR.Core.Models;
using Belrevex.HR.Core.Models.Employee;
using BELREVEX.Sanktionslisten.Core;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
using System;
using System.Collections.Generic;

namespace SanctionCheck.Employees
{
    // Klasse enthält alle Properties und Methoden die für eine Mitarbeiterabfrage relevant sind
    // Einträge werden immmer (HR-Framework) in der Klasse und VON der Datenbank in die Oberklasse geschrieben
    internal class EmployeeMatchHandler : SanctionCheck.Core.SanctionMatchHandlerBase
    {
        private Employee employee;

        public Employee GetEmployee()
        {
            return employee;
        }

        public void SetEmployee(Employee value)
        {
            employee = value;
        }

        /// <summary>
        /// Only changes the status in memory; nothing is written until ProcessMatches runs, so this
        /// call has to come before it for the reused decisions to be saved.
        /// </summary>
        internal override void UpdateMatchStatusFromHistory(DBFramework database)
        {
            // With no hit list there is nothing to look up in history.
            if (Result.Matches == null)
            {
                return;
            }
            foreach (SanctionListMatch match in Result.Matches)
            {
                string sql = "SP_HR_GET_MATCH_STATUS_FROM_HISTORY";

                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("MDNR", GetEmployee().Key.MdNr);
                parameters.Add("PANR", GetEmployee().Key.AnNr);
                parameters.Add("MDDB_DBKEY", GetEmployee().Key.CombinedKey);
                parameters.Add("LISTID", match.ListId);
                parameters.Add("MAINID", match.MainId);
                parameters.Add("SEARCHNAMEFIELD", match.SearchNameField);
                parameters.Add("SEARCHNAME", match.SearchName);

                //Ausgabe: Status als Short
                short? status = DatabaseConnection.ExcecuteScalar<short?>(database, Exec(sql, parameters), parameters);
                // A null result means history has no decision for this hit, so the status
                // delivered with the result stays as it is.
                if (status != null)
                {
                    match.Status = (MatchStatus)status;
                }
            }

        }

        //retrieve job_nr von history (WICHTG: wenn keine ID im History eeitieg wird ein Fehler geworfen)
        internal override int GetLastSessionID(DBFramework database)
        {
            string sql = @"SP_HR_GET_LAST_INQUIRY_SESSION_EMP";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("MDNR", GetEmployee().Key.MdNr);
            parameters.Add("PANR", GetEmployee().Key.AnNr);
            parameters.Add("MDDB_DBKEY", GetEmployee().Key.CombinedKey);

            return DatabaseConnection.ExcecuteScalar<int>(database, Exec(sql, parameters), parameters);
        }

        //Schreibt die Treffer
        internal override void SaveMatch(DBFramework database, SanctionListMatch match, int inquiryMatchTAN, int jobnr)
        {
            base.SaveMatch(database, match, inquiryMatchTAN, jobnr);

            //Schreibt die Kennung für den Treffer
            UpdateMatchCode(database, inquiryMatchTAN, jobnr);
        }

        protected override void SaveToSession(DBFramework database, int jobnr)
        {
            string sql = @"SP_HR_MANAGEMENT_ACSW_INSERT";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            // The session row is keyed by jobnr, the same value later used for the hits and the
            // status field.
            parameters.Add("TAN", jobnr);
            parameters.Add("PANR", GetEmployee().Key.AnNr);
            parameters.Add("MATCHCODE", Matchcode);
            // The overall result status is stored as its integer enum value.
            parameters.Add("ACSW_INQ_STATUS", (int)Result.Status);

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }

        //Schreibt die Markierung für den Treffer in die ACSW_LIST_MATCH Table
        private void UpdateMatchCode(DBFramework database, int mtTAN, int jobnr)
        {
            string sql = "SP_HR_MANAGEMENT_ACSW_LISTMATCH_UPDATE_MATCH_CODE";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("PANR", GetEmployee().Key.AnNr);
            parameters.Add("ACSW_MT_TAN", mtTAN);
            parameters.Add("TAN", jobnr);

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }

        //EDV-Prrüfung bewirkt Insert/Update in EKT0 LIst (für spätere Speicherung in  Inquiry_Match)
        protected override void CreateReference(DBFramework database, int jobnr)
        {
            string sql = @"SP_HR_MANAGEMENT_ACSW_LIST_REFERENCE";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            // MdNr is narrowed to short here; a value outside the short range cannot be passed to
            // this call.
            parameters.Add("MANDT", (short)GetEmployee().Key.MdNr);
            // Unlike the other calls, which use the employee's CombinedKey, the database key here
            // comes from Configuration, so Configuration must be set before ProcessMatches runs.
            parameters.Add("MDDB_DBKEY", Configuration.DatabaseKey);
            parameters.Add("PANR", GetEmployee().Key.AnNr);
            parameters.Add("MATCHCODE", Matchcode);

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }

        //Speicherung des Status im Feld P_USER (UserManual & TNV)
        //status wird von 1 (in Bearbeitung) auf den Endstatus geschrieben (Statuscodes siehe TNV
        internal override void UpdateStatusUserField(DBFramework database, int jobnr)
        {
            int personNumber = GetEmployee().Key.AnNr;
            // Convert.ToInt16 throws an OverflowException when MdNr is outside the short range.
            short companyNumber = Convert.ToInt16(GetEmployee().Key.MdNr);
            string db = GetEmployee().Key.CombinedKey;

            string sql = @"SP_HR_MANAGEMENT_UPDATE_P_USER";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("PANR", personNumber);
            parameters.Add("MANDT", companyNumber);
            parameters.Add("MDDB_DBKEY", db);
            parameters.Add("TAN", jobnr);

            //Statuscodes sind so nummeriert da so die Sortierung (bei vorhandensein) in Maske Personalrahmendaten schön ist
            //-1 = Errorcode (Java-Framework),
            parameters.Add("STATUSVALID", (short)0); //Keine Treffer
            parameters.Add("STATUSINVALID", (short)1); //Treffer
            parameters.Add("STATUSRESUBMIT", (short)2); //Resubmit
            parameters.Add("STATUSERROR", (short)-1); //Error

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }
    }
}
