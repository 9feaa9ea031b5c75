/*
 * Wraps one HR connection as a batch target with two fixed scopes, Employees and Applicants. The
 * plugin looks up the scopes by these names when it runs a task. Each scope reports the
 * connection's WithEmployees or WithApplicants flag as BatchOptOut and starts enabled exactly when
 * that flag is set.
 */
using Belrevex.HR.Core.Models;
using BELREVEX.Sanktionslisten.Core.Plugins;
using System.Collections.Generic;

namespace BELREVEX.Sanktionslisten.HR.Plugin.Models
{
    /// <summary>
    /// One HR connection as the target of a batch task, with its employees and its applicants as
    /// scopes.
    /// </summary>
    public class HRBatchTarget : IBatchInquiryTarget
    {
        /// <summary>
        /// Besides being matched when the batch runs, these names are also used as the scopes'
        /// license names and as their element names in the task file, so changing them affects all
        /// three.
        /// </summary>
        public const string EmployeesScope = "Employees";
        public const string ApplicantsScope = "Applicants";

        public HRBatchTarget(HRApisettings connection)
        {
            // The batch run finds the connection again by comparing Id.ToString() with this value.
            this.TargetID = connection.Id.ToString();
            // If Designation is blank or whitespace, the name falls back to the connection's
            // ToString(), trimmed.
            this.TargetName = string.IsNullOrWhiteSpace(connection.Designation) ? connection.ToString().Trim() : connection.Designation;
            this.Scopes = new List<IBatchInquiryTargetScope>
            {
                new HRBatchScope(EmployeesScope, "Mitarbeiter", connection.WithEmployees),
                new HRBatchScope(ApplicantsScope, "Bewerber", connection.WithApplicants)
            };
        }

        public string TargetID { get; }

        public string TargetName { get; }

        public string Tag => null;

        public List<IBatchInquiryTargetScope> Scopes { get; }
    }

    /// <summary>
    /// Employees or applicants of an HR connection; chosen by default when the connection screens
    /// them.
    /// </summary>
    public class HRBatchScope : IBatchInquiryTargetScope
    {
        public HRBatchScope(string name, string displayName, bool batchOptOut)
        {
            this.Name = name;
            this.DisplayName = displayName;
            this.BatchOptOut = batchOptOut;
            // Enabled starts out equal to BatchOptOut and can then be changed through its setter.
            this.Enabled = batchOptOut;
        }

        public bool Enabled { get; set; }

        public bool BatchOptOut { get; }

        public string Name { get; }

        public string DisplayName { get; }

        public string LicenseName => this.Name;

        public IBatchInquiryScopeSettings ScopeSettings => null;

        public IBatchInquiryTargetScope Clone()
        {
            // The constructor resets Enabled to BatchOptOut, so the current Enabled value is
            // copied afterwards to keep a changed choice.
            return new HRBatchScope(this.Name, this.DisplayName, this.BatchOptOut) { Enabled = this.Enabled };
        }
    }
}
