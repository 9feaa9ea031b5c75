using Belrevex.HR.Core;
using Belrevex.HR.Core.Helpers;
using Belrevex.HR.Core.Models;
using BELREVEX.Sanktionslisten.Core;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SanctionCheck.Core
{
    // Klasse enthält alle Properties und Methoden die für eine Abfrage relevant sind
    // Einträge werden immmer (HR-Framework) in der Klasse und von der Datenbank in die Oberklasse geschrieben
    internal abstract class SanctionMatchHandlerBase : InquiryItem
    {
        private HRApisettings configuration;

        internal HRApisettings Configuration
        {
            get
            {
                return configuration;
            }
            set
            {
                configuration = value;
            }
        }

        //Überprüfung gegen History, vergeben IST/KÖNNTE/TREFFER/FALSCH-Flag aber speichern noch nicht ab
        internal abstract void UpdateMatchStatusFromHistory(DBFramework database);

        //retrieve job_nr vom history
        internal abstract int GetLastSessionID(DBFramework database);

        //Ermittelung der entsprechenden KeyWerte (AnNr etc.) für Speicherung
        protected abstract void CreateReference(DBFramework database, int jobnr);

        //Speicherung in Session/History
        protected abstract void SaveToSession(DBFramework database, int jobnr);

        //Update in Maske
        internal abstract void UpdateStatusUserField(DBFramework database, int jobnr);

        /// <summary>
        /// Order matters: the reference and the session row are written before any hit, so each hit
        /// can be tied to them through jobnr, and the user field is updated last once all hits are
        /// stored.
        /// </summary>
        internal void ProcessMatches(DBFramework database, int jobnr)
        {
            CreateReference(database, jobnr);

            SaveToSession(database, jobnr);

            if (Result.Matches != null)
            {
                // Hits marked NOTMATCH, for example by a decision reused from history, are dropped
                // here; every other status is stored.
                var matchesToSave = Result.Matches?.Where(m => m.Status != MatchStatus.NOTMATCH);

                foreach (SanctionListMatch match in matchesToSave)
                {
                    // Each stored hit gets its own fresh TAN from the database, so three hits use
                    // three separate TAN calls.
                    int tan = DatabaseConnection.GetTan(database, "SP_HR_GET_TAN");
                    //Inquirymatch_tan wird erzeugt und mitgegeben!
                    SaveMatch(database, match, tan, jobnr);
                }
            }

            UpdateStatusUserField(database, jobnr);
        }

        /// <summary>
        /// The call of a procedure with every parameter passed by its name, such as
        /// "EXEC SP_X @TAN = @TAN, @PANR = @PANR"; the procedure name alone would run it without them.
        /// </summary>
        protected static string Exec(string procedure, IDictionary<string, object> parameters)
        {
            return "EXEC " + procedure + " " + string.Join(", ", parameters.Keys.Select(k => "@" + k + " = @" + k));
        }

        /// <summary>
        /// Writes one hit row with its score, name and status; the user is always the fixed string
        /// SANCTIONCHECK and VERSION is always sent as database null.
        /// </summary>
        internal virtual void SaveMatch(DBFramework database, SanctionListMatch match, int inquiryMatchTAN, int jobnr)
        {
            string sql = "SP_HR_MANAGEMENT_ACSW_LISTMATCH_INSERT";

            Dictionary<string, object> parameters = new Dictionary<string, object>();
            parameters.Add("LISTID", match.ListId);
            parameters.Add("MAINID", match.MainId);
            parameters.Add("SANCTIONLIST_INQUIRY_MATCH_TAN", inquiryMatchTAN);
            parameters.Add("SEARCHNAMEFIELD", match.SearchNameField);
            parameters.Add("SEARCHNAME", match.SearchName);
            parameters.Add("MATCHSCORE", match.MatchScore);
            parameters.Add("MATCHNAME", match.MatchName);
            // The status is stored as its numeric enum value, which UpdateMatchStatusFromHistory
            // later casts back.
            parameters.Add("MATCHSTATUS", (short)match.Status);
            parameters.Add("USER", "SANCTIONCHECK");
            parameters.Add("VERSION", DBNull.Value);

            DatabaseConnection.ExecuteSQL(database, Exec(sql, parameters), parameters);
        }
    }
}
