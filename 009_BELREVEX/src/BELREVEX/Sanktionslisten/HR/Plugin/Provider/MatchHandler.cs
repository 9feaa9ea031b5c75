/*
 * Sets a new status on a set of sanction-list matches and then refreshes the status user field of
 * each affected employee or applicant. The string overload parses an id list and hands it to the
 * enumerable overload. That overload first calls the status-changing stored procedure, then reads
 * the match details back through a second procedure. From each detail row it builds an employee or
 * applicant handler, and for each handler it passes that handler's last session id to its
 * user-field update.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Belrevex.HR.Core;
using Belrevex.HR.Core.Models;
using Belrevex.HR.Core.Models.Employee;
using Belrevex.HR.Core.Models.Management;
using BELREVEX.Sanktionslisten.HR.Plugin.Models;
using SanctionCheck.Applicants;
using SanctionCheck.Core;
using SanctionCheck.Employees;

namespace BELREVEX.Sanktionslisten.HR.Plugin.Provider
{
    public static class MatchHandler
    {
        /// <summary>
        /// Ändert den Status eines Treffers und deren Match-Detailelemente
        /// </summary>
        public static void ChangeMatchStatus(DBFramework framework, string username, string matchIdList, MatchStatus statusNew, string memo)
        {
            // Splits on commas and semicolons, turns unparsable parts into 0 and drops every 0 and
            // duplicate; for example "12;7,abc,12" becomes [12, 7]. A null list throws here.
            var matchIds = matchIdList.Split(new[] { ',', ';' })
                .Select(s => { int.TryParse(s, out var id); return id; })
                .Where(i => i != 0)
                .Distinct()
                .ToList();

            ChangeMatchStatus(framework, username, matchIds, statusNew, memo);
        }

        /// <summary>
        /// Ändert den Status eines Treffers und deren Match-Detailelemente
        /// </summary>
        public static void ChangeMatchStatus(DBFramework framework, string username, IEnumerable<int> matchIds, MatchStatus statusNew, string memo)
        {
            try
            {
                // Runs before any handler is built, so if the procedure throws, no user field is
                // touched.
                UpdateMatchStatus(framework, username, matchIds, statusNew, memo);

                // The id sequence is enumerated a second time here, so a lazy sequence is
                // evaluated again.
                foreach (var requestResultCheckable in GetMatchCheckables(framework, matchIds))
                {
                    // Each handler looks up its own last session id, and that id is passed
                    // straight into its user-field update.
                    var lastSessionId = requestResultCheckable.GetLastSessionID(framework);
                    requestResultCheckable.UpdateStatusUserField(framework, lastSessionId);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Calls the stored procedure with the ids joined by commas, status, user and memo as named
        /// parameters.
        /// </summary>
        private static void UpdateMatchStatus(DBFramework framework, string username, IEnumerable<int> matchIds, MatchStatus statusNew, string memo)
        {
            const string sql = "dbo.PS_Sanktionsliste_MatchStatus_aendern";

            // The status travels as its short value, which is the numeric value of the enum cast
            // to short.
            var arguments = new Dictionary<string, object>
            {
                {"@Status", (short)statusNew},
                {"@username", username},
                {"@memo", memo},
                {"@MatchIds", string.Join(",", matchIds)}
            };

            // Ids are joined with commas, e.g. [12, 7] becomes "12,7"; an empty id list changes
            // nothing.
            DatabaseConnection.ExecuteSQL(framework, $"EXEC {sql} @MatchIds = @MatchIds, @Status = @Status, @username = @username, @memo = @memo", arguments);
        }

        /// <summary>
        /// Builds one handler per detail row, with every employee row before every applicant row;
        /// rows whose "Typ" is neither 1 nor 2 are skipped. A null or empty result gives an empty
        /// list.
        /// </summary>
        private static List<SanctionMatchHandlerBase> GetMatchCheckables(DBFramework framework, IEnumerable<int> matchIds)
        {
            var matchCheckables = new List<SanctionMatchHandlerBase>();

            const string sql = "dbo.PS_Sanktionsliste_Matchdetails_abholen_zum_popupAendernFormular ";

            var arguments = new Dictionary<string, object> { { "@MatchIds", string.Join(",", matchIds) } };
            using (var matchTable = DatabaseConnection.GetQueryData(framework, $"EXEC {sql} @MatchIds = @MatchIds", arguments))
            {
                if (matchTable?.Rows.Count > 0)
                {
                    // These queries are lazy; the loops below run them inside the using block,
                    // while the table is still undisposed.
                    var ikEmployees = from row in matchTable.AsEnumerable()
                                      where row.Field<int>("Typ") == 1
                                      select ToEmployee(row);

                    var ikApplicants = from row in matchTable.AsEnumerable()
                                       where row.Field<int>("Typ") == 2
                                       select ToApplicant(row);

                    foreach (var employee in ikEmployees)
                    {
                        matchCheckables.Add(employee);
                    }

                    foreach (var applicant in ikApplicants)
                    {
                        matchCheckables.Add(applicant);
                    }
                }
            }

            return matchCheckables;
        }

        /// <summary>
        /// Sets only the key fields on the employee. Field&lt;T&gt; throws if "Nummer" is not int,
        /// "Mandant" is not short, or "Nummer" or "Mandant" holds a database null.
        /// </summary>
        private static EmployeeMatchHandler ToEmployee(DataRow row)
        {
            var handler = new EmployeeMatchHandler();
            handler.SetEmployee(new Employee()
            {
                Key = new Key()
                {
                    AnNr = row.Field<int>("Nummer"),
                    MdNr = row.Field<short>("Mandant"),
                    CombinedKey = row.Field<string>("Schluessel")
                }
            });
            return handler;
        }

        /// <summary>
        /// Sets only the applicant id, the Mandant number and DBNR, with the same column-type
        /// requirements as ToEmployee.
        /// </summary>
        private static ApplicantMatchHandler ToApplicant(DataRow row)
        {
            var handler = new ApplicantMatchHandler();
            handler.SetApplicant(new Applicant()
            {
                ApplicantId = row.Field<int>("Nummer"),
                MdNr = row.Field<short>("Mandant"),
                DBNr = row.Field<string>("DBNR"),
            });
            return handler;
        }
    }
}
