/*
 * Saves the results of a sanctions-list check for one applicant by calling stored procedures by
 * name. Each call is built by Exec from a parameter dictionary, so the dictionary keys must match
 * the procedure's parameter names. The applicant set through SetApplicant supplies the key values
 * for every call. UpdateMatchStatusFromHistory copies earlier decisions onto the current matches.
 * The base class's ProcessMatches then runs CreateReference, SaveToSession, SaveMatch for each
 * match not marked NOTMATCH (each with a fresh TAN) and finally UpdateStatusUserField, all with
 * the same jobnr.
 */
using Belrevex.HR.Core;
using Belrevex.HR.Core.Models;
using Belrevex.HR.Core.Models.Management;
using BELREVEX.Sanktionslisten.Core;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
using System;
using System.Collections.Generic;

namespace SanctionCheck.Applicants
{
    // Klasse enthält alle Properties und Methoden die für eine Bewerberabfrage relevant sind
    // Einträge werden immmer (HR-Framework) in der Klasse und von der Datenbank in die Oberklasse geschrieben
    internal class ApplicantMatchHandler : SanctionCheck.Core.SanctionMatchHandlerBase
    {
        /// <summary>
        /// Must be set before any database method runs, because each one dereferences
        /// GetApplicant() and a null applicant throws a NullReferenceException.
        /// </summary>
        private Applicant applicant;

        public Applicant GetApplicant()
        {
            return applicant;
        }

        public void SetApplicant(Applicant value)
        {
            applicant = value;
        }

        internal override void UpdateMatchStatusFromHistory(DBFramework database)
        {

            // With no matches there is nothing to look up, so every status stays as the inquiry
            // set it.
            if (Result.Matches == null)
            {
                return;
            }
            foreach (SanctionListMatch match in Result.Matches)
            {
                // The procedure runs once per match, so n matches cost n database round trips.
                string sql = @"SP_HR_GET_MATCH_STATUS_FROM_HISTORY";

                Dictionary<string, object> parameters = new Dictionary<string, object>();
                parameters.Add("MDNR", GetApplicant().MdNr);
                parameters.Add("PANR", GetApplicant().ApplicantId);
                parameters.Add("MDDB_DBKEY", GetApplicant().DBNr);
                parameters.Add("LISTID", match.ListId);
                parameters.Add("MAINID", match.MainId);
                parameters.Add("SEARCHNAMEFIELD", match.SearchNameField);
                parameters.Add("SEARCHNAME", match.SearchName);

                //Ausgabe: Status als Short
                short? status = DatabaseConnection.ExcecuteScalar<short?>(database, Exec(sql, parameters), parameters);
                // A null scalar means the history holds no decision for this list entry and name,
                // so the match keeps its current status.
                if (status != null)
                {
                    // A status of NOTMATCH set here keeps ProcessMatches from saving this match
                    // again.
                    match.Status = (MatchStatus)status;
                }
            }

        }

        //retrieve job_nr vom history
        internal override int GetLastSessionID(DBFramework database)
        {
            string sql = @"SP_HR_GET_LAST_INQUIRY_SESSION_APPL";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("MDNR", GetApplicant().MdNr);
            // The applicant number goes in as ANR here but as PANR and AP_ANR elsewhere, because
            // each key must match the name the called procedure declares.
            parameters.Add("ANR", GetApplicant().ApplicantId);
            parameters.Add("MDDB_DBKEY", GetApplicant().DBNr);

            return DatabaseConnection.ExcecuteScalar<int>(database, Exec(sql, parameters), parameters);
        }

        //Schreibt die Treffer
        internal override void SaveMatch(DBFramework database, SanctionListMatch match, int inquiryMatchTAN, int jobnr)
        {
            // The base insert runs first, and UpdateMatchCode then passes the same inquiryMatchTAN
            // and jobnr, so both calls refer to one saved match.
            base.SaveMatch(database, match, inquiryMatchTAN, jobnr);

            //Schreibt die Kennung für den Treffer
            UpdateMatchCode(database, inquiryMatchTAN, jobnr);
        }

        protected override void SaveToSession(DBFramework database, int jobnr)
        {
            string sql = @"SP_HR_MANAGEMENT_APC8_SESSION_INSERT";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("TAN", jobnr);
            parameters.Add("AP_ANR", GetApplicant().ApplicantId);
            parameters.Add("MATCHCODE", Matchcode);
            // The inquiry's overall result status is stored as its integer enum value, alongside
            // the Matchcode that CreateReference wrote just before.
            parameters.Add("APPLCHECK_ASRN_STATUS", (int)Result.Status);

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }

        //Schreibt die Markierung für den Treffer in die Treffer-Tabelle
        private void UpdateMatchCode(DBFramework database, int mtTAN, int jobnr)
        {
            string sql = "SP_HR_MANAGEMENT_APC8_LISTMATCH_UPDATE_MATCH_CODE";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("AP_ANR", GetApplicant().ApplicantId);
            parameters.Add("APPLCHECK_MT_TAN", mtTAN);
            parameters.Add("TAN", jobnr);

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }

        //Schreibt die Matchcode in die APPLCHECK_REFERENCE Table
        protected override void CreateReference(DBFramework database, int jobnr)
        {
            string sql = @"SP_HR_MANAGEMENT_APPLCHECK_REFERENCE";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            // The company number goes in as MANDT here, where the history calls name it MDNR.
            parameters.Add("MANDT", GetApplicant().MdNr);
            parameters.Add("AP_ANR", GetApplicant().ApplicantId);
            parameters.Add("MDDB_DBKEY", GetApplicant().DBNr);
            parameters.Add("MATCHCODE", Matchcode);

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }

        //Optionale Speicherung des Status in AP_8004 Maske wo "üblicherweise" IST/KÖNNTE/Button/History ist
        internal override void UpdateStatusUserField(DBFramework database, int jobnr)
        {
            int ap_anr = GetApplicant().ApplicantId;
            // A company number outside the short range (-32768 to 32767) makes Convert throw an
            // OverflowException before the procedure runs.
            short companyNumber = Convert.ToInt16(GetApplicant().MdNr);
            string db = GetApplicant().DBNr;

            string sql = "SP_HR_MANAGEMENT_UPDATE_AP_USER";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("AP_ANR", ap_anr);
            parameters.Add("MANDT", companyNumber);
            parameters.Add("MDDB_DBKEY", db);
            parameters.Add("TAN", jobnr);

            //Statuscodes sind so nummeriert da so die Sortierung (bei vorhandensein) in Maske Personalrahmendaten schön ist
            //-1 = Errorcode (Java-Framework),
            parameters.Add("STATUSVALID", (short)0); //Keine Treffer
            parameters.Add("STATUSINVALID", (short)1); //Treffer
            parameters.Add("STATUSRESUBMIT", (short)2); //Resubmit
            parameters.Add("STATUSERROR", (short)-1); //Error

            // No result status is passed here; the call hands over only the applicant keys, the
            // jobnr and the four code values.
            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }
    }
}
