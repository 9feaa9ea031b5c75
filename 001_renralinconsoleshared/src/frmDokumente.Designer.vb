Partial Class frmDokumente
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDokumente))
        Dim UltraDataColumn1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DokID")
        Dim UltraDataColumn2 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Icon")
        Dim UltraDataColumn3 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Typ")
        Dim UltraDataColumn4 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Titel")
        Dim UltraDataColumn5 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DokNr")
        Dim UltraDataColumn6 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Version")
        Dim UltraDataColumn7 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Revision")
        Dim UltraDataColumn8 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Autor")
        Dim UltraDataColumn9 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("GueltigAb")
        Dim UltraDataColumn10 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("ErstelltAm")
        Dim UltraDataColumn11 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DateiName")
        Dim UltraDataColumn12 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("DateiPfad")
        Dim UltraDataColumn13 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Objekt")
        Dim UltraDataColumn14 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Editor")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim UltraGridColumn27 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DokID")
        Dim UltraGridColumn28 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Icon")
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridColumn29 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Typ")
        Dim UltraGridColumn30 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Titel")
        Dim UltraGridColumn31 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DokNr")
        Dim UltraGridColumn32 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Version")
        Dim UltraGridColumn33 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Revision")
        Dim UltraGridColumn34 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Autor")
        Dim UltraGridColumn35 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("GueltigAb")
        Dim UltraGridColumn36 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ErstelltAm")
        Dim UltraGridColumn37 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DateiName")
        Dim UltraGridColumn38 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DateiPfad")
        Dim UltraGridColumn39 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Objekt")
        Dim UltraGridColumn40 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Editor")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.cmdDelDoc = New Infragistics.Win.Misc.UltraButton()
        Me.cmdAddDoc = New Infragistics.Win.Misc.UltraButton()
        Me.udsDokumente = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.ugDokumente = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.mnuDokumente = New System.Windows.Forms.ContextMenu()
        Me.mniDokumentOeffnen = New System.Windows.Forms.MenuItem()
        Me.mniDokumentSpeichernUnter = New System.Windows.Forms.MenuItem()
        Me.mniDokumentBearbeiten = New System.Windows.Forms.MenuItem()
        Me.mniDokumentDrucken = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.mniDokumentHinzufuegen = New System.Windows.Forms.MenuItem()
        Me.mniDokumentVerweisBearbeiten = New System.Windows.Forms.MenuItem()
        Me.mniDokumentLoeschen = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.mniOpenExcel = New System.Windows.Forms.MenuItem()
        Me.mniExportExcel = New System.Windows.Forms.MenuItem()
        Me.mniPrintExcel = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mniDokumenteAktualisieren = New System.Windows.Forms.MenuItem()
        Me.SaveFileDialogXLS = New System.Windows.Forms.SaveFileDialog()
        Me.xlsExporter = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter(Me.components)
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        CType(Me.udsDokumente, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ugDokumente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdDelDoc
        '
        resources.ApplyResources(Me.cmdDelDoc, "cmdDelDoc")
        Me.cmdDelDoc.Name = "cmdDelDoc"
        '
        'cmdAddDoc
        '
        resources.ApplyResources(Me.cmdAddDoc, "cmdAddDoc")
        Me.cmdAddDoc.Name = "cmdAddDoc"
        '
        'udsDokumente
        '
        UltraDataColumn1.DataType = GetType(Integer)
        UltraDataColumn2.DataType = GetType(System.Drawing.Bitmap)
        UltraDataColumn10.DataType = GetType(Date)
        Me.udsDokumente.Band.Columns.AddRange(New Object() {UltraDataColumn1, UltraDataColumn2, UltraDataColumn3, UltraDataColumn4, UltraDataColumn5, UltraDataColumn6, UltraDataColumn7, UltraDataColumn8, UltraDataColumn9, UltraDataColumn10, UltraDataColumn11, UltraDataColumn12, UltraDataColumn13, UltraDataColumn14})
        Me.udsDokumente.ReadOnly = True
        '
        'ugDokumente
        '
        Me.ugDokumente.DataSource = Me.udsDokumente
        Appearance16.BackColor = System.Drawing.SystemColors.Window
        Appearance16.BorderColor = System.Drawing.SystemColors.InactiveCaption
        resources.ApplyResources(Appearance16, "Appearance14")
        Appearance16.ForceApplyResources = ""
        Me.ugDokumente.DisplayLayout.Appearance = Appearance16
        UltraGridColumn27.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn27.Header.VisiblePosition = 0
        UltraGridColumn27.Hidden = True
        UltraGridColumn28.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        Appearance24.ImageHAlign = Infragistics.Win.HAlign.Center
        UltraGridColumn28.CellAppearance = Appearance24
        UltraGridColumn28.Header.Caption = resources.GetString("resource.Caption")
        UltraGridColumn28.Header.VisiblePosition = 1
        UltraGridColumn28.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        UltraGridColumn28.Width = 24
        UltraGridColumn29.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn29.Header.Caption = resources.GetString("resource.Caption1")
        UltraGridColumn29.Header.VisiblePosition = 2
        UltraGridColumn29.Width = 150
        UltraGridColumn30.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn30.Header.VisiblePosition = 3
        UltraGridColumn30.Width = 150
        UltraGridColumn31.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn31.Header.Caption = resources.GetString("resource.Caption2")
        UltraGridColumn31.Header.VisiblePosition = 5
        UltraGridColumn31.Width = 125
        UltraGridColumn32.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn32.Header.VisiblePosition = 4
        UltraGridColumn32.Width = 80
        UltraGridColumn33.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn33.Header.VisiblePosition = 6
        UltraGridColumn33.Width = 80
        UltraGridColumn34.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn34.Header.VisiblePosition = 8
        UltraGridColumn34.Width = 125
        UltraGridColumn35.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn35.Header.Caption = resources.GetString("resource.Caption3")
        UltraGridColumn35.Header.VisiblePosition = 7
        UltraGridColumn35.Width = 90
        UltraGridColumn36.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn36.Header.Caption = resources.GetString("resource.Caption4")
        UltraGridColumn36.Header.VisiblePosition = 9
        UltraGridColumn36.Width = 90
        UltraGridColumn37.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn37.Header.Caption = resources.GetString("resource.Caption5")
        UltraGridColumn37.Header.VisiblePosition = 10
        UltraGridColumn37.Width = 150
        UltraGridColumn38.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn38.Header.Caption = resources.GetString("resource.Caption6")
        UltraGridColumn38.Header.VisiblePosition = 11
        UltraGridColumn38.Width = 250
        UltraGridColumn39.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn39.Header.VisiblePosition = 12
        UltraGridColumn39.Hidden = True
        UltraGridColumn40.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.Append
        UltraGridColumn40.Header.VisiblePosition = 13
        UltraGridColumn40.Hidden = True
        UltraGridBand3.Columns.AddRange(New Object() {UltraGridColumn27, UltraGridColumn28, UltraGridColumn29, UltraGridColumn30, UltraGridColumn31, UltraGridColumn32, UltraGridColumn33, UltraGridColumn34, UltraGridColumn35, UltraGridColumn36, UltraGridColumn37, UltraGridColumn38, UltraGridColumn39, UltraGridColumn40})
        UltraGridBand3.Override.DefaultRowHeight = 24
        resources.ApplyResources(UltraGridBand3, "UltraGridBand1")
        Me.ugDokumente.DisplayLayout.BandsSerializer.Add(UltraGridBand3)
        Me.ugDokumente.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugDokumente.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance17.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance17.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance17.BorderColor = System.Drawing.SystemColors.Window
        Me.ugDokumente.DisplayLayout.GroupByBox.Appearance = Appearance17
        Appearance18.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugDokumente.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance18
        Me.ugDokumente.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugDokumente.DisplayLayout.GroupByBox.Prompt = resources.GetString("ugDokumente.DisplayLayout.GroupByBox.Prompt")
        Appearance11.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance11.BackColor2 = System.Drawing.SystemColors.Control
        Appearance11.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance11.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugDokumente.DisplayLayout.GroupByBox.PromptAppearance = Appearance11
        Me.ugDokumente.DisplayLayout.MaxColScrollRegions = 1
        Me.ugDokumente.DisplayLayout.MaxRowScrollRegions = 1
        Appearance12.BackColor = System.Drawing.SystemColors.Window
        Appearance12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ugDokumente.DisplayLayout.Override.ActiveCellAppearance = Appearance12
        Appearance13.BackColor = System.Drawing.SystemColors.Highlight
        Appearance13.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ugDokumente.DisplayLayout.Override.ActiveRowAppearance = Appearance13
        Me.ugDokumente.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.ugDokumente.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance14.BackColor = System.Drawing.SystemColors.Window
        Me.ugDokumente.DisplayLayout.Override.CardAreaAppearance = Appearance14
        Appearance25.BorderColor = System.Drawing.Color.Silver
        Appearance25.TextTrimming = Infragistics.Win.TextTrimming.Word
        Me.ugDokumente.DisplayLayout.Override.CellAppearance = Appearance25
        Me.ugDokumente.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.ugDokumente.DisplayLayout.Override.CellPadding = 0
        Appearance26.BackColor = System.Drawing.SystemColors.Control
        Appearance26.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance26.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance26.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance26.BorderColor = System.Drawing.SystemColors.Window
        Me.ugDokumente.DisplayLayout.Override.GroupByRowAppearance = Appearance26
        resources.ApplyResources(Appearance27, "Appearance24")
        Appearance27.ForceApplyResources = ""
        Me.ugDokumente.DisplayLayout.Override.HeaderAppearance = Appearance27
        Me.ugDokumente.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.ugDokumente.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance15.BackColor = System.Drawing.SystemColors.Window
        Appearance15.BorderColor = System.Drawing.Color.Silver
        resources.ApplyResources(Appearance15, "Appearance25")
        Appearance15.ForceApplyResources = ""
        Me.ugDokumente.DisplayLayout.Override.RowAppearance = Appearance15
        Me.ugDokumente.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugDokumente.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugDokumente.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugDokumente.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single
        Appearance28.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ugDokumente.DisplayLayout.Override.TemplateAddRowAppearance = Appearance28
        Me.ugDokumente.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.ugDokumente.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        resources.ApplyResources(Me.ugDokumente, "ugDokumente")
        Me.ugDokumente.Name = "ugDokumente"
        '
        'mnuDokumente
        '
        Me.mnuDokumente.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniDokumentOeffnen, Me.mniDokumentSpeichernUnter, Me.mniDokumentBearbeiten, Me.mniDokumentDrucken, Me.MenuItem18, Me.mniDokumentHinzufuegen, Me.mniDokumentVerweisBearbeiten, Me.mniDokumentLoeschen, Me.MenuItem11, Me.mniOpenExcel, Me.mniExportExcel, Me.mniPrintExcel, Me.MenuItem2, Me.mniDokumenteAktualisieren})
        '
        'mniDokumentOeffnen
        '
        Me.mniDokumentOeffnen.DefaultItem = True
        Me.mniDokumentOeffnen.Index = 0
        resources.ApplyResources(Me.mniDokumentOeffnen, "mniDokumentOeffnen")
        '
        'mniDokumentSpeichernUnter
        '
        Me.mniDokumentSpeichernUnter.Index = 1
        resources.ApplyResources(Me.mniDokumentSpeichernUnter, "mniDokumentSpeichernUnter")
        '
        'mniDokumentBearbeiten
        '
        Me.mniDokumentBearbeiten.Index = 2
        resources.ApplyResources(Me.mniDokumentBearbeiten, "mniDokumentBearbeiten")
        '
        'mniDokumentDrucken
        '
        Me.mniDokumentDrucken.Index = 3
        resources.ApplyResources(Me.mniDokumentDrucken, "mniDokumentDrucken")
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 4
        resources.ApplyResources(Me.MenuItem18, "MenuItem18")
        '
        'mniDokumentHinzufuegen
        '
        Me.mniDokumentHinzufuegen.Index = 5
        resources.ApplyResources(Me.mniDokumentHinzufuegen, "mniDokumentHinzufuegen")
        '
        'mniDokumentVerweisBearbeiten
        '
        Me.mniDokumentVerweisBearbeiten.Index = 6
        resources.ApplyResources(Me.mniDokumentVerweisBearbeiten, "mniDokumentVerweisBearbeiten")
        '
        'mniDokumentLoeschen
        '
        Me.mniDokumentLoeschen.Index = 7
        resources.ApplyResources(Me.mniDokumentLoeschen, "mniDokumentLoeschen")
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 8
        resources.ApplyResources(Me.MenuItem11, "MenuItem11")
        '
        'mniOpenExcel
        '
        Me.mniOpenExcel.Index = 9
        resources.ApplyResources(Me.mniOpenExcel, "mniOpenExcel")
        '
        'mniExportExcel
        '
        Me.mniExportExcel.Index = 10
        resources.ApplyResources(Me.mniExportExcel, "mniExportExcel")
        '
        'mniPrintExcel
        '
        Me.mniPrintExcel.Index = 11
        resources.ApplyResources(Me.mniPrintExcel, "mniPrintExcel")
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 12
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'mniDokumenteAktualisieren
        '
        Me.mniDokumenteAktualisieren.Index = 13
        resources.ApplyResources(Me.mniDokumenteAktualisieren, "mniDokumenteAktualisieren")
        '
        'SaveFileDialogXLS
        '
        Me.SaveFileDialogXLS.DefaultExt = "xls"
        resources.ApplyResources(Me.SaveFileDialogXLS, "SaveFileDialogXLS")
        '
        'frmDokumente
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ugDokumente)
        Me.Controls.Add(Me.cmdAddDoc)
        Me.Controls.Add(Me.cmdDelDoc)
        Me.Name = "frmDokumente"
        Me.ShowInTaskbar = False
        CType(Me.udsDokumente, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ugDokumente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents mnuDokumente As System.Windows.Forms.ContextMenu
    Friend WithEvents mniDokumentOeffnen As System.Windows.Forms.MenuItem
    Friend WithEvents mniDokumentSpeichernUnter As System.Windows.Forms.MenuItem
    Friend WithEvents mniDokumentBearbeiten As System.Windows.Forms.MenuItem
    Public WithEvents mniDokumentDrucken As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents mniDokumentHinzufuegen As System.Windows.Forms.MenuItem
    Friend WithEvents mniDokumentLoeschen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents mniOpenExcel As System.Windows.Forms.MenuItem
    Friend WithEvents mniExportExcel As System.Windows.Forms.MenuItem
    Friend WithEvents mniPrintExcel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniDokumenteAktualisieren As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialogXLS As System.Windows.Forms.SaveFileDialog
    Friend WithEvents xlsExporter As Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents udsDokumente As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents ugDokumente As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cmdDelDoc As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdAddDoc As Infragistics.Win.Misc.UltraButton

#End Region

End Class
