namespace PriteBexConnectionSetup
{
    partial class PriteBexConnectionControl
    {
        /// <summary> 
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions1 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PriteBexConnectionControl));
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject7 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject8 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject9 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject10 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions2 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject11 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject12 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject13 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject14 = new DevExpress.Utils.SerializableAppearanceObject();
            this.xtraLayoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.cTextPort = new DevExpress.XtraEditors.TextEdit();
            this.cTextServer = new DevExpress.XtraEditors.TextEdit();
            this.cTextUsername = new DevExpress.XtraEditors.TextEdit();
            this.cEditPassword = new DevExpress.XtraEditors.ButtonEdit();
            this.cButtonVerify = new DevExpress.XtraEditors.SimpleButton();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.xtraLayoutGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.lcSageServer = new DevExpress.XtraLayout.LayoutControlItem();
            this.lcSagePort = new DevExpress.XtraLayout.LayoutControlItem();
            this.lcSagePassword = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.lcButtonVerify = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.bsDataSet = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.xtraLayoutControl1)).BeginInit();
            this.xtraLayoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.cTextPort.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cTextServer.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cTextUsername.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cEditPassword.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraLayoutGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcSageServer)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcSagePort)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcSagePassword)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcButtonVerify)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsDataSet)).BeginInit();
            this.SuspendLayout();
            // 
            // xtraLayoutControl1
            // 
            this.xtraLayoutControl1.Controls.Add(this.cTextPort);
            this.xtraLayoutControl1.Controls.Add(this.cTextServer);
            this.xtraLayoutControl1.Controls.Add(this.cTextUsername);
            this.xtraLayoutControl1.Controls.Add(this.cEditPassword);
            this.xtraLayoutControl1.Controls.Add(this.cButtonVerify);
            this.xtraLayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.xtraLayoutControl1.Location = new System.Drawing.Point(0, 0);
            this.xtraLayoutControl1.Name = "xtraLayoutControl1";
            this.xtraLayoutControl1.Root = this.layoutControlGroup1;
            this.xtraLayoutControl1.Size = new System.Drawing.Size(360, 221);
            this.xtraLayoutControl1.TabIndex = 1;
            this.xtraLayoutControl1.Text = "xtraLayoutControl1";
            // 
            // cTextPort
            // 
            this.cTextPort.DataBindings.Add(new System.Windows.Forms.Binding("EditValue", this.bsDataSet, "SagePort", true));
            this.cTextPort.Location = new System.Drawing.Point(79, 50);
            this.cTextPort.MaximumSize = new System.Drawing.Size(240, 20);
            this.cTextPort.MinimumSize = new System.Drawing.Size(240, 20);
            this.cTextPort.Name = "cTextPort";
            this.cTextPort.Size = new System.Drawing.Size(240, 20);
            this.cTextPort.StyleController = this.xtraLayoutControl1;
            this.cTextPort.TabIndex = 4;
            // 
            // cTextServer
            // 
            this.cTextServer.DataBindings.Add(new System.Windows.Forms.Binding("EditValue", this.bsDataSet, "SageServerName", true));
            this.cTextServer.Location = new System.Drawing.Point(79, 74);
            this.cTextServer.MaximumSize = new System.Drawing.Size(240, 20);
            this.cTextServer.MinimumSize = new System.Drawing.Size(240, 20);
            this.cTextServer.Name = "cTextServer";
            this.cTextServer.Size = new System.Drawing.Size(240, 20);
            this.cTextServer.StyleController = this.xtraLayoutControl1;
            this.cTextServer.TabIndex = 5;
            // 
            // cTextUsername
            // 
            this.cTextUsername.DataBindings.Add(new System.Windows.Forms.Binding("EditValue", this.bsDataSet, "SageUser", true));
            this.cTextUsername.Location = new System.Drawing.Point(79, 122);
            this.cTextUsername.MaximumSize = new System.Drawing.Size(240, 20);
            this.cTextUsername.MinimumSize = new System.Drawing.Size(240, 20);
            this.cTextUsername.Name = "cTextUsername";
            this.cTextUsername.Size = new System.Drawing.Size(240, 20);
            this.cTextUsername.StyleController = this.xtraLayoutControl1;
            this.cTextUsername.TabIndex = 7;
            // 
            // cEditPassword
            // 
            this.cEditPassword.DataBindings.Add(new System.Windows.Forms.Binding("EditValue", this.bsDataSet, "SagePassword", true));
            this.cEditPassword.Location = new System.Drawing.Point(79, 98);
            this.cEditPassword.MaximumSize = new System.Drawing.Size(240, 20);
            this.cEditPassword.MinimumSize = new System.Drawing.Size(240, 20);
            this.cEditPassword.Name = "cEditPassword";
            editorButtonImageOptions1.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            editorButtonImageOptions1.SvgImage = ((DevExpress.Utils.Svg.SvgImage)(resources.GetObject("editorButtonImageOptions1.SvgImage")));
            editorButtonImageOptions1.SvgImageSize = new System.Drawing.Size(16, 16);
            editorButtonImageOptions2.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            editorButtonImageOptions2.SvgImage = ((DevExpress.Utils.Svg.SvgImage)(resources.GetObject("editorButtonImageOptions2.SvgImage")));
            editorButtonImageOptions2.SvgImageSize = new System.Drawing.Size(16, 16);
            this.cEditPassword.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, true, true, false, editorButtonImageOptions1, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject7, serializableAppearanceObject8, serializableAppearanceObject9, serializableAppearanceObject10, "", "VISIBLE_PASSWORD", null, DevExpress.Utils.ToolTipAnchor.Default),
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "", -1, true, false, false, editorButtonImageOptions2, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject11, serializableAppearanceObject12, serializableAppearanceObject13, serializableAppearanceObject14, "", "INVISIBLE_PASSWORD", null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.cEditPassword.Properties.UseSystemPasswordChar = true;
            this.cEditPassword.Size = new System.Drawing.Size(240, 20);
            this.cEditPassword.StyleController = this.xtraLayoutControl1;
            this.cEditPassword.TabIndex = 6;
            this.cEditPassword.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.cEditPassword_ButtonClick);
            this.cEditPassword.Leave += new System.EventHandler(this.cEditPassword_Leave);
            // 
            // cButtonVerify
            // 
            this.cButtonVerify.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bsDataSet, "Verify", true));
            this.cButtonVerify.ImageOptions.SvgImage = ((DevExpress.Utils.Svg.SvgImage)(resources.GetObject("cButtonVerify.ImageOptions.SvgImage")));
            this.cButtonVerify.Location = new System.Drawing.Point(183, 146);
            this.cButtonVerify.MaximumSize = new System.Drawing.Size(136, 36);
            this.cButtonVerify.MinimumSize = new System.Drawing.Size(136, 36);
            this.cButtonVerify.Name = "cButtonVerify";
            this.cButtonVerify.Size = new System.Drawing.Size(136, 36);
            this.cButtonVerify.StyleController = this.xtraLayoutControl1;
            this.cButtonVerify.TabIndex = 8;
            this.cButtonVerify.Text = "Verbindung prüfen";
            this.cButtonVerify.Click += new System.EventHandler(this.cButtonVerify_Click);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.xtraLayoutGroup1,
            this.emptySpaceItem2,
            this.emptySpaceItem3});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(360, 221);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // xtraLayoutGroup1
            // 
            this.xtraLayoutGroup1.GroupStyle = DevExpress.Utils.GroupStyle.Light;
            this.xtraLayoutGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.lcSageServer,
            this.lcSagePort,
            this.lcSagePassword,
            this.layoutControlItem1,
            this.lcButtonVerify,
            this.emptySpaceItem1});
            this.xtraLayoutGroup1.Location = new System.Drawing.Point(0, 0);
            this.xtraLayoutGroup1.Name = "xtraLayoutGroup1";
            this.xtraLayoutGroup1.Size = new System.Drawing.Size(323, 186);
            this.xtraLayoutGroup1.Text = "Konfiguration";
            // 
            // lcSageServer
            // 
            this.lcSageServer.Control = this.cTextPort;
            this.lcSageServer.Location = new System.Drawing.Point(0, 0);
            this.lcSageServer.Name = "lcSageServer";
            this.lcSageServer.Size = new System.Drawing.Size(299, 24);
            this.lcSageServer.Text = "Port";
            this.lcSageServer.TextSize = new System.Drawing.Size(52, 13);
            // 
            // lcSagePort
            // 
            this.lcSagePort.Control = this.cTextServer;
            this.lcSagePort.Location = new System.Drawing.Point(0, 24);
            this.lcSagePort.Name = "lcSagePort";
            this.lcSagePort.Size = new System.Drawing.Size(299, 24);
            this.lcSagePort.Text = "Server/Instanz";
            this.lcSagePort.TextSize = new System.Drawing.Size(52, 13);
            // 
            // lcSagePassword
            // 
            this.lcSagePassword.Control = this.cEditPassword;
            this.lcSagePassword.Location = new System.Drawing.Point(0, 48);
            this.lcSagePassword.Name = "lcSagePassword";
            this.lcSagePassword.Size = new System.Drawing.Size(299, 24);
            this.lcSagePassword.Text = "Passwort";
            this.lcSagePassword.TextSize = new System.Drawing.Size(52, 13);
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.cTextUsername;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 72);
            this.layoutControlItem1.Name = "layoutControlItem2";
            this.layoutControlItem1.Size = new System.Drawing.Size(299, 24);
            this.layoutControlItem1.Text = "Benutzer";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(52, 13);
            // 
            // lcButtonVerify
            // 
            this.lcButtonVerify.Control = this.cButtonVerify;
            this.lcButtonVerify.Location = new System.Drawing.Point(159, 96);
            this.lcButtonVerify.Name = "lcButtonVerify";
            this.lcButtonVerify.Size = new System.Drawing.Size(140, 40);
            this.lcButtonVerify.TextSize = new System.Drawing.Size(0, 0);
            this.lcButtonVerify.TextVisible = false;
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(0, 96);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(159, 40);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(323, 0);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(17, 186);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.AllowHotTrack = false;
            this.emptySpaceItem3.Location = new System.Drawing.Point(0, 186);
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Size = new System.Drawing.Size(340, 15);
            this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // bsDataSet
            // 
            this.bsDataSet.DataSource = typeof(BELREVEX.Sanktionslisten.HR.Plugin.Models.SageHRSQLConfig);
            // 
            // PriteBexConnectionControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.xtraLayoutControl1);
            this.MinimumSize = new System.Drawing.Size(360, 221);
            this.Name = "ucEnrichmentSQLConfig";
            this.Size = new System.Drawing.Size(360, 221);
            ((System.ComponentModel.ISupportInitialize)(this.xtraLayoutControl1)).EndInit();
            this.xtraLayoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.cTextPort.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cTextServer.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cTextUsername.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cEditPassword.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.xtraLayoutGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcSageServer)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcSagePort)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcSagePassword)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.lcButtonVerify)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bsDataSet)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion

        private DevExpress.XtraLayout.LayoutControl xtraLayoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.TextEdit cTextPort;
        private DevExpress.XtraEditors.TextEdit cTextServer;
        private DevExpress.XtraEditors.TextEdit cTextUsername;
        private DevExpress.XtraEditors.ButtonEdit cEditPassword;
        private DevExpress.XtraLayout.LayoutControlGroup xtraLayoutGroup1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraLayout.LayoutControlItem lcSageServer;
        private DevExpress.XtraLayout.LayoutControlItem lcSagePort;
        private DevExpress.XtraLayout.LayoutControlItem lcSagePassword;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.SimpleButton cButtonVerify;
        private DevExpress.XtraLayout.LayoutControlItem lcButtonVerify;
        private System.Windows.Forms.BindingSource bsDataSet;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
    }
}
