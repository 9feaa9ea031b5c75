Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports bravovel.globals.shared.Misc
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' Exercises two console forms against the app and Office Line databases. The first is the
    ''' plugin menu frmPluginMenu, whose tree gets nodes added by the test and is right-clicked
    ''' twice. The second is the picker frmSelectItem, whose list is filled from a query on
    ''' KHKAdressen. Results are read back from APP_Favorites and from the picker's Result.
    ''' </summary>
    Public Class MenuAndPickerTests
        Inherits FormsTest

        ''' <summary>A right click on a menu entry of the plugin tree adds it to the user's favourites, once.</summary>
        <Fact>
        Public Sub PluginMenu_AddsTheRightClickedEntryToTheFavourites()
            Connect()
            ' Removes this user's favourites first, so the rows checked at the end can only come
            ' from this test.
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM APP_Favorites WHERE UserID = " & goUserData.UserID))
            Dim oMenu As New frmPluginMenu(True)
            Dim oTree As UltraTree = oMenu.TreeView
            ' The child's key Basis\Zeiten is what later appears as Path in APP_Favorites.
            oTree.Nodes.Add("Basis", "Grundlagen").Nodes.Add("Basis\Zeiten", "Zeiterfassung")
            oTree.ExpandAll()
            Show(oMenu)
            Dim oLeaf As TreeNode = CType(oTree, TreeView).Nodes(0).Nodes(0)
            ' Two rounds of right click and add; the query at the end still finds one row, with
            ' Rang 1, so the second add makes no duplicate.
            For i = 1 To 2
                ' OnMouseDown is protected, so it is invoked by reflection with a right-button
                ' event two pixels inside the leaf's bounds; the context menu cmsMenue must then
                ' be visible.
                oTree.GetType().GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oTree, {New MouseEventArgs(MouseButtons.Right, 1, oLeaf.Bounds.X + 2, oLeaf.Bounds.Y + 2, 0)})
                Assert.True(oMember(Of ContextMenuStrip)(oMenu, "cmsMenue").Visible)
                oMember(Of ToolStripMenuItem)(oMenu, "cmsiFavAdd").PerformClick()
            Next
            Dim dt As DataTable = goData.oAppData.oGetQueryData("SELECT SectionKey, Path, Rang FROM APP_Favorites WHERE UserID = " & goUserData.UserID)
            Assert.Equal({"frmPluginMenu|Basis\Zeiten|1"}, dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
        End Sub

        ''' <summary>A row of a query picked from the list, with its further fields in the tag.</summary>
        <Fact>
        Public Sub SelectItem_GivesThePickedRowOfItsQuery()
            Connect()
            ' ListField gives the shown text and DataField the returned fields, split by a
            ' semicolon: Adresse fills ItemData and Ort ends up in Tag as Ort:=Bonn;, as asserted
            ' below.
            Dim oPicker As New frmSelectItem With {.DataObject = goData.oOLData, .Query = "SELECT Adresse, Name1, Ort FROM KHKAdressen ORDER BY Name1", .ListField = "Name1", .DataField = "Adresse;Ort"}
            OnDialog("frmSelectItem", Function(f)
                                          Dim oList = oFind(Of ListBox)(f, "lbData")
                                          ' Sorted by Name1, index 1 is the second of the two
                                          ' addresses.
                                          Assert.Equal(2, oList.Items.Count)
                                          oList.SelectedIndex = 1
                                          oFind(Of Button)(f, "btnOk").PerformClick()
                                          Return True
                                      End Function)
            Assert.Equal(DialogResult.OK, oPicker.ShowDialog())
            Assert.Equal("Schmidt Bau GmbH", oPicker.Result.ItemText)
            Assert.Equal(10002, CInt(oPicker.Result.ItemData))
            Assert.Equal("Ort:=Bonn;", oPicker.Result.Tag)
        End Sub

    End Class

End Namespace
