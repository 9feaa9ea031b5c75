namespace BELREVEX.Sanktionslisten.HR.Plugin.Controls
{
    partial class hRApiConnectionEditor
    {
        /// <summary>
        /// The switches and the text field of the screening settings that are declared only here.
        /// </summary>
        private DevExpress.XtraEditors.ToggleSwitch toggleFullname;
        private DevExpress.XtraEditors.ToggleSwitch toggleAVorname;
        private DevExpress.XtraEditors.TextEdit textEditAFilter;

        #region Component Designer generated code

        /// <summary>
        /// Creates the editors of the connection, the employee and the applicant tab, places them in
        /// the tabs of one layout control and wires their events to the handlers.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions showImageOptions = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions hideImageOptions = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.layoutGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.tabGroup = new DevExpress.XtraLayout.TabbedControlGroup();
            this.layoutGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutGroup3 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutGroup4 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.checkEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.numberSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.buttonEdit2 = new DevExpress.XtraEditors.ButtonEdit();
            this.textEdit1 = new DevExpress.XtraEditors.TextEdit();
            this.buttonEdit1 = new DevExpress.XtraEditors.ButtonEdit();
            this.databaseCombo = new DevExpress.XtraEditors.ImageComboBoxEdit();
            this.imageComboBox2 = new DevExpress.XtraEditors.ImageComboBoxEdit();
            this.toggle1 = new DevExpress.XtraEditors.ToggleSwitch();
            this.toggle2 = new DevExpress.XtraEditors.ToggleSwitch();
            this.toggle3 = new DevExpress.XtraEditors.ToggleSwitch();
            this.toggle4 = new DevExpress.XtraEditors.ToggleSwitch();
            this.toggleFullname = new DevExpress.XtraEditors.ToggleSwitch();
            this.toggleAVorname = new DevExpress.XtraEditors.ToggleSwitch();
            this.toggle35 = new DevExpress.XtraEditors.ToggleSwitch();
            this.toggle36 = new DevExpress.XtraEditors.ToggleSwitch();
            this.textEditAFilter = new DevExpress.XtraEditors.TextEdit();
            this.layoutControl1.SuspendLayout();
            this.SuspendLayout();
            //
            // buttonEdit2: the URL, its button tests the connection
            //
            this.buttonEdit2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.OK)});
            this.buttonEdit2.Name = "buttonEdit2";
            this.buttonEdit2.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.TestConnection);
            this.buttonEdit2.EditValueChanged += new System.EventHandler(this.OnUrlChanged);
            //
            // buttonEdit1: the password, masked; the buttons show (icon height 16) and hide (30) it
            //
            showImageOptions.SvgImageSize = new System.Drawing.Size(16, 16);
            hideImageOptions.SvgImageSize = new System.Drawing.Size(30, 30);
            this.buttonEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, true, true, false, showImageOptions, null, null, null, null, null, "", "show", null, DevExpress.Utils.ToolTipAnchor.Default),
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, true, false, false, hideImageOptions, null, null, null, null, null, "", "hide", null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.buttonEdit1.Properties.UseSystemPasswordChar = true;
            this.buttonEdit1.Name = "buttonEdit1";
            this.buttonEdit1.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.OnPasswordButtonPressed);
            this.buttonEdit1.Leave += new System.EventHandler(this.MaskPassword);
            this.buttonEdit1.EditValueChanged += new System.EventHandler(this.OnPasswordChanged);
            //
            // textEdit1: the user; the combos: database and company, filled when they drop down
            //
            this.textEdit1.Name = "textEdit1";
            this.textEdit1.EditValueChanged += new System.EventHandler(this.OnUserChanged);
            this.databaseCombo.Name = "databaseCombo";
            this.databaseCombo.DropDown += new System.EventHandler(this.OnDatabaseDropDown);
            this.databaseCombo.EditValueChanged += new System.EventHandler(this.OnDatabaseChanged);
            this.imageComboBox2.Name = "imageComboBox2";
            this.imageComboBox2.DropDown += new System.EventHandler(this.OnMandatorDropDown);
            this.checkEdit1.Properties.Caption = "Aktiv";
            this.checkEdit1.Name = "checkEdit1";
            this.numberSpinEdit.Name = "numberSpinEdit";
            //
            // tab "Verbindung"
            //
            this.layoutGroup2.Text = "Verbindung";
            this.layoutGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            Item(this.checkEdit1, ""), Item(this.numberSpinEdit, "Reihenfolge"), Item(this.buttonEdit2, "URL"),
            Item(this.textEdit1, "Benutzer"), Item(this.buttonEdit1, "Passwort"),
            Item(this.databaseCombo, "Datenbank"), Item(this.imageComboBox2, "Mandant")});
            //
            // tab "Mitarbeiter": the name parts that are screened
            //
            this.layoutGroup3.Text = "Mitarbeiter";
            this.layoutGroup3.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            Item(this.toggle1, "Vorsatzworte"), Item(this.toggle2, "Vorname"), Item(this.toggle3, "Namenszusatz"),
            Item(this.toggle4, "Nachname"), Item(this.toggleFullname, "Vor- und Nachname")});
            //
            // tab "Bewerber": the name parts that are screened and the states left out
            //
            this.layoutGroup4.Text = "Bewerber";
            this.layoutGroup4.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            Item(this.toggleAVorname, "Vorname"), Item(this.toggle35, "Nachname"), Item(this.toggle36, "Vollständiger Name"),
            Item(this.textEditAFilter, "Ausgeschlossene Status (mit ; getrennt)")});
            //
            // tabGroup, layoutGroup1, layoutControl1
            //
            this.tabGroup.Name = "tabGroup";
            this.tabGroup.TabPages.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutGroup2, this.layoutGroup3, this.layoutGroup4});
            this.tabGroup.SelectedTabPageIndex = 0;
            this.layoutGroup1.Name = "Root";
            this.layoutGroup1.GroupBordersVisible = false;
            this.layoutGroup1.TextVisible = false;
            this.layoutGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { this.tabGroup });
            this.layoutControl1.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.checkEdit1, this.numberSpinEdit, this.buttonEdit2, this.textEdit1, this.buttonEdit1, this.databaseCombo,
            this.imageComboBox2, this.toggle1, this.toggle2, this.toggle3, this.toggle4, this.toggleFullname, this.toggleAVorname,
            this.toggle35, this.toggle36, this.textEditAFilter});
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.layoutGroup1;
            //
            // hRApiConnectionEditor
            //
            this.Controls.Add(this.layoutControl1);
            this.Name = "hRApiConnectionEditor";
            this.Size = new System.Drawing.Size(480, 320);
            this.Validating += new System.ComponentModel.CancelEventHandler(this.OnValidating);
            this.layoutControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private static DevExpress.XtraLayout.LayoutControlItem Item(System.Windows.Forms.Control control, string text)
        {
            control.Size = new System.Drawing.Size(260, 20);
            return new DevExpress.XtraLayout.LayoutControlItem { Control = control, Text = text, TextVisible = text.Length > 0 };
        }

        #endregion
    }
}
