Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinEditors
Imports bravovel.globals.win.BRAVOVELInfragistics
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' Tests the pick list of a combo editor backed by the APP_Gruppen rows of one group. The test
    ''' seeds the group Farben with two rows and attaches a clsConsolePickList to a combo on a bare
    ''' form. It then drives frmPickList, opened by the combo's "..." button, with nested
    ''' frmPickListEditItem dialogs for add and edit and a Yes answer for delete. The rows shown in
    ''' the dialog are collected while it is open and compared after it closes, together with the
    ''' table and the reloaded combo.
    ''' </summary>
    Public Class PickListTests
        Inherits FormsTest

        ''' <summary>
        ''' Leaves exactly one selected row, the one whose second cell holds sValue; Single throws
        ''' if no row or several rows match.
        ''' </summary>
        Private Shared Sub Choose(oGrid As DataGridView, sValue As String)
            oGrid.ClearSelection()
            oGrid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = sValue).Selected = True
        End Sub

        ''' <summary>
        ''' The "..." button of a pick list combo opens the group's entries: one added (its item
        ''' follows its value), one edited, one deleted; the combo then lists the group anew.
        ''' </summary>
        <Fact>
        Public Sub PickList_AddsEditsAndDeletesEntriesOfItsGroup()
            Connect()
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM APP_Gruppen WHERE GroupName = 'Farben'"))
            ' Item equals Value in both seeded rows, matching bItemEqualsValue; the tags differ,
            ' so the final table shows the edit keeps tag r.
            Assert.True(goData.oAppData.bExecSQL("INSERT INTO APP_Gruppen (GroupName, Item, Value, Tag) VALUES ('Farben', 'Rot', 'Rot', 'r'), ('Farben', 'Blau', 'Blau', 'b')"))
            Dim oHost As New Form
            Dim oCombo As New UltraComboEditor With {.Width = 200}
            oHost.Controls.Add(oCombo)
            Show(oHost)
            Dim oPickList As New clsConsolePickList(oCombo, "Farben", New clsPickList.PickListParameters With {.bSortByValue = True, .bShowItems = True, .bShowTag = True, .bItemEqualsValue = True})
            ' With bSortByValue the combo lists Blau before Rot, although Rot was inserted first.
            Assert.Equal({"Blau", "Rot"}, oCombo.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText))

            Dim lsRows As New List(Of String)
            OnDialog("frmPickList",
                Function(f)
                    Dim oGrid = oFind(Of DataGridView)(f, "ugList")
                    ' Copied while the dialog is open, since the assertion on it runs only after
                    ' the dialog has closed.
                    lsRows.AddRange(oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)))
                    ' Only Value and Tag are typed; the assertion on txtItem shows that the item
                    ' has followed the value.
                    OnDialog("frmPickListEditItem", Function(d)
                                                        oFind(Of Control)(d, "txtValue").Text = "Grün"
                                                        oFind(Of Control)(d, "txtTag").Text = "g"
                                                        Assert.Equal("Grün", oFind(Of Control)(d, "txtItem").Text)
                                                        oFind(Of Button)(d, "cmdOK").PerformClick()
                                                        Return True
                                                    End Function)
                    oFind(Of Button)(f, "cmdAdd").PerformClick()
                    Choose(oGrid, "Rot")
                    ' Only the value changes, so the row keeps its tag r, as the final query
                    ' shows.
                    OnDialog("frmPickListEditItem", Function(d)
                                                        oFind(Of Control)(d, "txtValue").Text = "Rosa"
                                                        oFind(Of Button)(d, "cmdOK").PerformClick()
                                                        Return True
                                                    End Function)
                    oFind(Of Button)(f, "cmdEdit").PerformClick()
                    ' The edited row keys on its new item, as the table does.
                    Assert.Equal("Rosa", CStr(oGrid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(1).Value) = "Rosa").Cells(0).Value))
                    Choose(oGrid, "Blau")
                    ' Answers the delete question that cmdDel raises.
                    AnswerMessage("Yes")
                    oFind(Of Button)(f, "cmdDel").PerformClick()
                    oFind(Of Button)(f, "cmdOK").PerformClick()
                    Return True
                End Function)
            ' The PickListButton is made visible before the "..." button is searched for among the
            ' combo's controls.
            oCombo.ButtonsRight("PickListButton").Visible = True
            ' This click opens frmPickList, so the handler registered above runs while it is
            ' shown.
            AllControls(oCombo).OfType(Of Button).Single(Function(b) b.Text = "...").PerformClick()

            Assert.Equal({"Blau", "Rot"}, lsRows)
            Dim dt As DataTable = goData.oAppData.oGetQueryData("SELECT Item, Value, Tag FROM APP_Gruppen WHERE GroupName = 'Farben' ORDER BY Value")
            ' Ordered by Value: Grün added with tag g, Rot edited to Rosa keeping r, and Blau
            ' gone.
            Assert.Equal({"Grün|Grün|g", "Rosa|Rosa|r"}, dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
            Assert.Equal({"Grün", "Rosa"}, oCombo.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(i) i.DisplayText))
            Assert.Equal("Grün", oCombo.Text)
        End Sub

    End Class

End Namespace
