using BELREVEX.Sanktionslisten.Core.Main.Inquiry;
using BELREVEX.Sanktionslisten.Core.Plugins;
using BELREVEX.Sanktionslisten.HR.Plugin.Models;
using BELREVEX.Sanktionslisten.HR.Plugin.Views;
using LogBridge;
using SanctionInquiry;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace BELREVEX.Sanktionslisten.HR.Plugin
{
    /// <summary>
    /// The HR plugin of the sanction-list program: screens the employees and applicants of its HR
    /// connections against the sanction lists and keeps the results in the PriteBex database.
    /// </summary>
    public class HRPlugin : IPlugin
    {
        public string Name => "BELREVEX.Sanktionslisten.HR.Plugin";

        public Guid PluginGUID { get; } = new Guid("6d1c3f0e-2b7a-4f57-9a51-0c8e4b3d9a21");

        public IEnumerable<string> AssemblyResolveFolders => new[] { Path.GetDirectoryName(typeof(HRPlugin).Assembly.Location) };

        /// <summary>
        /// The active HR connections.
        /// </summary>
        public IEnumerable<IBatchInquiryTarget> GetBatchTargets()
        {
            return HRPluginSettings.Load().Connections.Data.Where(c => c.Active).Select(c => new HRBatchTarget(c)).ToList();
        }

        /// <summary>
        /// Screens the HR connection of the target; a scope that is switched off leaves its people
        /// out.
        /// </summary>
        public void ExecuteBatchInquiry(IBatchInquiryTarget target, SanctionListInquiry inquiry, string taskName)
        {
            var settings = HRPluginSettings.Load();
            var connection = settings.Connections.Data.FirstOrDefault(c => c.Id.ToString() == target.TargetID)
                ?? throw new Exception($"Die HR-Verbindung {target.TargetName} ({target.TargetID}) ist nicht eingerichtet.");
            if (!ScopeEnabled(target, HRBatchTarget.EmployeesScope))
            {
                connection.AddVorsatzworte = connection.AddVorname = connection.AddNamenszusatz = connection.AddNachname = connection.AddFullname = false;
            }
            if (!ScopeEnabled(target, HRBatchTarget.ApplicantsScope))
            {
                connection.AddAVorname = connection.AddANachname = connection.AddAFullname = false;
            }
            var session = new HrSanctionInquiry(InquiryStartType.Batch, settings.PriteBex.CreateDbFramework(), connection, inquiry, new TraceLogProvider())
            {
                SessionName = taskName
            };
            session.Execute();
        }

        /// <summary>
        /// Opens the settings window; saved settings are written to the settings file.
        /// </summary>
        public DialogResult ShowSettings()
        {
            using (var form = new HRPluginSettingsForm(HRPluginSettings.Load()))
            {
                return form.ShowDialog();
            }
        }

        private static bool ScopeEnabled(IBatchInquiryTarget target, string name)
        {
            return target.Scopes?.FirstOrDefault(s => s.Name == name)?.Enabled ?? true;
        }
    }
}
