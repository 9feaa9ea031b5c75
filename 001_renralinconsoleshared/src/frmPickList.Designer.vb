<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPickList
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents ugList As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents lblMessage As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents cmdDel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdAdd As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdOK As Infragistics.Win.Misc.UltraButton
    Friend WithEvents udsListItems As Infragistics.Win.UltraWinDataSource.UltraDataSource
    Friend WithEvents cmdEdit As Infragistics.Win.Misc.UltraButton
    Friend WithEvents ContextMenuItems As System.Windows.Forms.ContextMenu
    Friend WithEvents mniEditItem As System.Windows.Forms.MenuItem
    Friend WithEvents mniDelItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniAktualisieren As System.Windows.Forms.MenuItem
    Friend WithEvents lblGruppe As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents uceGruppen As Infragistics.Win.UltraWinEditors.UltraComboEditor

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1)
        Dim ItemData As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ItemData")
        Dim ItemText As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ItemText")
        Dim ItemTag As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ItemTag")
        Dim Lock As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Lock")
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPickList))
        Dim ItemData1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("ItemData")
        Dim ItemText1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("ItemText")
        Dim ItemTag1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("ItemTag")
        Dim Lock1 As Infragistics.Win.UltraWinDataSource.UltraDataColumn = New Infragistics.Win.UltraWinDataSource.UltraDataColumn("Lock")
        Me.ugList = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.ContextMenuItems = New System.Windows.Forms.ContextMenu
        Me.mniEditItem = New System.Windows.Forms.MenuItem
        Me.mniDelItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mniAktualisieren = New System.Windows.Forms.MenuItem
        Me.udsListItems = New Infragistics.Win.UltraWinDataSource.UltraDataSource(Me.components)
        Me.lblMessage = New Infragistics.Win.Misc.UltraLabel
        Me.cmdDel = New Infragistics.Win.Misc.UltraButton
        Me.cmdAdd = New Infragistics.Win.Misc.UltraButton
        Me.cmdOK = New Infragistics.Win.Misc.UltraButton
        Me.cmdEdit = New Infragistics.Win.Misc.UltraButton
        Me.lblGruppe = New Infragistics.Win.Misc.UltraLabel
        Me.uceGruppen = New Infragistics.Win.UltraWinEditors.UltraComboEditor
        CType(Me.ugList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udsListItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uceGruppen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ugList
        '
        Me.ugList.ContextMenu = Me.ContextMenuItems
        Me.ugList.DataMember = Nothing
        Me.ugList.DataSource = Me.udsListItems
        Appearance1.BackColor = System.Drawing.Color.White
        Me.ugList.DisplayLayout.Appearance = Appearance1
        Me.ugList.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        ItemData.Header.VisiblePosition = 0
        ItemData.Hidden = True
        ItemText.Header.VisiblePosition = 1
        ItemText.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None
        ItemText.RowLayoutColumnInfo.OriginX = 0
        ItemText.RowLayoutColumnInfo.OriginY = 0
        ItemText.RowLayoutColumnInfo.PreferredCellSize = New System.Drawing.Size(0, 20)
        ItemText.RowLayoutColumnInfo.SpanX = 2
        ItemText.RowLayoutColumnInfo.SpanY = 1
        ItemTag.Header.VisiblePosition = 2
        ItemTag.Hidden = True
        Lock.Header.VisiblePosition = 3
        Lock.Hidden = True
        UltraGridBand1.Columns.AddRange(New Object() {ItemData, ItemText, ItemTag, Lock})
        UltraGridBand1.Override.CellPadding = 0
        UltraGridBand1.Override.DefaultRowHeight = 18
        UltraGridBand1.Override.MinRowHeight = 18
        UltraGridBand1.Override.SummaryFooterCaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        UltraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.ColumnLayout
        resources.ApplyResources(UltraGridBand1, "UltraGridBand1")
        Me.ugList.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.ugList.DisplayLayout.MaxRowScrollRegions = 1
        Me.ugList.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No
        Me.ugList.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed
        Me.ugList.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None
        Me.ugList.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugList.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugList.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None
        Appearance2.BackColor = System.Drawing.Color.Transparent
        Me.ugList.DisplayLayout.Override.CardAreaAppearance = Appearance2
        Me.ugList.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.ugList.DisplayLayout.Override.CellPadding = 3
        Me.ugList.DisplayLayout.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand
        Me.ugList.DisplayLayout.Override.FixedRowStyle = Infragistics.Win.UltraWinGrid.FixedRowStyle.Bottom
        resources.ApplyResources(Appearance3, "Appearance3")
        Appearance3.ForceApplyResources = ""
        Me.ugList.DisplayLayout.Override.HeaderAppearance = Appearance3
        Me.ugList.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance4.BorderColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Appearance4, "Appearance4")
        Appearance4.ForceApplyResources = ""
        Me.ugList.DisplayLayout.Override.RowAppearance = Appearance4
        Me.ugList.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.ugList.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed
        Appearance5.BackColor = System.Drawing.Color.LightSteelBlue
        Appearance5.BorderColor = System.Drawing.Color.Black
        Appearance5.ForeColor = System.Drawing.Color.Black
        Me.ugList.DisplayLayout.Override.SelectedRowAppearance = Appearance5
        Me.ugList.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugList.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.ugList.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.[Single]
        Me.ugList.DisplayLayout.Override.SummaryDisplayArea = Infragistics.Win.UltraWinGrid.SummaryDisplayAreas.InGroupByRows
        Appearance6.BackColor = System.Drawing.Color.LightGray
        Me.ugList.DisplayLayout.Override.SummaryFooterAppearance = Appearance6
        Appearance7.BackColor = System.Drawing.Color.LightGray
        Appearance7.FontData.BoldAsString = resources.GetString("resource.BoldAsString")
        Appearance7.ForeColor = System.Drawing.Color.Black
        Me.ugList.DisplayLayout.Override.SummaryValueAppearance = Appearance7
        Me.ugList.DisplayLayout.RowConnectorStyle = Infragistics.Win.UltraWinGrid.RowConnectorStyle.None
        Me.ugList.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem
        Me.ugList.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Deferred
        Me.ugList.DisplayLayout.TabNavigation = Infragistics.Win.UltraWinGrid.TabNavigation.NextControl
        Me.ugList.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand
        resources.ApplyResources(Me.ugList, "ugList")
        Me.ugList.Name = "ugList"
        '
        'ContextMenuItems
        '
        Me.ContextMenuItems.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniEditItem, Me.mniDelItem, Me.MenuItem1, Me.mniAktualisieren})
        '
        'mniEditItem
        '
        Me.mniEditItem.Index = 0
        resources.ApplyResources(Me.mniEditItem, "mniEditItem")
        '
        'mniDelItem
        '
        Me.mniDelItem.Index = 1
        resources.ApplyResources(Me.mniDelItem, "mniDelItem")
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'mniAktualisieren
        '
        Me.mniAktualisieren.Index = 3
        resources.ApplyResources(Me.mniAktualisieren, "mniAktualisieren")
        '
        'udsListItems
        '
        ItemData1.DataType = GetType(Object)
        Lock1.DataType = GetType(Short)
        Me.udsListItems.Band.Columns.AddRange(New Object() {ItemData1, ItemText1, ItemTag1, Lock1})
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        '
        'cmdDel
        '
        resources.ApplyResources(Me.cmdDel, "cmdDel")
        Me.cmdDel.Name = "cmdDel"
        '
        'cmdAdd
        '
        resources.ApplyResources(Me.cmdAdd, "cmdAdd")
        Me.cmdAdd.Name = "cmdAdd"
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdEdit
        '
        resources.ApplyResources(Me.cmdEdit, "cmdEdit")
        Me.cmdEdit.Name = "cmdEdit"
        '
        'lblGruppe
        '
        resources.ApplyResources(Me.lblGruppe, "lblGruppe")
        Me.lblGruppe.Name = "lblGruppe"
        '
        'uceGruppen
        '
        Me.uceGruppen.DropDownStyle = Infragistics.Win.DropDownStyle.DropDown
        resources.ApplyResources(Me.uceGruppen, "uceGruppen")
        Me.uceGruppen.Name = "uceGruppen"
        '
        'frmPickList
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.uceGruppen)
        Me.Controls.Add(Me.lblGruppe)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.ugList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmPickList"
        Me.ShowInTaskbar = False
        CType(Me.ugList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udsListItems, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uceGruppen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
