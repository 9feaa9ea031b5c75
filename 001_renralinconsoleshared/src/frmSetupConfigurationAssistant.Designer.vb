<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupConfigurationAssistant
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetupConfigurationAssistant))
        Dim Appearance72 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance45 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance75 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance71 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance46 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim EditorButton3 As Infragistics.Win.UltraWinEditors.EditorButton = New Infragistics.Win.UltraWinEditors.EditorButton("OpenCfgFile")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab31 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab25 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab21 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab28 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab29 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab32 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab30 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab33 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.cmdPrev = New System.Windows.Forms.Button()
        Me.pagWelcome = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblWelcome = New Infragistics.Win.Misc.UltraLabel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.pagStartConfig = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.lblCaptionConfigMode = New Infragistics.Win.Misc.UltraLabel()
        Me.rbBestehendeDB = New System.Windows.Forms.RadioButton()
        Me.rbNeueDB = New System.Windows.Forms.RadioButton()
        Me.pagNewConfig = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.cmdNewDatabaseWizard = New Infragistics.Win.Misc.UltraButton()
        Me.lblCaptionNewDatabase = New Infragistics.Win.Misc.UltraLabel()
        Me.pagNewDatabase = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.chkRenraLinDBOnly = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.txtBezeichnung = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblBezeichnung = New Infragistics.Win.Misc.UltraLabel()
        Me.pnlAppServer = New System.Windows.Forms.Panel()
        Me.lblCaptionSelectDatabase = New Infragistics.Win.Misc.UltraLabel()
        Me.pagExistingConfig = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.rbKonfigDatei = New System.Windows.Forms.RadioButton()
        Me.rbVerbindungsdaten = New System.Windows.Forms.RadioButton()
        Me.lblCaptionExistingConfigMode = New Infragistics.Win.Misc.UltraLabel()
        Me.pagKonfigurationOeffnen = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.txtKonfigFile = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblKonfigFile = New Infragistics.Win.Misc.UltraLabel()
        Me.lblCaptionConfigFile = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.chkOLDBOnly = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.txtBezeichnungOL = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblBezeichnungOL = New Infragistics.Win.Misc.UltraLabel()
        Me.pnlOLServer = New System.Windows.Forms.Panel()
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel()
        Me.pagFinish = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.lblFinishSuccess = New Infragistics.Win.Misc.UltraLabel()
        Me.lblFinishFailure = New Infragistics.Win.Misc.UltraLabel()
        Me.upbWizard = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.utcWizard = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.utscpagWizard = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.pnlCaption = New System.Windows.Forms.Panel()
        Me.lblCaption = New Infragistics.Win.Misc.UltraLabel()
        Me.OpenFileDialogCFG = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialogPlugins = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialogLizenz = New System.Windows.Forms.OpenFileDialog()
        Me.pagWelcome.SuspendLayout()
        Me.pagStartConfig.SuspendLayout()
        Me.pagNewConfig.SuspendLayout()
        Me.pagNewDatabase.SuspendLayout()
        CType(Me.chkRenraLinDBOnly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBezeichnung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagExistingConfig.SuspendLayout()
        Me.pagKonfigurationOeffnen.SuspendLayout()
        CType(Me.txtKonfigFile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.chkOLDBOnly, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBezeichnungOL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagFinish.SuspendLayout()
        CType(Me.utcWizard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.utcWizard.SuspendLayout()
        Me.utscpagWizard.SuspendLayout()
        Me.pnlCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdPrev
        '
        Me.cmdPrev.Location = New System.Drawing.Point(125, 309)
        Me.cmdPrev.Name = "cmdPrev"
        Me.cmdPrev.Size = New System.Drawing.Size(75, 23)
        Me.cmdPrev.TabIndex = 100
        Me.cmdPrev.Text = "Zurück"
        Me.cmdPrev.UseVisualStyleBackColor = True
        '
        'pagWelcome
        '
        Me.pagWelcome.Controls.Add(Me.lblWelcome)
        Me.pagWelcome.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagWelcome.Name = "pagWelcome"
        Me.pagWelcome.Padding = New System.Windows.Forms.Padding(8, 39, 0, 39)
        Me.pagWelcome.Size = New System.Drawing.Size(374, 340)
        '
        'lblWelcome
        '
        Me.lblWelcome.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblWelcome.Location = New System.Drawing.Point(8, 39)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(366, 262)
        Me.lblWelcome.TabIndex = 0
        Me.lblWelcome.Text = resources.GetString("lblWelcome.Text")
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(291, 309)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 102
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(208, 309)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(75, 23)
        Me.cmdNext.TabIndex = 101
        Me.cmdNext.Text = "Weiter"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'pagStartConfig
        '
        Me.pagStartConfig.Controls.Add(Me.lblCaptionConfigMode)
        Me.pagStartConfig.Controls.Add(Me.rbBestehendeDB)
        Me.pagStartConfig.Controls.Add(Me.rbNeueDB)
        Me.pagStartConfig.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagStartConfig.Name = "pagStartConfig"
        Me.pagStartConfig.Size = New System.Drawing.Size(374, 340)
        Me.pagStartConfig.Tag = ""
        '
        'lblCaptionConfigMode
        '
        Appearance72.BackColor = System.Drawing.Color.White
        Appearance72.ForeColor = System.Drawing.Color.Black
        Appearance72.TextVAlignAsString = "Middle"
        Me.lblCaptionConfigMode.Appearance = Appearance72
        Me.lblCaptionConfigMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaptionConfigMode.Location = New System.Drawing.Point(0, 0)
        Me.lblCaptionConfigMode.Name = "lblCaptionConfigMode"
        Me.lblCaptionConfigMode.Size = New System.Drawing.Size(374, 45)
        Me.lblCaptionConfigMode.TabIndex = 0
        Me.lblCaptionConfigMode.Text = "Bitte geben Sie an, ob Sie eine neue app.box Datenbank anlegen, oder auf eine bes" & _
            "tehende app.box Datenbank zugreifen möchten."
        '
        'rbBestehendeDB
        '
        Me.rbBestehendeDB.AutoSize = True
        Me.rbBestehendeDB.BackColor = System.Drawing.Color.Transparent
        Me.rbBestehendeDB.Checked = True
        Me.rbBestehendeDB.Location = New System.Drawing.Point(32, 157)
        Me.rbBestehendeDB.Name = "rbBestehendeDB"
        Me.rbBestehendeDB.Size = New System.Drawing.Size(248, 17)
        Me.rbBestehendeDB.TabIndex = 2
        Me.rbBestehendeDB.TabStop = True
        Me.rbBestehendeDB.Text = "Mit bestehender app.box Datenbank verbinden"
        Me.rbBestehendeDB.UseVisualStyleBackColor = False
        '
        'rbNeueDB
        '
        Me.rbNeueDB.AutoSize = True
        Me.rbNeueDB.BackColor = System.Drawing.Color.Transparent
        Me.rbNeueDB.Location = New System.Drawing.Point(32, 115)
        Me.rbNeueDB.Name = "rbNeueDB"
        Me.rbNeueDB.Size = New System.Drawing.Size(190, 17)
        Me.rbNeueDB.TabIndex = 1
        Me.rbNeueDB.Text = "Neue app.box Datenbank erstellen"
        Me.rbNeueDB.UseVisualStyleBackColor = False
        '
        'pagNewConfig
        '
        Me.pagNewConfig.Controls.Add(Me.cmdNewDatabaseWizard)
        Me.pagNewConfig.Controls.Add(Me.lblCaptionNewDatabase)
        Me.pagNewConfig.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagNewConfig.Name = "pagNewConfig"
        Me.pagNewConfig.Size = New System.Drawing.Size(374, 340)
        '
        'cmdNewDatabaseWizard
        '
        Appearance45.FontData.BoldAsString = "True"
        Appearance45.Image = CType(resources.GetObject("Appearance11.Image"), Object)
        Me.cmdNewDatabaseWizard.Appearance = Appearance45
        Me.cmdNewDatabaseWizard.ImageSize = New System.Drawing.Size(32, 32)
        Me.cmdNewDatabaseWizard.Location = New System.Drawing.Point(93, 140)
        Me.cmdNewDatabaseWizard.Name = "cmdNewDatabaseWizard"
        Me.cmdNewDatabaseWizard.Size = New System.Drawing.Size(189, 61)
        Me.cmdNewDatabaseWizard.TabIndex = 1
        Me.cmdNewDatabaseWizard.Text = "Neue Datenbank anlegen"
        '
        'lblCaptionNewDatabase
        '
        Appearance75.BackColor = System.Drawing.Color.White
        Appearance75.ForeColor = System.Drawing.Color.Black
        Appearance75.TextVAlignAsString = "Middle"
        Me.lblCaptionNewDatabase.Appearance = Appearance75
        Me.lblCaptionNewDatabase.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaptionNewDatabase.Location = New System.Drawing.Point(0, 0)
        Me.lblCaptionNewDatabase.Name = "lblCaptionNewDatabase"
        Me.lblCaptionNewDatabase.Size = New System.Drawing.Size(374, 45)
        Me.lblCaptionNewDatabase.TabIndex = 0
        Me.lblCaptionNewDatabase.Text = "Bitte drücken Sie den Button um eine neue app.box Datenbank anzulegen. Sie werden" & _
            " dann mit einem Assitenten durch alle notwendigen Schritte geführt."
        '
        'pagNewDatabase
        '
        Me.pagNewDatabase.Controls.Add(Me.chkRenraLinDBOnly)
        Me.pagNewDatabase.Controls.Add(Me.txtBezeichnung)
        Me.pagNewDatabase.Controls.Add(Me.lblBezeichnung)
        Me.pagNewDatabase.Controls.Add(Me.pnlAppServer)
        Me.pagNewDatabase.Controls.Add(Me.lblCaptionSelectDatabase)
        Me.pagNewDatabase.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagNewDatabase.Name = "pagNewDatabase"
        Me.pagNewDatabase.Padding = New System.Windows.Forms.Padding(0, 0, 0, 59)
        Me.pagNewDatabase.Size = New System.Drawing.Size(374, 340)
        '
        'chkRenraLinDBOnly
        '
        Me.chkRenraLinDBOnly.Location = New System.Drawing.Point(4, 282)
        Me.chkRenraLinDBOnly.Name = "chkRenraLinDBOnly"
        Me.chkRenraLinDBOnly.Size = New System.Drawing.Size(300, 19)
        Me.chkRenraLinDBOnly.TabIndex = 4
        Me.chkRenraLinDBOnly.Text = "Nur app.box Datenbanken anzeigen"
        '
        'txtBezeichnung
        '
        Me.txtBezeichnung.Location = New System.Drawing.Point(80, 56)
        Me.txtBezeichnung.Name = "txtBezeichnung"
        Me.txtBezeichnung.Size = New System.Drawing.Size(286, 21)
        Me.txtBezeichnung.TabIndex = 2
        '
        'lblBezeichnung
        '
        Appearance71.TextVAlignAsString = "Middle"
        Me.lblBezeichnung.Appearance = Appearance71
        Me.lblBezeichnung.Location = New System.Drawing.Point(8, 56)
        Me.lblBezeichnung.Name = "lblBezeichnung"
        Me.lblBezeichnung.Size = New System.Drawing.Size(70, 21)
        Me.lblBezeichnung.TabIndex = 1
        Me.lblBezeichnung.Text = "Bezeichnung"
        '
        'pnlAppServer
        '
        Me.pnlAppServer.BackColor = System.Drawing.Color.Transparent
        Me.pnlAppServer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAppServer.Location = New System.Drawing.Point(0, 77)
        Me.pnlAppServer.Name = "pnlAppServer"
        Me.pnlAppServer.Size = New System.Drawing.Size(374, 204)
        Me.pnlAppServer.TabIndex = 3
        '
        'lblCaptionSelectDatabase
        '
        Appearance8.BackColor = System.Drawing.Color.White
        Appearance8.ForeColor = System.Drawing.Color.Black
        Appearance8.TextVAlignAsString = "Middle"
        Me.lblCaptionSelectDatabase.Appearance = Appearance8
        Me.lblCaptionSelectDatabase.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaptionSelectDatabase.Location = New System.Drawing.Point(0, 0)
        Me.lblCaptionSelectDatabase.Name = "lblCaptionSelectDatabase"
        Me.lblCaptionSelectDatabase.Size = New System.Drawing.Size(374, 45)
        Me.lblCaptionSelectDatabase.TabIndex = 0
        Me.lblCaptionSelectDatabase.Text = "Bitte geben Sie die Bezeichnung und die Verbindungsinformationen für die app.box " & _
            "Datenbank an mit der Sie sich verbinden wollen."
        '
        'pagExistingConfig
        '
        Me.pagExistingConfig.Controls.Add(Me.rbKonfigDatei)
        Me.pagExistingConfig.Controls.Add(Me.rbVerbindungsdaten)
        Me.pagExistingConfig.Controls.Add(Me.lblCaptionExistingConfigMode)
        Me.pagExistingConfig.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagExistingConfig.Name = "pagExistingConfig"
        Me.pagExistingConfig.Size = New System.Drawing.Size(374, 340)
        '
        'rbKonfigDatei
        '
        Me.rbKonfigDatei.AutoSize = True
        Me.rbKonfigDatei.BackColor = System.Drawing.Color.Transparent
        Me.rbKonfigDatei.Checked = True
        Me.rbKonfigDatei.Location = New System.Drawing.Point(32, 167)
        Me.rbKonfigDatei.Name = "rbKonfigDatei"
        Me.rbKonfigDatei.Size = New System.Drawing.Size(171, 17)
        Me.rbKonfigDatei.TabIndex = 2
        Me.rbKonfigDatei.TabStop = True
        Me.rbKonfigDatei.Text = "Konfigurationsdatei verwenden"
        Me.rbKonfigDatei.UseVisualStyleBackColor = False
        '
        'rbVerbindungsdaten
        '
        Me.rbVerbindungsdaten.AutoSize = True
        Me.rbVerbindungsdaten.BackColor = System.Drawing.Color.Transparent
        Me.rbVerbindungsdaten.Location = New System.Drawing.Point(32, 125)
        Me.rbVerbindungsdaten.Name = "rbVerbindungsdaten"
        Me.rbVerbindungsdaten.Size = New System.Drawing.Size(158, 17)
        Me.rbVerbindungsdaten.TabIndex = 1
        Me.rbVerbindungsdaten.Text = "Verbindungsdaten eingeben"
        Me.rbVerbindungsdaten.UseVisualStyleBackColor = False
        '
        'lblCaptionExistingConfigMode
        '
        Appearance46.BackColor = System.Drawing.Color.White
        Appearance46.ForeColor = System.Drawing.Color.Black
        Appearance46.TextVAlignAsString = "Middle"
        Me.lblCaptionExistingConfigMode.Appearance = Appearance46
        Me.lblCaptionExistingConfigMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaptionExistingConfigMode.Location = New System.Drawing.Point(0, 0)
        Me.lblCaptionExistingConfigMode.Name = "lblCaptionExistingConfigMode"
        Me.lblCaptionExistingConfigMode.Size = New System.Drawing.Size(374, 45)
        Me.lblCaptionExistingConfigMode.TabIndex = 0
        Me.lblCaptionExistingConfigMode.Text = "Bitte wählen Sie, ob Sie die Verbindungsdaten zur app.box Datenbank angeben wolle" & _
            "n, oder ob Sie eine Konfigurationsdatei importieren möchten."
        '
        'pagKonfigurationOeffnen
        '
        Me.pagKonfigurationOeffnen.Controls.Add(Me.txtKonfigFile)
        Me.pagKonfigurationOeffnen.Controls.Add(Me.lblKonfigFile)
        Me.pagKonfigurationOeffnen.Controls.Add(Me.lblCaptionConfigFile)
        Me.pagKonfigurationOeffnen.Location = New System.Drawing.Point(-10000, -10000)
        Me.pagKonfigurationOeffnen.Name = "pagKonfigurationOeffnen"
        Me.pagKonfigurationOeffnen.Size = New System.Drawing.Size(374, 340)
        '
        'txtKonfigFile
        '
        Appearance17.Image = CType(resources.GetObject("Appearance17.Image"), Object)
        EditorButton3.Appearance = Appearance17
        EditorButton3.Key = "OpenCfgFile"
        Me.txtKonfigFile.ButtonsRight.Add(EditorButton3)
        Me.txtKonfigFile.Location = New System.Drawing.Point(8, 154)
        Me.txtKonfigFile.Name = "txtKonfigFile"
        Me.txtKonfigFile.Size = New System.Drawing.Size(358, 21)
        Me.txtKonfigFile.TabIndex = 2
        '
        'lblKonfigFile
        '
        Appearance22.TextVAlignAsString = "Middle"
        Me.lblKonfigFile.Appearance = Appearance22
        Me.lblKonfigFile.Location = New System.Drawing.Point(8, 134)
        Me.lblKonfigFile.Name = "lblKonfigFile"
        Me.lblKonfigFile.Size = New System.Drawing.Size(70, 16)
        Me.lblKonfigFile.TabIndex = 1
        Me.lblKonfigFile.Text = "&Dateiname"
        '
        'lblCaptionConfigFile
        '
        Appearance23.BackColor = System.Drawing.Color.White
        Appearance23.ForeColor = System.Drawing.Color.Black
        Appearance23.TextVAlignAsString = "Middle"
        Me.lblCaptionConfigFile.Appearance = Appearance23
        Me.lblCaptionConfigFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblCaptionConfigFile.Location = New System.Drawing.Point(0, 0)
        Me.lblCaptionConfigFile.Name = "lblCaptionConfigFile"
        Me.lblCaptionConfigFile.Size = New System.Drawing.Size(374, 45)
        Me.lblCaptionConfigFile.TabIndex = 0
        Me.lblCaptionConfigFile.Text = "Bitte geben Sie den vollständigen Dateinamen der zu importierenden Konfiguration" & _
            "sdatei an."
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.chkOLDBOnly)
        Me.UltraTabPageControl1.Controls.Add(Me.txtBezeichnungOL)
        Me.UltraTabPageControl1.Controls.Add(Me.lblBezeichnungOL)
        Me.UltraTabPageControl1.Controls.Add(Me.pnlOLServer)
        Me.UltraTabPageControl1.Controls.Add(Me.UltraLabel2)
        Me.UltraTabPageControl1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        Me.UltraTabPageControl1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 59)
        Me.UltraTabPageControl1.Size = New System.Drawing.Size(374, 340)
        '
        'chkOLDBOnly
        '
        Me.chkOLDBOnly.Location = New System.Drawing.Point(4, 282)
        Me.chkOLDBOnly.Name = "chkOLDBOnly"
        Me.chkOLDBOnly.Size = New System.Drawing.Size(300, 19)
        Me.chkOLDBOnly.TabIndex = 107
        Me.chkOLDBOnly.Text = "Nur OfficeLine Datenbanken anzeigen"
        '
        'txtBezeichnungOL
        '
        Me.txtBezeichnungOL.Location = New System.Drawing.Point(80, 56)
        Me.txtBezeichnungOL.Name = "txtBezeichnungOL"
        Me.txtBezeichnungOL.Size = New System.Drawing.Size(286, 21)
        Me.txtBezeichnungOL.TabIndex = 105
        '
        'lblBezeichnungOL
        '
        Appearance13.TextVAlignAsString = "Middle"
        Me.lblBezeichnungOL.Appearance = Appearance13
        Me.lblBezeichnungOL.Location = New System.Drawing.Point(8, 56)
        Me.lblBezeichnungOL.Name = "lblBezeichnungOL"
        Me.lblBezeichnungOL.Size = New System.Drawing.Size(70, 21)
        Me.lblBezeichnungOL.TabIndex = 104
        Me.lblBezeichnungOL.Text = "Bezeichnung"
        '
        'pnlOLServer
        '
        Me.pnlOLServer.BackColor = System.Drawing.Color.Transparent
        Me.pnlOLServer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOLServer.Location = New System.Drawing.Point(0, 77)
        Me.pnlOLServer.Name = "pnlOLServer"
        Me.pnlOLServer.Size = New System.Drawing.Size(374, 204)
        Me.pnlOLServer.TabIndex = 106
        '
        'UltraLabel2
        '
        Appearance16.BackColor = System.Drawing.Color.White
        Appearance16.ForeColor = System.Drawing.Color.Black
        Appearance16.TextVAlignAsString = "Middle"
        Me.UltraLabel2.Appearance = Appearance16
        Me.UltraLabel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UltraLabel2.Location = New System.Drawing.Point(0, 0)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(374, 45)
        Me.UltraLabel2.TabIndex = 103
        Me.UltraLabel2.Text = resources.GetString("UltraLabel2.Text")
        '
        'pagFinish
        '
        Me.pagFinish.Controls.Add(Me.cmdClose)
        Me.pagFinish.Controls.Add(Me.lblFinishSuccess)
        Me.pagFinish.Controls.Add(Me.lblFinishFailure)
        Me.pagFinish.Location = New System.Drawing.Point(0, 0)
        Me.pagFinish.Name = "pagFinish"
        Me.pagFinish.Padding = New System.Windows.Forms.Padding(8, 39, 0, 39)
        Me.pagFinish.Size = New System.Drawing.Size(374, 340)
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.Location = New System.Drawing.Point(291, 309)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 1
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'lblFinishSuccess
        '
        Appearance21.FontData.BoldAsString = "True"
        Me.lblFinishSuccess.Appearance = Appearance21
        Me.lblFinishSuccess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFinishSuccess.Location = New System.Drawing.Point(8, 39)
        Me.lblFinishSuccess.Name = "lblFinishSuccess"
        Me.lblFinishSuccess.Size = New System.Drawing.Size(366, 262)
        Me.lblFinishSuccess.TabIndex = 0
        Me.lblFinishSuccess.Text = vbCrLf & "Sie haben erfolgreich eine neue Konfiguration angelegt. Diese können Sie nun im An" & _
            "meldedialog auswählen."
        '
        'lblFinishFailure
        '
        Appearance1.FontData.BoldAsString = "True"
        Appearance1.ForeColor = System.Drawing.Color.Red
        Me.lblFinishFailure.Appearance = Appearance1
        Me.lblFinishFailure.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFinishFailure.Location = New System.Drawing.Point(8, 39)
        Me.lblFinishFailure.Name = "lblFinishFailure"
        Me.lblFinishFailure.Size = New System.Drawing.Size(366, 262)
        Me.lblFinishFailure.TabIndex = 19
        Me.lblFinishFailure.Text = resources.GetString("lblFinishFailure.Text")
        Me.lblFinishFailure.Visible = False
        '
        'upbWizard
        '
        Appearance2.BackColor = System.Drawing.Color.White
        Appearance2.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.upbWizard.Appearance = Appearance2
        Me.upbWizard.BorderShadowColor = System.Drawing.Color.Empty
        Me.upbWizard.Dock = System.Windows.Forms.DockStyle.Left
        Me.upbWizard.Image = CType(resources.GetObject("upbWizard.Image"), Object)
        Me.upbWizard.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.upbWizard.Location = New System.Drawing.Point(0, 0)
        Me.upbWizard.Name = "upbWizard"
        Me.upbWizard.Padding = New System.Drawing.Size(0, 10)
        Me.upbWizard.Size = New System.Drawing.Size(195, 370)
        Me.upbWizard.TabIndex = 1
        '
        'utcWizard
        '
        Me.utcWizard.Controls.Add(Me.utscpagWizard)
        Me.utcWizard.Controls.Add(Me.pagStartConfig)
        Me.utcWizard.Controls.Add(Me.pagNewConfig)
        Me.utcWizard.Controls.Add(Me.pagNewDatabase)
        Me.utcWizard.Controls.Add(Me.pagExistingConfig)
        Me.utcWizard.Controls.Add(Me.pagWelcome)
        Me.utcWizard.Controls.Add(Me.pagKonfigurationOeffnen)
        Me.utcWizard.Controls.Add(Me.pagFinish)
        Me.utcWizard.Controls.Add(Me.UltraTabPageControl1)
        Me.utcWizard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.utcWizard.Location = New System.Drawing.Point(195, 30)
        Me.utcWizard.Name = "utcWizard"
        Me.utcWizard.SharedControls.AddRange(New System.Windows.Forms.Control() {Me.cmdPrev, Me.cmdCancel, Me.cmdNext})
        Me.utcWizard.SharedControlsPage = Me.utscpagWizard
        Me.utcWizard.Size = New System.Drawing.Size(374, 340)
        Me.utcWizard.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard
        Me.utcWizard.TabIndex = 4
        UltraTab31.ExcludedSharedControls.AddRange(New System.Windows.Forms.Control() {Me.cmdPrev})
        UltraTab31.Key = "start"
        UltraTab31.TabPage = Me.pagWelcome
        UltraTab31.Text = "Willkommen"
        UltraTab25.ExcludedSharedControls.AddRange(New System.Windows.Forms.Control() {Me.cmdPrev})
        UltraTab25.Key = "configmode"
        UltraTab25.TabPage = Me.pagStartConfig
        UltraTab25.Text = "Konfigurationsmodus auswählen"
        UltraTab21.Key = "createdatabase"
        UltraTab21.TabPage = Me.pagNewConfig
        UltraTab21.Text = "Neue Datenbank anlegen"
        UltraTab28.Key = "dbconnectionabx"
        UltraTab28.TabPage = Me.pagNewDatabase
        UltraTab28.Text = "Datenbankverbindung angeben"
        UltraTab29.Key = "configexistingdb"
        UltraTab29.TabPage = Me.pagExistingConfig
        UltraTab29.Text = "Modus für bestehende Konfiguration angeben"
        UltraTab32.Key = "openconfigfile"
        UltraTab32.TabPage = Me.pagKonfigurationOeffnen
        UltraTab32.Text = "Konfigurationsdatei öffnen"
        UltraTab30.Key = "dbconnectionol"
        UltraTab30.TabPage = Me.UltraTabPageControl1
        UltraTab30.Text = "OfficeLine Datenbank"
        UltraTab33.ExcludedSharedControls.AddRange(New System.Windows.Forms.Control() {Me.cmdPrev, Me.cmdCancel, Me.cmdNext})
        UltraTab33.Key = "finish"
        UltraTab33.TabPage = Me.pagFinish
        UltraTab33.Text = "Konfiguration abgeschlossen"
        Me.utcWizard.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab31, UltraTab25, UltraTab21, UltraTab28, UltraTab29, UltraTab32, UltraTab30, UltraTab33})
        Me.utcWizard.UseAppStyling = False
        '
        'utscpagWizard
        '
        Me.utscpagWizard.Controls.Add(Me.cmdPrev)
        Me.utscpagWizard.Controls.Add(Me.cmdCancel)
        Me.utscpagWizard.Controls.Add(Me.cmdNext)
        Me.utscpagWizard.Location = New System.Drawing.Point(-10000, -10000)
        Me.utscpagWizard.Name = "utscpagWizard"
        Me.utscpagWizard.Size = New System.Drawing.Size(374, 340)
        '
        'pnlCaption
        '
        Me.pnlCaption.BackColor = System.Drawing.Color.White
        Me.pnlCaption.Controls.Add(Me.lblCaption)
        Me.pnlCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCaption.Location = New System.Drawing.Point(195, 0)
        Me.pnlCaption.Name = "pnlCaption"
        Me.pnlCaption.Padding = New System.Windows.Forms.Padding(8)
        Me.pnlCaption.Size = New System.Drawing.Size(374, 30)
        Me.pnlCaption.TabIndex = 5
        '
        'lblCaption
        '
        Appearance3.TextVAlignAsString = "Middle"
        Me.lblCaption.Appearance = Appearance3
        Me.lblCaption.AutoSize = True
        Me.lblCaption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblCaption.Location = New System.Drawing.Point(8, 8)
        Me.lblCaption.Name = "lblCaption"
        Me.lblCaption.Size = New System.Drawing.Size(68, 14)
        Me.lblCaption.TabIndex = 0
        Me.lblCaption.Text = "Willkommen"
        '
        'OpenFileDialogCFG
        '
        Me.OpenFileDialogCFG.DefaultExt = "cfg"
        Me.OpenFileDialogCFG.Filter = "Konfigurationsdatei (*.cfg)|*.cfg|Alle Dateien (*.*)|*.*"
        '
        'OpenFileDialogPlugins
        '
        Me.OpenFileDialogPlugins.DefaultExt = "cfg"
        Me.OpenFileDialogPlugins.Filter = "app.box Plugin-Package (*.abxp)|*.abxp|Alle Dateien (*.*)|*.*"
        '
        'OpenFileDialogLizenz
        '
        Me.OpenFileDialogLizenz.DefaultExt = "cfg"
        Me.OpenFileDialogLizenz.Filter = "app.box Lizenzdatei (*.abxl)|*.abxl|Alle Dateien (*.*)|*.*"
        '
        'frmSetupConfigurationAssistant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(569, 370)
        Me.Controls.Add(Me.utcWizard)
        Me.Controls.Add(Me.pnlCaption)
        Me.Controls.Add(Me.upbWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetupConfigurationAssistant"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Neue Konfiguration erstellen"
        Me.pagWelcome.ResumeLayout(False)
        Me.pagStartConfig.ResumeLayout(False)
        Me.pagStartConfig.PerformLayout()
        Me.pagNewConfig.ResumeLayout(False)
        Me.pagNewDatabase.ResumeLayout(False)
        Me.pagNewDatabase.PerformLayout()
        CType(Me.chkRenraLinDBOnly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBezeichnung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagExistingConfig.ResumeLayout(False)
        Me.pagExistingConfig.PerformLayout()
        Me.pagKonfigurationOeffnen.ResumeLayout(False)
        Me.pagKonfigurationOeffnen.PerformLayout()
        CType(Me.txtKonfigFile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl1.ResumeLayout(False)
        Me.UltraTabPageControl1.PerformLayout()
        CType(Me.chkOLDBOnly, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBezeichnungOL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagFinish.ResumeLayout(False)
        CType(Me.utcWizard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.utcWizard.ResumeLayout(False)
        Me.utscpagWizard.ResumeLayout(False)
        Me.pnlCaption.ResumeLayout(False)
        Me.pnlCaption.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents upbWizard As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents utcWizard As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents utscpagWizard As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents pagStartConfig As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pagNewConfig As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pagNewDatabase As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pagExistingConfig As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pagWelcome As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblWelcome As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblCaptionConfigMode As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents rbBestehendeDB As System.Windows.Forms.RadioButton
    Friend WithEvents rbNeueDB As System.Windows.Forms.RadioButton
    Friend WithEvents lblCaptionNewDatabase As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents pnlAppServer As System.Windows.Forms.Panel
    Friend WithEvents pnlCaption As System.Windows.Forms.Panel
    Friend WithEvents lblCaption As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblCaptionSelectDatabase As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblCaptionExistingConfigMode As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cmdNewDatabaseWizard As Infragistics.Win.Misc.UltraButton
    Friend WithEvents txtBezeichnung As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblBezeichnung As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents rbKonfigDatei As System.Windows.Forms.RadioButton
    Friend WithEvents rbVerbindungsdaten As System.Windows.Forms.RadioButton
    Friend WithEvents pagKonfigurationOeffnen As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblCaptionConfigFile As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtKonfigFile As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblKonfigFile As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents pagFinish As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents lblFinishSuccess As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblFinishFailure As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cmdPrev As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialogCFG As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialogPlugins As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialogLizenz As System.Windows.Forms.OpenFileDialog
    Friend WithEvents chkRenraLinDBOnly As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents chkOLDBOnly As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents txtBezeichnungOL As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblBezeichnungOL As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents pnlOLServer As System.Windows.Forms.Panel
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
End Class
