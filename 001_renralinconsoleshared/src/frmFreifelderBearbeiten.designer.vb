<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFreifelderBearbeiten
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMandant As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents ugFields As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents udsFields As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents udsFreifelder As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents ugFreifelder As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cmdAdd As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdAddAll As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdDel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdDelAll As Infragistics.Win.Misc.UltraButton
    Friend WithEvents uceTabellen As Infragistics.Win.UltraWinEditors.UltraComboEditor

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFreifelderBearbeiten))
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ItemText")
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Bezeichnung")
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraDataColumn1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("ItemText")
        Dim UltraDataColumn2 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Bezeichnung")
        Dim UltraDataColumn3 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Tabelle")
        Dim UltraDataColumn4 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Feldname")
        Dim UltraDataColumn5 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Bezeichnung")
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand4 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim UltraGridColumn11 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Tabelle")
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Feldname")
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridColumn13 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Bezeichnung")
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance28 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance30 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance31 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.lblMandant = New Infragistics.Win.Misc.UltraLabel()
        Me.uceTabellen = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.ugFields = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.udsFields = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.udsFreifelder = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.ugFreifelder = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.cmdCancel = New Infragistics.Win.Misc.UltraButton()
        Me.cmdOK = New Infragistics.Win.Misc.UltraButton()
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel()
        Me.cmdAdd = New Infragistics.Win.Misc.UltraButton()
        Me.cmdAddAll = New Infragistics.Win.Misc.UltraButton()
        Me.cmdDel = New Infragistics.Win.Misc.UltraButton()
        Me.cmdDelAll = New Infragistics.Win.Misc.UltraButton()
        CType(Me.uceTabellen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ugFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udsFields, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udsFreifelder, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ugFreifelder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMandant
        '
        resources.ApplyResources(Appearance1, "Appearance1")
        Appearance1.ForceApplyResources = ""
        Me.lblMandant.Appearance = Appearance1
        resources.ApplyResources(Me.lblMandant, "lblMandant")
        Me.lblMandant.Name = "lblMandant"
        '
        'uceTabellen
        '
        Me.uceTabellen.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        resources.ApplyResources(Me.uceTabellen, "uceTabellen")
        Me.uceTabellen.Name = "uceTabellen"
        Me.uceTabellen.Tag = ""
        '
        'ugFields
        '
        Me.ugFields.DataMember = Nothing
        Me.ugFields.DataSource = Me.udsFields
        Appearance2.BackColor = System.Drawing.Color.White
        Me.ugFields.DisplayLayout.Appearance = Appearance2
        Me.ugFields.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        UltraGridColumn9.Header.VisiblePosition = 0
        UltraGridColumn9.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None
        UltraGridColumn9.RowLayoutColumnInfo.OriginX = 0
        UltraGridColumn9.RowLayoutColumnInfo.OriginY = 0
        UltraGridColumn9.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        UltraGridColumn9.RowLayoutColumnInfo.SpanX = 2
        UltraGridColumn9.RowLayoutColumnInfo.SpanY = 1
        UltraGridColumn10.Header.VisiblePosition = 1
        UltraGridColumn10.Hidden = True
        UltraGridBand3.Columns.AddRange(New Object() {UltraGridColumn9, UltraGridColumn10})
        UltraGridBand3.Override.CellPadding = 0
        UltraGridBand3.Override.DefaultRowHeight = 18
        UltraGridBand3.Override.MinRowHeight = 18
        UltraGridBand3.Override.SummaryFooterCaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        UltraGridBand3.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.ColumnLayout
        resources.ApplyResources(UltraGridBand3, "UltraGridBand1")
        Me.ugFields.DisplayLayout.BandsSerializer.Add(UltraGridBand3)
        Me.ugFields.DisplayLayout.MaxRowScrollRegions = 1
        Me.ugFields.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.ugFields.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugFields.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.ugFields.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugFields.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugFields.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Appearance11.BackColor = System.Drawing.Color.Transparent
        Me.ugFields.DisplayLayout.Override.CardAreaAppearance = Appearance11
        Me.ugFields.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.ugFields.DisplayLayout.Override.CellPadding = 3
        Me.ugFields.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        Me.ugFields.DisplayLayout.Override.FixedRowStyle = Infragistics.Win.UltraWinGrid.FixedRowStyle.Bottom
        resources.ApplyResources(Appearance12, "Appearance4")
        Appearance12.ForceApplyResources = ""
        Me.ugFields.DisplayLayout.Override.HeaderAppearance = Appearance12
        Me.ugFields.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance13.BorderColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Appearance13, "Appearance5")
        Appearance13.ForceApplyResources = ""
        Me.ugFields.DisplayLayout.Override.RowAppearance = Appearance13
        Me.ugFields.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugFields.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Appearance14.BackColor = System.Drawing.Color.LightSteelBlue
        Appearance14.BorderColor = System.Drawing.Color.Black
        Appearance14.ForeColor = System.Drawing.Color.Black
        Me.ugFields.DisplayLayout.Override.SelectedRowAppearance = Appearance14
        Me.ugFields.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugFields.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugFields.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        Me.ugFields.DisplayLayout.Override.SummaryDisplayArea = Infragistics.Win.UltraWinGrid.SummaryDisplayAreas.InGroupByRows
        Appearance15.BackColor = System.Drawing.Color.LightGray
        Me.ugFields.DisplayLayout.Override.SummaryFooterAppearance = Appearance15
        Appearance16.BackColor = System.Drawing.Color.LightGray
        Appearance16.FontData.BoldAsString = resources.GetString("resource.BoldAsString")
        Appearance16.ForeColor = System.Drawing.Color.Black
        Me.ugFields.DisplayLayout.Override.SummaryValueAppearance = Appearance16
        Me.ugFields.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.None
        Me.ugFields.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.ugFields.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugFields.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl
        Me.ugFields.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        resources.ApplyResources(Me.ugFields, "ugFields")
        Me.ugFields.Name = "ugFields"
        '
        'udsFields
        '
        Me.udsFields.Band.Columns.AddRange(New Object() {UltraDataColumn1, UltraDataColumn2})
        '
        'udsFreifelder
        '
        UltraDataColumn3.ReadOnly = Infragistics.Win.DefaultableBoolean.[True]
        UltraDataColumn4.ReadOnly = Infragistics.Win.DefaultableBoolean.[True]
        Me.udsFreifelder.Band.Columns.AddRange(New Object() {UltraDataColumn3, UltraDataColumn4, UltraDataColumn5})
        '
        'ugFreifelder
        '
        Me.ugFreifelder.DataMember = Nothing
        Me.ugFreifelder.DataSource = Me.udsFreifelder
        Appearance17.BackColor = System.Drawing.SystemColors.Window
        Appearance17.BorderColor = System.Drawing.Color.DarkGray
        resources.ApplyResources(Appearance17, "Appearance9")
        Appearance17.ForceApplyResources = ""
        Me.ugFreifelder.DisplayLayout.Appearance = Appearance17
        Me.ugFreifelder.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn
        UltraGridColumn11.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        Appearance18.BackColor = System.Drawing.SystemColors.Control
        UltraGridColumn11.CellAppearance = Appearance18
        UltraGridColumn11.Header.VisiblePosition = 0
        UltraGridColumn11.Width = 150
        UltraGridColumn12.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled
        Appearance19.BackColor = System.Drawing.SystemColors.Control
        UltraGridColumn12.CellAppearance = Appearance19
        UltraGridColumn12.Header.VisiblePosition = 1
        UltraGridColumn12.Width = 175
        UltraGridColumn13.Header.VisiblePosition = 2
        UltraGridBand4.Columns.AddRange(New Object() {UltraGridColumn11, UltraGridColumn12, UltraGridColumn13})
        resources.ApplyResources(UltraGridBand4, "UltraGridBand2")
        Me.ugFreifelder.DisplayLayout.BandsSerializer.Add(UltraGridBand4)
        Me.ugFreifelder.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Raised
        Me.ugFreifelder.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance20.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance20.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance20.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance20.BorderColor = System.Drawing.SystemColors.Window
        Me.ugFreifelder.DisplayLayout.GroupByBox.Appearance = Appearance20
        Appearance21.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugFreifelder.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance21
        Me.ugFreifelder.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Raised
        Me.ugFreifelder.DisplayLayout.GroupByBox.Prompt = resources.GetString("ugFreifelder.DisplayLayout.GroupByBox.Prompt")
        Appearance22.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance22.BackColor2 = System.Drawing.SystemColors.Control
        Appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.[Vertical]
        Appearance22.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ugFreifelder.DisplayLayout.GroupByBox.PromptAppearance = Appearance22
        Me.ugFreifelder.DisplayLayout.MaxColScrollRegions = 1
        Me.ugFreifelder.DisplayLayout.MaxRowScrollRegions = 1
        Appearance23.BackColor = System.Drawing.SystemColors.Window
        Appearance23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ugFreifelder.DisplayLayout.Override.ActiveCellAppearance = Appearance23
        Appearance24.BackColor = System.Drawing.SystemColors.Highlight
        Appearance24.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.ugFreifelder.DisplayLayout.Override.ActiveRowAppearance = Appearance24
        Me.ugFreifelder.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes
        Me.ugFreifelder.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugFreifelder.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.ugFreifelder.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed
        Me.ugFreifelder.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugFreifelder.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Solid
        Me.ugFreifelder.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance25.BackColor = System.Drawing.SystemColors.Window
        Me.ugFreifelder.DisplayLayout.Override.CardAreaAppearance = Appearance25
        Appearance26.BorderColor = System.Drawing.Color.Silver
        Appearance26.TextTrimming = Infragistics.Win.TextTrimming.Word
        Me.ugFreifelder.DisplayLayout.Override.CellAppearance = Appearance26
        Me.ugFreifelder.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit
        Me.ugFreifelder.DisplayLayout.Override.CellPadding = 0
        Me.ugFreifelder.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        Appearance27.BackColor = System.Drawing.SystemColors.Control
        Appearance27.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance27.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance27.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance27.BorderColor = System.Drawing.SystemColors.Window
        Me.ugFreifelder.DisplayLayout.Override.GroupByRowAppearance = Appearance27
        resources.ApplyResources(Appearance28, "Appearance20")
        Appearance28.ForceApplyResources = ""
        Me.ugFreifelder.DisplayLayout.Override.HeaderAppearance = Appearance28
        Me.ugFreifelder.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.ugFreifelder.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance29.BackColor = System.Drawing.SystemColors.Window
        Appearance29.BorderColor = System.Drawing.Color.Silver
        Me.ugFreifelder.DisplayLayout.Override.RowAppearance = Appearance29
        Me.ugFreifelder.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single
        Me.ugFreifelder.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugFreifelder.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended
        Appearance30.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ugFreifelder.DisplayLayout.Override.TemplateAddRowAppearance = Appearance30
        Me.ugFreifelder.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.ugFreifelder.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.ugFreifelder.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl
        Me.ugFreifelder.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        resources.ApplyResources(Me.ugFreifelder, "ugFreifelder")
        Me.ugFreifelder.Name = "ugFreifelder"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'UltraLabel1
        '
        resources.ApplyResources(Appearance31, "Appearance23")
        Appearance31.ForceApplyResources = ""
        Me.UltraLabel1.Appearance = Appearance31
        resources.ApplyResources(Me.UltraLabel1, "UltraLabel1")
        Me.UltraLabel1.Name = "UltraLabel1"
        '
        'cmdAdd
        '
        resources.ApplyResources(Me.cmdAdd, "cmdAdd")
        Me.cmdAdd.Name = "cmdAdd"
        '
        'cmdAddAll
        '
        resources.ApplyResources(Me.cmdAddAll, "cmdAddAll")
        Me.cmdAddAll.Name = "cmdAddAll"
        '
        'cmdDel
        '
        resources.ApplyResources(Me.cmdDel, "cmdDel")
        Me.cmdDel.Name = "cmdDel"
        '
        'cmdDelAll
        '
        resources.ApplyResources(Me.cmdDelAll, "cmdDelAll")
        Me.cmdDelAll.Name = "cmdDelAll"
        '
        'frmFreifelderBearbeiten
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdDelAll)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.cmdAddAll)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.UltraLabel1)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.ugFreifelder)
        Me.Controls.Add(Me.lblMandant)
        Me.Controls.Add(Me.uceTabellen)
        Me.Controls.Add(Me.ugFields)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFreifelderBearbeiten"
        Me.ShowInTaskbar = False
        CType(Me.uceTabellen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ugFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udsFields, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udsFreifelder, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ugFreifelder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
