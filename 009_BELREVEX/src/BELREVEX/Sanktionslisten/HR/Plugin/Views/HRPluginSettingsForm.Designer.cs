namespace BELREVEX.Sanktionslisten.HR.Plugin.Views {
    partial class HRPluginSettingsForm {

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.tabs = new System.Windows.Forms.TabControl();
            this.tabConnections = new System.Windows.Forms.TabPage();
            this.split = new System.Windows.Forms.SplitContainer();
            this.grid = new System.Windows.Forms.DataGridView();
            this.colActive = new System.Windows.Forms.DataGridViewCheckBoxColumn();
            this.colDesignation = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colURL = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colDatabase = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.colMandant = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.gridButtons = new System.Windows.Forms.Panel();
            this.removeButton = new System.Windows.Forms.Button();
            this.addButton = new System.Windows.Forms.Button();
            this.editor = new BELREVEX.Sanktionslisten.HR.Plugin.Controls.hRApiConnectionEditor();
            this.tabPriteBex = new System.Windows.Forms.TabPage();
            this.buttons = new System.Windows.Forms.Panel();
            this.saveButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.tabs.SuspendLayout();
            this.tabConnections.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.split)).BeginInit();
            this.split.Panel1.SuspendLayout();
            this.split.Panel2.SuspendLayout();
            this.split.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.grid)).BeginInit();
            this.gridButtons.SuspendLayout();
            this.buttons.SuspendLayout();
            this.SuspendLayout();
            //
            // tabs
            //
            this.tabs.Controls.Add(this.tabConnections);
            this.tabs.Controls.Add(this.tabPriteBex);
            this.tabs.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabs.Name = "tabs";
            this.tabs.SelectedIndex = 0;
            this.tabs.TabIndex = 0;
            //
            // tabConnections
            //
            this.tabConnections.Controls.Add(this.split);
            this.tabConnections.Name = "tabConnections";
            this.tabConnections.TabIndex = 0;
            this.tabConnections.Text = "HR-Verbindungen";
            //
            // split
            //
            this.split.Dock = System.Windows.Forms.DockStyle.Fill;
            this.split.Name = "split";
            //
            // split.Panel1
            //
            this.split.Panel1.Controls.Add(this.grid);
            this.split.Panel1.Controls.Add(this.gridButtons);
            //
            // split.Panel2
            //
            this.split.Panel2.Controls.Add(this.editor);
            this.split.TabIndex = 0;
            //
            // grid
            //
            this.grid.AllowUserToAddRows = false;
            this.grid.AutoGenerateColumns = false;
            this.grid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.colActive,
            this.colDesignation,
            this.colURL,
            this.colDatabase,
            this.colMandant});
            this.grid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.grid.MultiSelect = false;
            this.grid.Name = "grid";
            this.grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.grid.TabIndex = 0;
            this.grid.SelectionChanged += new System.EventHandler(this.grid_SelectionChanged);
            //
            // colActive
            //
            this.colActive.DataPropertyName = "Active";
            this.colActive.HeaderText = "Aktiv";
            this.colActive.Name = "colActive";
            this.colActive.ReadOnly = true;
            this.colActive.Width = 45;
            //
            // colDesignation
            //
            this.colDesignation.DataPropertyName = "Designation";
            this.colDesignation.HeaderText = "Bezeichnung";
            this.colDesignation.Name = "colDesignation";
            //
            // colURL
            //
            this.colURL.DataPropertyName = "URL";
            this.colURL.HeaderText = "URL";
            this.colURL.Name = "colURL";
            this.colURL.ReadOnly = true;
            //
            // colDatabase
            //
            this.colDatabase.DataPropertyName = "Database";
            this.colDatabase.HeaderText = "Datenbank";
            this.colDatabase.Name = "colDatabase";
            this.colDatabase.ReadOnly = true;
            //
            // colMandant
            //
            this.colMandant.DataPropertyName = "Mandant";
            this.colMandant.HeaderText = "Mandant";
            this.colMandant.Name = "colMandant";
            this.colMandant.ReadOnly = true;
            //
            // gridButtons
            //
            this.gridButtons.Controls.Add(this.removeButton);
            this.gridButtons.Controls.Add(this.addButton);
            this.gridButtons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.gridButtons.Height = 28;
            this.gridButtons.Name = "gridButtons";
            this.gridButtons.TabIndex = 1;
            //
            // removeButton
            //
            this.removeButton.Dock = System.Windows.Forms.DockStyle.Left;
            this.removeButton.Name = "removeButton";
            this.removeButton.TabIndex = 0;
            this.removeButton.Text = "Löschen";
            this.removeButton.Click += new System.EventHandler(this.removeButton_Click);
            //
            // addButton
            //
            this.addButton.Dock = System.Windows.Forms.DockStyle.Left;
            this.addButton.Name = "addButton";
            this.addButton.TabIndex = 1;
            this.addButton.Text = "Neu";
            this.addButton.Click += new System.EventHandler(this.addButton_Click);
            //
            // editor
            //
            this.editor.Dock = System.Windows.Forms.DockStyle.Fill;
            this.editor.Name = "editor";
            this.editor.TabIndex = 0;
            //
            // tabPriteBex
            //
            this.tabPriteBex.Name = "tabPriteBex";
            this.tabPriteBex.TabIndex = 1;
            this.tabPriteBex.Text = "PriteBex-Datenbank";
            //
            // buttons
            //
            this.buttons.Controls.Add(this.saveButton);
            this.buttons.Controls.Add(this.cancelButton);
            this.buttons.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.buttons.Height = 30;
            this.buttons.Name = "buttons";
            this.buttons.TabIndex = 1;
            //
            // saveButton
            //
            this.saveButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.saveButton.Dock = System.Windows.Forms.DockStyle.Right;
            this.saveButton.Name = "saveButton";
            this.saveButton.TabIndex = 0;
            this.saveButton.Text = "Speichern";
            this.saveButton.Click += new System.EventHandler(this.saveButton_Click);
            //
            // cancelButton
            //
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.cancelButton.Dock = System.Windows.Forms.DockStyle.Right;
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "Abbrechen";
            //
            // HRPluginSettingsForm
            //
            this.AcceptButton = this.saveButton;
            this.CancelButton = this.cancelButton;
            this.ClientSize = new System.Drawing.Size(820, 460);
            this.Controls.Add(this.tabs);
            this.Controls.Add(this.buttons);
            this.Name = "HRPluginSettingsForm";
            this.Text = "Einstellungen HR";
            this.Load += new System.EventHandler(this.HRPluginSettingsForm_Load);
            this.tabs.ResumeLayout(false);
            this.tabConnections.ResumeLayout(false);
            this.split.Panel1.ResumeLayout(false);
            this.split.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.split)).EndInit();
            this.split.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.grid)).EndInit();
            this.gridButtons.ResumeLayout(false);
            this.buttons.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.TabControl tabs;
        private System.Windows.Forms.TabPage tabConnections;
        private System.Windows.Forms.SplitContainer split;
        private System.Windows.Forms.DataGridView grid;
        private System.Windows.Forms.DataGridViewCheckBoxColumn colActive;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDesignation;
        private System.Windows.Forms.DataGridViewTextBoxColumn colURL;
        private System.Windows.Forms.DataGridViewTextBoxColumn colDatabase;
        private System.Windows.Forms.DataGridViewTextBoxColumn colMandant;
        private System.Windows.Forms.Panel gridButtons;
        private System.Windows.Forms.Button removeButton;
        private System.Windows.Forms.Button addButton;
        private BELREVEX.Sanktionslisten.HR.Plugin.Controls.hRApiConnectionEditor editor;
        private System.Windows.Forms.TabPage tabPriteBex;
        private System.Windows.Forms.Panel buttons;
        private System.Windows.Forms.Button saveButton;
        private System.Windows.Forms.Button cancelButton;
    }
}
