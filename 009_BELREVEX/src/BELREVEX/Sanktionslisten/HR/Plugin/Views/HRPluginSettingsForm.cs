using Belrevex.HR.Core.Models;
using BELREVEX.Sanktionslisten.HR.Plugin.Controls;
using BELREVEX.Sanktionslisten.HR.Plugin.Models;
using PriteBexConnectionSetup;
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace BELREVEX.Sanktionslisten.HR.Plugin.Views
{
    /// <summary>
    /// The settings window of the HR plugin: its HR connections in a grid, the chosen one edited in
    /// the hRApiConnectionEditor, and its PriteBex database in the PriteBexConnectionControl.
    /// "Speichern" writes the settings file.
    /// </summary>
    public class HRPluginSettingsForm : DevExpress.XtraEditors.XtraForm
    {
        private readonly HRPluginSettings settings;
        private readonly BindingList<HRApisettings> connections;
        private readonly DataGridView grid = new DataGridView { Dock = DockStyle.Fill, AutoGenerateColumns = false, AllowUserToAddRows = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect, MultiSelect = false };
        private readonly hRApiConnectionEditor editor = new hRApiConnectionEditor { Dock = DockStyle.Fill };

        public HRPluginSettingsForm(HRPluginSettings settings)
        {
            this.settings = settings;
            this.connections = new BindingList<HRApisettings>(settings.Connections.Data);
            this.Text = "Einstellungen HR";
            this.ClientSize = new System.Drawing.Size(820, 460);

            this.grid.Columns.Add(new DataGridViewCheckBoxColumn { DataPropertyName = nameof(HRApisettings.Active), HeaderText = "Aktiv", ReadOnly = true, Width = 45 });
            this.grid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(HRApisettings.Designation), HeaderText = "Bezeichnung" });
            this.grid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(HRApisettings.URL), HeaderText = "URL", ReadOnly = true });
            this.grid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(HRApisettings.Database), HeaderText = "Datenbank", ReadOnly = true });
            this.grid.Columns.Add(new DataGridViewTextBoxColumn { DataPropertyName = nameof(HRApisettings.Mandant), HeaderText = "Mandant", ReadOnly = true });
            this.grid.DataSource = this.connections;
            this.grid.SelectionChanged += (s, e) => this.ShowConnection(this.grid.CurrentRow?.DataBoundItem as HRApisettings);

            var add = new Button { Text = "Neu", Dock = DockStyle.Left };
            add.Click += (s, e) => this.connections.Add(new HRApisettings { Active = true, Index = this.connections.Count });
            var remove = new Button { Text = "Löschen", Dock = DockStyle.Left };
            remove.Click += (s, e) => { if (this.grid.CurrentRow?.DataBoundItem is HRApisettings c) this.connections.Remove(c); };
            var gridButtons = new Panel { Dock = DockStyle.Bottom, Height = 28 };
            gridButtons.Controls.AddRange(new Control[] { remove, add });

            var split = new SplitContainer { Dock = DockStyle.Fill };
            this.Load += (s, e) => split.SplitterDistance = 360;
            split.Panel1.Controls.AddRange(new Control[] { this.grid, gridButtons });
            split.Panel2.Controls.Add(this.editor);
            var tabs = new TabControl { Dock = DockStyle.Fill };
            tabs.TabPages.Add(new TabPage("HR-Verbindungen"));
            tabs.TabPages[0].Controls.Add(split);
            tabs.TabPages.Add(new TabPage("PriteBex-Datenbank"));
            tabs.TabPages[1].Controls.Add(new PriteBexConnectionControl(settings.PriteBex) { Dock = DockStyle.Fill });

            var save = new Button { Text = "Speichern", Dock = DockStyle.Right, DialogResult = DialogResult.OK };
            save.Click += (s, e) => { this.Validate(); this.settings.Save(); };
            var cancel = new Button { Text = "Abbrechen", Dock = DockStyle.Right, DialogResult = DialogResult.Cancel };
            var buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
            buttons.Controls.AddRange(new Control[] { save, cancel });
            this.Controls.AddRange(new Control[] { tabs, buttons });
            this.AcceptButton = save;
            this.CancelButton = cancel;
        }

        /// <summary>
        /// Hands the connection to the editor, whose fields are bound to it.
        /// </summary>
        private void ShowConnection(HRApisettings connection)
        {
            this.editor.Enabled = connection != null;
            this.editor.CurrentRow = connection;
            this.editor.DataSource = connection;
            this.editor.OnLoadNew();
        }
    }
}
