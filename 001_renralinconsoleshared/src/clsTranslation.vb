' Supplies a switchable resource manager type for translation and a picklist that fills an
' Infragistics combo from the APP_Gruppen table. clsResourceManagerProvider keeps one shared
' manager type and creates an instance only while a marker file sits in the startup folder. On its
' editor button, clsConsolePickList opens frmPickList to edit the group. It then reloads the items
' and selects the newest one if the dialog changed anything.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports bravovel.globals.win.BRAVOVELInfragistics
Imports renralin.framework
Imports System.Xml.Serialization
Imports System.IO
Imports bravovel.globals.shared
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc

Public Class clsResourceManagerProvider

  Private Shared oManagerType As Type = GetType(ComponentResourceManager)

  Public Shared Property ResourceManagerType() As Type
    Get
      Return oManagerType
    End Get
    Set(ByVal Value As Type)
      ' Accepts ComponentResourceManager itself or any subclass of it; any other type throws, and
      ' the stored type stays as it was.
      If Value.FullName = "System.ComponentModel.ComponentResourceManager" _
            Or Value.IsSubclassOf(GetType(ComponentResourceManager)) Then
        oManagerType = Value
      Else
        Throw New Exception()
      End If
    End Set
  End Property

  ''' <summary>
  ''' oResult is assigned only when activatetranslation.txt exists in the startup folder; otherwise
  ''' the caller's value is left untouched. The stored type is constructed with oType as its
  ''' constructor argument.
  ''' </summary>
  Public Shared Sub GetResourceManager(ByVal oType As Type, ByRef oResult As ComponentResourceManager)
    If System.IO.File.Exists(Path.Combine(Application.StartupPath, "activatetranslation.txt")) Then
      oResult = System.Activator.CreateInstance(oManagerType, oType)
    End If
  End Sub

End Class


Public Class clsConsolePickList

  'NEU
  Inherits clsPickList

  Private mbClosing As New Boolean

  Public Sub New()
    MyBase.new()
  End Sub
  Public Sub New(oCombo As UltraComboEditor)
    MyBase.New(oCombo)
  End Sub
  Public Sub New(oCombo As UltraComboEditor, sGroup As String)
    MyBase.New(oCombo, sGroup)
  End Sub
  Public Sub New(oCombo As UltraComboEditor, sGroup As String, oParameters As clsPickList.PickListParameters)
    MyBase.New(oCombo, sGroup, oParameters)
  End Sub

  Protected Overrides Sub LoadPickList()
    ' Needs a combo and a non-blank group; otherwise the existing items are left as they are.
    If (moCombo IsNot Nothing) And Trim(msGroup) <> "" Then

      moCombo.BeginUpdate()
      moCombo.Items.Clear()

      If moParameters.bAddAllItem Then
        Dim oNew As New Infragistics.Win.ValueListItem
        oNew.DisplayText = moParameters.sAllItemText
        oNew.DataValue = moParameters.oAllItemValue
        moCombo.Items.Add(oNew)
      End If

      ' Rows come ordered by Value or by Tag. Value becomes the display text, Item the stored
      ' value, and Tag the item tag.
      Dim sSql = "SELECT * FROM APP_Gruppen "
      sSql &= "WHERE GroupName = " & gsSQLString(msGroup) & " "
      If moParameters.bSortByValue Then
        sSql &= "ORDER BY Value"
      Else
        sSql &= "ORDER BY Tag"
      End If
      Dim dt As DataTable = goData.oAppData.oGetQueryData(sSql)
      If (dt IsNot Nothing) Then
        For Each dRow As DataRow In dt.Rows
          Dim oNew As New Infragistics.Win.ValueListItem
          oNew.DisplayText = dRow.Item("Value").ToString()
          oNew.DataValue = dRow.Item("Item")
          oNew.Tag = Nz(dRow.Item("Tag"), Nothing)
          moCombo.Items.Add(oNew)
        Next
      End If

      moCombo.EndUpdate()

    End If
  End Sub


  Protected Overrides Sub PickListCombo_EditorButtonClick(sender As Object, e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs)
    If e.Button.Key = "PickListButton" Then
      'Neu: sender und Call Orginal
      Dim oCombo As UltraComboEditor = DirectCast(sender, Infragistics.Win.UltraWinEditors.UltraComboEditor)

      Dim oPickList = New frmPickList(False)
      oPickList.Group = msGroup
      oPickList.SortByValue = moParameters.bSortByValue
      oPickList.ItemEqualsValue = moParameters.bItemEqualsValue
      oPickList.ShowItem = moParameters.bShowItems
      oPickList.ShowTag = moParameters.bShowTag
      oPickList.ItemLength = moParameters.iItemLength
      oPickList.ValueLength = moParameters.iValueLength
      oPickList.Caption = "Gruppe bearbeiten: " & msGroup
      oPickList.Message = "Bitte geben Sie neue Gruppenelemente ein, oder löschen Sie nicht mehr benötigte.".Translate()
      ' mbClosing alternates on each click. A click with it False shows the dialog and sets it
      ' True; the next click only resets it to False without showing the dialog.
      If Not mbClosing Then
        oPickList.ShowDialog()
        mbClosing = True

        If oPickList.Modified Then
          LoadPickList()

          If e.Button.Tag IsNot Nothing Then
            LoadPickList()
          End If

          If oPickList.NewestItem <> "" Then gbSelectItem(oCombo, oPickList.NewestItem)
        End If
      Else
        mbClosing = False
      End If
      oPickList.Dispose()

    End If
  End Sub

End Class
