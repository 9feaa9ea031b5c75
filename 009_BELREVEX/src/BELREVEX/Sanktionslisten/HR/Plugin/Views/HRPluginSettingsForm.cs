using Belrevex.HR.Core.Models;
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
    public partial class HRPluginSettingsForm : DevExpress.XtraEditors.XtraForm
    {
        private readonly HRPluginSettings settings;
        private readonly BindingList<HRApisettings> connections;

        public HRPluginSettingsForm(HRPluginSettings settings)
        {
            InitializeComponent();
            this.settings = settings;
            this.connections = new BindingList<HRApisettings>(settings.Connections.Data);
            this.grid.DataSource = this.connections;
            this.tabPriteBex.Controls.Add(new PriteBexConnectionControl(settings.PriteBex) { Dock = DockStyle.Fill });
        }

        /// <summary>
        /// The connection of the selected row, however it was selected (a cell or the row header).
        /// </summary>
        private HRApisettings SelectedConnection => this.grid.SelectedRows.Count > 0 ? this.grid.SelectedRows[0].DataBoundItem as HRApisettings : null;

        private void HRPluginSettingsForm_Load(object sender, EventArgs e) => this.split.SplitterDistance = 360;

        private void grid_SelectionChanged(object sender, EventArgs e) => this.ShowConnection(this.SelectedConnection);

        private void addButton_Click(object sender, EventArgs e) => this.connections.Add(new HRApisettings { Active = true, Index = this.connections.Count });

        private void removeButton_Click(object sender, EventArgs e)
        {
            if (this.SelectedConnection is HRApisettings c) this.connections.Remove(c);
            // The grid told its new selection while the removed row was still in it: edit that row now.
            this.ShowConnection(this.SelectedConnection);
        }

        private void saveButton_Click(object sender, EventArgs e)
        {
            this.ValidateChildren();
            this.settings.Save();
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
