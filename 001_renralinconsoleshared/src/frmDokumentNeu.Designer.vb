<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDokumentNeu
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents pagNeuesDokument As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents pagLinkDokument As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents lblDialogCaption As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblTitel As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblDokumentnummer As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblVersion As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblRevision As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblAutor As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblGueltigAb As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblErstelltAm As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents Label1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblBeschreibung As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtTitel As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtDokNr As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtVersion As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtRevision As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtAutor As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtBeschreibung As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents uccGueltigAb As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents txtDatei As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents uccErstelltAm As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents chkVorlage As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents cmdOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ugDokumente As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents udsDokumente As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents utcDokumentNeu As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents upbReadArchive As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents lblReadArchive As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraTabPageControl1 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents ugBibliothek As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents LibraryDocumentBindingSource As System.Windows.Forms.BindingSource

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDokumentNeu))
        Dim DateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton()
        Dim EditorButton1 As Infragistics.Win.UltraWinEditors.EditorButton = New Infragistics.Win.UltraWinEditors.EditorButton()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim DateButton2 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DokID")
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Icon")
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Titel")
        Dim UltraGridColumn7 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DokNr")
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Version")
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Revision")
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Autor")
        Dim UltraGridColumn11 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DateiName", -1, Nothing, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, False)
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraDataColumn1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DokID")
        Dim UltraDataColumn2 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Icon")
        Dim UltraDataColumn3 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Titel")
        Dim UltraDataColumn4 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DokNr")
        Dim UltraDataColumn5 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Version")
        Dim UltraDataColumn6 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Revision")
        Dim UltraDataColumn7 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Autor")
        Dim UltraDataColumn8 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DateiName")
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("LibraryDocument", -1)
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("name")
        Dim UltraGridColumn13 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("path")
        Dim UltraGridColumn14 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("size")
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraTab1 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab2 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim UltraTab3 As Infragistics.Win.UltraWinTabControl.UltraTab = New Infragistics.Win.UltraWinTabControl.UltraTab()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.pagNeuesDokument = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.chkVorlage = New Infragistics.Win.UltraWinEditors.UltraCheckEditor()
        Me.uccErstelltAm = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.txtDatei = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.uccGueltigAb = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo()
        Me.txtBeschreibung = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtAutor = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtRevision = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtVersion = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtDokNr = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtTitel = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.lblBeschreibung = New Infragistics.Win.Misc.UltraLabel()
        Me.Label1 = New Infragistics.Win.Misc.UltraLabel()
        Me.lblErstelltAm = New Infragistics.Win.Misc.UltraLabel()
        Me.lblGueltigAb = New Infragistics.Win.Misc.UltraLabel()
        Me.lblAutor = New Infragistics.Win.Misc.UltraLabel()
        Me.lblRevision = New Infragistics.Win.Misc.UltraLabel()
        Me.lblVersion = New Infragistics.Win.Misc.UltraLabel()
        Me.lblDokumentnummer = New Infragistics.Win.Misc.UltraLabel()
        Me.lblTitel = New Infragistics.Win.Misc.UltraLabel()
        Me.pagLinkDokument = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ugDokumente = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.udsDokumente = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.UltraTabPageControl1 = New Infragistics.Win.UltraWinTabControl.UltraTabPageControl()
        Me.ugBibliothek = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.LibraryDocumentBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.utcDokumentNeu = New Infragistics.Win.UltraWinTabControl.UltraTabControl()
        Me.UltraTabSharedControlsPage1 = New Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage()
        Me.lblDialogCaption = New Infragistics.Win.Misc.UltraLabel()
        Me.cmdOK = New Infragistics.Win.Misc.UltraButton()
        Me.cmdCancel = New Infragistics.Win.Misc.UltraButton()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.upbReadArchive = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar()
        Me.lblReadArchive = New Infragistics.Win.Misc.UltraLabel()
        Me.pagNeuesDokument.SuspendLayout()
        CType(Me.chkVorlage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uccErstelltAm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDatei, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uccGueltigAb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtBeschreibung, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtAutor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRevision, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDokNr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTitel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagLinkDokument.SuspendLayout()
        CType(Me.ugDokumente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udsDokumente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraTabPageControl1.SuspendLayout()
        CType(Me.ugBibliothek, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LibraryDocumentBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.utcDokumentNeu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.utcDokumentNeu.SuspendLayout()
        Me.SuspendLayout()
        '
        'pagNeuesDokument
        '
        Me.pagNeuesDokument.Controls.Add(Me.chkVorlage)
        Me.pagNeuesDokument.Controls.Add(Me.uccErstelltAm)
        Me.pagNeuesDokument.Controls.Add(Me.txtDatei)
        Me.pagNeuesDokument.Controls.Add(Me.uccGueltigAb)
        Me.pagNeuesDokument.Controls.Add(Me.txtBeschreibung)
        Me.pagNeuesDokument.Controls.Add(Me.txtAutor)
        Me.pagNeuesDokument.Controls.Add(Me.txtRevision)
        Me.pagNeuesDokument.Controls.Add(Me.txtVersion)
        Me.pagNeuesDokument.Controls.Add(Me.txtDokNr)
        Me.pagNeuesDokument.Controls.Add(Me.txtTitel)
        Me.pagNeuesDokument.Controls.Add(Me.lblBeschreibung)
        Me.pagNeuesDokument.Controls.Add(Me.Label1)
        Me.pagNeuesDokument.Controls.Add(Me.lblErstelltAm)
        Me.pagNeuesDokument.Controls.Add(Me.lblGueltigAb)
        Me.pagNeuesDokument.Controls.Add(Me.lblAutor)
        Me.pagNeuesDokument.Controls.Add(Me.lblRevision)
        Me.pagNeuesDokument.Controls.Add(Me.lblVersion)
        Me.pagNeuesDokument.Controls.Add(Me.lblDokumentnummer)
        Me.pagNeuesDokument.Controls.Add(Me.lblTitel)
        resources.ApplyResources(Me.pagNeuesDokument, "pagNeuesDokument")
        Me.pagNeuesDokument.Name = "pagNeuesDokument"
        '
        'chkVorlage
        '
        Me.chkVorlage.BackColor = System.Drawing.Color.Transparent
        Me.chkVorlage.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.chkVorlage, "chkVorlage")
        Me.chkVorlage.Name = "chkVorlage"
        '
        'DateButton1
        '
        resources.ApplyResources(DateButton1, "DateButton1")
        '
        'uccErstelltAm
        '
        Me.uccErstelltAm.DateButtons.Add(DateButton1)
        resources.ApplyResources(Me.uccErstelltAm, "uccErstelltAm")
        Me.uccErstelltAm.Name = "uccErstelltAm"
        Me.uccErstelltAm.NonAutoSizeHeight = 23
        Me.uccErstelltAm.NullDateLabel = ""
        Me.uccErstelltAm.Value = resources.GetObject("uccErstelltAm.Value")
        '
        'Appearance1
        '
        Appearance1.Image = resources.GetObject("Appearance1.Image")
        Appearance1.ImageHAlign = Infragistics.Win.HAlign.Center
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Middle
        resources.ApplyResources(Appearance1.FontData, "Appearance1.FontData")
        resources.ApplyResources(Appearance1, "Appearance1")
        Appearance1.ForceApplyResources = "FontData|"
        EditorButton1.Appearance = Appearance1
        Me.txtDatei.ButtonsRight.Add(EditorButton1)
        resources.ApplyResources(Me.txtDatei, "txtDatei")
        Me.txtDatei.Name = "txtDatei"
        '
        'DateButton2
        '
        resources.ApplyResources(DateButton2, "DateButton2")
        '
        'uccGueltigAb
        '
        Me.uccGueltigAb.DateButtons.Add(DateButton2)
        resources.ApplyResources(Me.uccGueltigAb, "uccGueltigAb")
        Me.uccGueltigAb.Name = "uccGueltigAb"
        Me.uccGueltigAb.NonAutoSizeHeight = 23
        Me.uccGueltigAb.NullDateLabel = ""
        Me.uccGueltigAb.Value = resources.GetObject("uccGueltigAb.Value")
        '
        'txtBeschreibung
        '
        Me.txtBeschreibung.AcceptsReturn = True
        resources.ApplyResources(Me.txtBeschreibung, "txtBeschreibung")
        Me.txtBeschreibung.Name = "txtBeschreibung"
        Me.txtBeschreibung.Scrollbars = System.Windows.Forms.ScrollBars.Vertical
        '
        'txtAutor
        '
        resources.ApplyResources(Me.txtAutor, "txtAutor")
        Me.txtAutor.Name = "txtAutor"
        '
        'txtRevision
        '
        resources.ApplyResources(Me.txtRevision, "txtRevision")
        Me.txtRevision.Name = "txtRevision"
        '
        'txtVersion
        '
        resources.ApplyResources(Me.txtVersion, "txtVersion")
        Me.txtVersion.Name = "txtVersion"
        '
        'txtDokNr
        '
        resources.ApplyResources(Me.txtDokNr, "txtDokNr")
        Me.txtDokNr.Name = "txtDokNr"
        '
        'txtTitel
        '
        resources.ApplyResources(Me.txtTitel, "txtTitel")
        Me.txtTitel.Name = "txtTitel"
        '
        'Appearance2
        '
        resources.ApplyResources(Appearance2, "Appearance2")
        resources.ApplyResources(Appearance2.FontData, "Appearance2.FontData")
        Appearance2.ForceApplyResources = "|FontData"
        Me.lblBeschreibung.Appearance = Appearance2
        Me.lblBeschreibung.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblBeschreibung, "lblBeschreibung")
        Me.lblBeschreibung.Name = "lblBeschreibung"
        '
        'Appearance3
        '
        resources.ApplyResources(Appearance3, "Appearance3")
        resources.ApplyResources(Appearance3.FontData, "Appearance3.FontData")
        Appearance3.ForceApplyResources = "|FontData"
        Me.Label1.Appearance = Appearance3
        Me.Label1.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Appearance4
        '
        resources.ApplyResources(Appearance4, "Appearance4")
        resources.ApplyResources(Appearance4.FontData, "Appearance4.FontData")
        Appearance4.ForceApplyResources = "|FontData"
        Me.lblErstelltAm.Appearance = Appearance4
        Me.lblErstelltAm.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblErstelltAm, "lblErstelltAm")
        Me.lblErstelltAm.Name = "lblErstelltAm"
        '
        'Appearance5
        '
        resources.ApplyResources(Appearance5, "Appearance5")
        resources.ApplyResources(Appearance5.FontData, "Appearance5.FontData")
        Appearance5.ForceApplyResources = "|FontData"
        Me.lblGueltigAb.Appearance = Appearance5
        Me.lblGueltigAb.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblGueltigAb, "lblGueltigAb")
        Me.lblGueltigAb.Name = "lblGueltigAb"
        '
        'Appearance6
        '
        resources.ApplyResources(Appearance6, "Appearance6")
        resources.ApplyResources(Appearance6.FontData, "Appearance6.FontData")
        Appearance6.ForceApplyResources = "|FontData"
        Me.lblAutor.Appearance = Appearance6
        Me.lblAutor.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblAutor, "lblAutor")
        Me.lblAutor.Name = "lblAutor"
        '
        'Appearance7
        '
        resources.ApplyResources(Appearance7, "Appearance7")
        resources.ApplyResources(Appearance7.FontData, "Appearance7.FontData")
        Appearance7.ForceApplyResources = "|FontData"
        Me.lblRevision.Appearance = Appearance7
        Me.lblRevision.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblRevision, "lblRevision")
        Me.lblRevision.Name = "lblRevision"
        '
        'Appearance8
        '
        resources.ApplyResources(Appearance8, "Appearance8")
        resources.ApplyResources(Appearance8.FontData, "Appearance8.FontData")
        Appearance8.ForceApplyResources = "|FontData"
        Me.lblVersion.Appearance = Appearance8
        Me.lblVersion.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.Name = "lblVersion"
        '
        'Appearance9
        '
        resources.ApplyResources(Appearance9, "Appearance9")
        resources.ApplyResources(Appearance9.FontData, "Appearance9.FontData")
        Appearance9.ForceApplyResources = "|FontData"
        Me.lblDokumentnummer.Appearance = Appearance9
        Me.lblDokumentnummer.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDokumentnummer, "lblDokumentnummer")
        Me.lblDokumentnummer.Name = "lblDokumentnummer"
        '
        'Appearance10
        '
        resources.ApplyResources(Appearance10, "Appearance10")
        resources.ApplyResources(Appearance10.FontData, "Appearance10.FontData")
        Appearance10.ForceApplyResources = "|FontData"
        Me.lblTitel.Appearance = Appearance10
        Me.lblTitel.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblTitel, "lblTitel")
        Me.lblTitel.Name = "lblTitel"
        '
        'pagLinkDokument
        '
        Me.pagLinkDokument.Controls.Add(Me.ugDokumente)
        resources.ApplyResources(Me.pagLinkDokument, "pagLinkDokument")
        Me.pagLinkDokument.Name = "pagLinkDokument"
        '
        'ugDokumente
        '
        Me.ugDokumente.DataMember = Nothing
        Me.ugDokumente.DataSource = Me.udsDokumente
        Appearance11.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Appearance11.FontData, "Appearance11.FontData")
        resources.ApplyResources(Appearance11, "Appearance11")
        Appearance11.ForceApplyResources = "FontData|"
        Me.ugDokumente.DisplayLayout.Appearance = Appearance11
        UltraGridColumn1.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn1.Header.VisiblePosition = 0
        UltraGridColumn1.Hidden = True
        UltraGridColumn5.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        Appearance29.ImageHAlign = Infragistics.Win.HAlign.Center
        UltraGridColumn5.CellAppearance = Appearance29
        resources.ApplyResources(UltraGridColumn5.Header, "UltraGridColumn5.Header")
        UltraGridColumn5.Header.VisiblePosition = 1
        UltraGridColumn5.RowLayoutColumnInfo.OriginX = 0
        UltraGridColumn5.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn5.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 52)
        UltraGridColumn5.RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(58, 60)
        UltraGridColumn5.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn5.RowLayoutColumnInfo.SpanY = 6
        UltraGridColumn5.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        UltraGridColumn5.Width = 39
        UltraGridColumn5.ForceApplyResources = "Header"
        UltraGridColumn6.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn6.Header.VisiblePosition = 2
        UltraGridColumn6.RowLayoutColumnInfo.OriginX = 2
        UltraGridColumn6.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn6.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        UltraGridColumn6.RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(396, 20)
        UltraGridColumn6.RowLayoutColumnInfo.SpanX = 8
        UltraGridColumn6.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn6.Width = 395
        UltraGridColumn7.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        resources.ApplyResources(UltraGridColumn7.Header, "UltraGridColumn7.Header")
        UltraGridColumn7.Header.VisiblePosition = 3
        UltraGridColumn7.RowLayoutColumnInfo.OriginX = 2
        UltraGridColumn7.RowLayoutColumnInfo.OriginY = 2
        UltraGridColumn7.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        UltraGridColumn7.RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(95, 20)
        UltraGridColumn7.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn7.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn7.Width = 95
        UltraGridColumn7.ForceApplyResources = "Header"
        UltraGridColumn8.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn8.Header.VisiblePosition = 4
        UltraGridColumn8.RowLayoutColumnInfo.OriginX = 4
        UltraGridColumn8.RowLayoutColumnInfo.OriginY = 2
        UltraGridColumn8.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        UltraGridColumn8.RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(75, 20)
        UltraGridColumn8.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn8.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn8.Width = 75
        UltraGridColumn9.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn9.Header.VisiblePosition = 5
        UltraGridColumn9.RowLayoutColumnInfo.OriginX = 6
        UltraGridColumn9.RowLayoutColumnInfo.OriginY = 2
        UltraGridColumn9.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        UltraGridColumn9.RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(75, 20)
        UltraGridColumn9.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn9.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn9.Width = 75
        UltraGridColumn10.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn10.Header.VisiblePosition = 7
        UltraGridColumn10.RowLayoutColumnInfo.OriginX = 8
        UltraGridColumn10.RowLayoutColumnInfo.OriginY = 2
        UltraGridColumn10.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        UltraGridColumn10.RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(151, 20)
        UltraGridColumn10.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn10.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn10.Width = 150
        UltraGridColumn11.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        resources.ApplyResources(UltraGridColumn11.Header, "UltraGridColumn11.Header")
        UltraGridColumn11.Header.VisiblePosition = 6
        UltraGridColumn11.RowLayoutColumnInfo.OriginX = 2
        UltraGridColumn11.RowLayoutColumnInfo.OriginY = 4
        UltraGridColumn11.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        UltraGridColumn11.RowLayoutColumnInfo.PreferredLabelSize = New System.Drawing.Size(396, 20)
        UltraGridColumn11.RowLayoutColumnInfo.SpanX = 8
        UltraGridColumn11.RowLayoutColumnInfo.SpanY = 2
        UltraGridColumn11.Width = 395
        UltraGridColumn11.ForceApplyResources = "Header"
        UltraGridBand1.Columns.AddRange(New Object() {UltraGridColumn1, UltraGridColumn5, UltraGridColumn6, UltraGridColumn7, UltraGridColumn8, UltraGridColumn9, UltraGridColumn10, UltraGridColumn11})
        UltraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.ColumnLayout
        resources.ApplyResources(UltraGridBand1, "UltraGridBand1")
        Me.ugDokumente.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.ugDokumente.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.ugDokumente.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugDokumente.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.ugDokumente.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False
        Me.ugDokumente.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.False
        Me.ugDokumente.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Appearance13.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Appearance13.FontData, "Appearance13.FontData")
        resources.ApplyResources(Appearance13, "Appearance13")
        Appearance13.ForceApplyResources = "FontData|"
        Me.ugDokumente.DisplayLayout.Override.CardAreaAppearance = Appearance13
        Me.ugDokumente.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.ugDokumente.DisplayLayout.Override.CellPadding = 3
        Me.ugDokumente.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        resources.ApplyResources(Appearance14, "Appearance14")
        resources.ApplyResources(Appearance14.FontData, "Appearance14.FontData")
        Appearance14.ForceApplyResources = "|FontData"
        Me.ugDokumente.DisplayLayout.Override.HeaderAppearance = Appearance14
        Me.ugDokumente.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance15.BorderColor = System.Drawing.Color.LightGray
        resources.ApplyResources(Appearance15, "Appearance15")
        resources.ApplyResources(Appearance15.FontData, "Appearance15.FontData")
        Appearance15.ForceApplyResources = "|FontData"
        Me.ugDokumente.DisplayLayout.Override.RowAppearance = Appearance15
        Me.ugDokumente.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Appearance16.BackColor = System.Drawing.Color.LightSteelBlue
        Appearance16.BorderColor = System.Drawing.Color.Black
        Appearance16.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Appearance16.FontData, "Appearance16.FontData")
        resources.ApplyResources(Appearance16, "Appearance16")
        Appearance16.ForceApplyResources = "FontData|"
        Me.ugDokumente.DisplayLayout.Override.SelectedRowAppearance = Appearance16
        Me.ugDokumente.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugDokumente.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugDokumente.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.ugDokumente.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.None
        Me.ugDokumente.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ugDokumente.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugDokumente.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl
        Me.ugDokumente.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        resources.ApplyResources(Me.ugDokumente, "ugDokumente")
        Me.ugDokumente.Name = "ugDokumente"
        '
        'udsDokumente
        '
        UltraDataColumn1.DataType = GetType(Integer)
        UltraDataColumn2.DataType = GetType(System.Drawing.Bitmap)
        Me.udsDokumente.Band.Columns.AddRange(New Object() {UltraDataColumn1, UltraDataColumn2, UltraDataColumn3, UltraDataColumn4, UltraDataColumn5, UltraDataColumn6, UltraDataColumn7, UltraDataColumn8})
        Me.udsDokumente.ReadOnly = True
        '
        'UltraTabPageControl1
        '
        Me.UltraTabPageControl1.Controls.Add(Me.ugBibliothek)
        resources.ApplyResources(Me.UltraTabPageControl1, "UltraTabPageControl1")
        Me.UltraTabPageControl1.Name = "UltraTabPageControl1"
        '
        'ugBibliothek
        '
        Me.ugBibliothek.DataSource = Me.LibraryDocumentBindingSource
        Appearance12.BackColor = System.Drawing.SystemColors.Window
        Appearance12.BorderColor = System.Drawing.SystemColors.InactiveCaption
        resources.ApplyResources(Appearance12.FontData, "Appearance12.FontData")
        resources.ApplyResources(Appearance12, "Appearance12")
        Appearance12.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Appearance = Appearance12
        Me.ugBibliothek.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        UltraGridColumn12.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        resources.ApplyResources(UltraGridColumn12.Header, "UltraGridColumn12.Header")
        UltraGridColumn12.Header.VisiblePosition = 0
        UltraGridColumn12.Width = 112
        UltraGridColumn12.ForceApplyResources = "Header"
        UltraGridColumn13.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        resources.ApplyResources(UltraGridColumn13.Header, "UltraGridColumn13.Header")
        UltraGridColumn13.Header.VisiblePosition = 1
        UltraGridColumn13.Width = 222
        UltraGridColumn13.ForceApplyResources = "Header"
        UltraGridColumn14.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        resources.ApplyResources(UltraGridColumn14.Header, "UltraGridColumn14.Header")
        UltraGridColumn14.Header.VisiblePosition = 2
        UltraGridColumn14.Width = 135
        UltraGridColumn14.ForceApplyResources = "Header"
        UltraGridBand2.Columns.AddRange(New Object() {UltraGridColumn12, UltraGridColumn13, UltraGridColumn14})
        Me.ugBibliothek.DisplayLayout.BandsSerializer.Add(UltraGridBand2)
        Me.ugBibliothek.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugBibliothek.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False
        Appearance19.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance19.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance19.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance19.BorderColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Appearance19.FontData, "Appearance19.FontData")
        resources.ApplyResources(Appearance19, "Appearance19")
        Appearance19.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.GroupByBox.Appearance = Appearance19
        Appearance20.ForeColor = System.Drawing.SystemColors.GrayText
        resources.ApplyResources(Appearance20.FontData, "Appearance20.FontData")
        resources.ApplyResources(Appearance20, "Appearance20")
        Appearance20.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance20
        Me.ugBibliothek.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance21.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance21.BackColor2 = System.Drawing.SystemColors.Control
        Appearance21.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance21.ForeColor = System.Drawing.SystemColors.GrayText
        resources.ApplyResources(Appearance21.FontData, "Appearance21.FontData")
        resources.ApplyResources(Appearance21, "Appearance21")
        Appearance21.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.GroupByBox.PromptAppearance = Appearance21
        Me.ugBibliothek.DisplayLayout.MaxColScrollRegions = 1
        Me.ugBibliothek.DisplayLayout.MaxRowScrollRegions = 1
        Appearance22.BackColor = System.Drawing.SystemColors.Window
        Appearance22.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Appearance22.FontData, "Appearance22.FontData")
        resources.ApplyResources(Appearance22, "Appearance22")
        Appearance22.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.ActiveCellAppearance = Appearance22
        Appearance23.BackColor = System.Drawing.SystemColors.Highlight
        Appearance23.ForeColor = System.Drawing.SystemColors.HighlightText
        resources.ApplyResources(Appearance23.FontData, "Appearance23.FontData")
        resources.ApplyResources(Appearance23, "Appearance23")
        Appearance23.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.ActiveRowAppearance = Appearance23
        Me.ugBibliothek.DisplayLayout.Override.AllowRowSummaries = Infragistics.Win.UltraWinGrid.AllowRowSummaries.True
        Me.ugBibliothek.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ugBibliothek.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance24.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Appearance24.FontData, "Appearance24.FontData")
        resources.ApplyResources(Appearance24, "Appearance24")
        Appearance24.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.CardAreaAppearance = Appearance24
        Appearance25.BorderColor = System.Drawing.Color.Silver
        Appearance25.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        resources.ApplyResources(Appearance25.FontData, "Appearance25.FontData")
        resources.ApplyResources(Appearance25, "Appearance25")
        Appearance25.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.CellAppearance = Appearance25
        Me.ugBibliothek.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
        Me.ugBibliothek.DisplayLayout.Override.CellPadding = 0
        Me.ugBibliothek.DisplayLayout.Override.FilterUIType = Infragistics.Win.UltraWinGrid.FilterUIType.FilterRow
        Appearance26.BackColor = System.Drawing.SystemColors.Control
        Appearance26.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance26.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance26.BorderColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Appearance26.FontData, "Appearance26.FontData")
        resources.ApplyResources(Appearance26, "Appearance26")
        Appearance26.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.GroupByRowAppearance = Appearance26
        resources.ApplyResources(Appearance27, "Appearance27")
        resources.ApplyResources(Appearance27.FontData, "Appearance27.FontData")
        Appearance27.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.HeaderAppearance = Appearance27
        Me.ugBibliothek.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.ugBibliothek.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance28.BackColor = System.Drawing.SystemColors.Window
        Appearance28.BorderColor = System.Drawing.Color.Silver
        resources.ApplyResources(Appearance28.FontData, "Appearance28.FontData")
        resources.ApplyResources(Appearance28, "Appearance28")
        Appearance28.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.RowAppearance = Appearance28
        Me.ugBibliothek.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.True
        Me.ugBibliothek.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugBibliothek.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugBibliothek.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Appearance30.BackColor = System.Drawing.SystemColors.ControlLight
        resources.ApplyResources(Appearance30.FontData, "Appearance29.FontData")
        resources.ApplyResources(Appearance30, "Appearance29")
        Appearance30.ForceApplyResources = "FontData|"
        Me.ugBibliothek.DisplayLayout.Override.TemplateAddRowAppearance = Appearance30
        Me.ugBibliothek.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ugBibliothek.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        resources.ApplyResources(Me.ugBibliothek, "ugBibliothek")
        Me.ugBibliothek.Name = "ugBibliothek"
        '
        'LibraryDocumentBindingSource
        '
        Me.LibraryDocumentBindingSource.DataSource = GetType(LibraryDocument)
        '
        'utcDokumentNeu
        '
        clsResourceManagerProvider.GetResourceManager(GetType(frmDokumentNeu), resources)
        Me.utcDokumentNeu.Controls.Add(Me.UltraTabSharedControlsPage1)
        Me.utcDokumentNeu.Controls.Add(Me.pagNeuesDokument)
        Me.utcDokumentNeu.Controls.Add(Me.pagLinkDokument)
        Me.utcDokumentNeu.Controls.Add(Me.UltraTabPageControl1)
        resources.ApplyResources(Me.utcDokumentNeu, "utcDokumentNeu")
        Me.utcDokumentNeu.Name = "utcDokumentNeu"
        Me.utcDokumentNeu.SharedControlsPage = Me.UltraTabSharedControlsPage1
        UltraTab1.Key = "Neu"
        UltraTab1.TabPage = Me.pagNeuesDokument
        resources.ApplyResources(UltraTab1, "UltraTab1")
        UltraTab1.ForceApplyResources = ""
        UltraTab2.Key = "Archiv"
        UltraTab2.TabPage = Me.pagLinkDokument
        resources.ApplyResources(UltraTab2, "UltraTab2")
        UltraTab2.ForceApplyResources = ""
        UltraTab3.Key = "Library"
        UltraTab3.TabPage = Me.UltraTabPageControl1
        resources.ApplyResources(UltraTab3, "UltraTab3")
        UltraTab3.ForceApplyResources = ""
        Me.utcDokumentNeu.Tabs.AddRange(New Infragistics.Win.UltraWinTabControl.UltraTab() {UltraTab1, UltraTab2, UltraTab3})
        '
        'UltraTabSharedControlsPage1
        '
        resources.ApplyResources(Me.UltraTabSharedControlsPage1, "UltraTabSharedControlsPage1")
        Me.UltraTabSharedControlsPage1.Name = "UltraTabSharedControlsPage1"
        '
        'Appearance17
        '
        resources.ApplyResources(Appearance17, "Appearance17")
        resources.ApplyResources(Appearance17.FontData, "Appearance17.FontData")
        Appearance17.ForceApplyResources = "|FontData"
        Me.lblDialogCaption.Appearance = Appearance17
        Me.lblDialogCaption.BackColorInternal = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.lblDialogCaption, "lblDialogCaption")
        Me.lblDialogCaption.Name = "lblDialogCaption"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'upbReadArchive
        '
        resources.ApplyResources(Me.upbReadArchive, "upbReadArchive")
        Me.upbReadArchive.Name = "upbReadArchive"
        '
        'Appearance18
        '
        resources.ApplyResources(Appearance18, "Appearance18")
        resources.ApplyResources(Appearance18.FontData, "Appearance18.FontData")
        Appearance18.ForceApplyResources = "|FontData"
        Me.lblReadArchive.Appearance = Appearance18
        resources.ApplyResources(Me.lblReadArchive, "lblReadArchive")
        Me.lblReadArchive.Name = "lblReadArchive"
        '
        'frmDokumentNeu
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblReadArchive)
        Me.Controls.Add(Me.upbReadArchive)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblDialogCaption)
        Me.Controls.Add(Me.utcDokumentNeu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDokumentNeu"
        Me.ShowInTaskbar = False
        Me.pagNeuesDokument.ResumeLayout(False)
        Me.pagNeuesDokument.PerformLayout()
        CType(Me.chkVorlage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uccErstelltAm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDatei, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uccGueltigAb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtBeschreibung, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtAutor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRevision, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDokNr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTitel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagLinkDokument.ResumeLayout(False)
        CType(Me.ugDokumente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udsDokumente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraTabPageControl1.ResumeLayout(False)
        CType(Me.ugBibliothek, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LibraryDocumentBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.utcDokumentNeu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.utcDokumentNeu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
