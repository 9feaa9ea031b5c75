Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' Drives the free field form frmFreifelder against live Office Line tables. Each test clears
    ''' the stored free field display in APP_Registry and sets a known value in one record. It then
    ''' shows the form for that record through gUpdate and acts on the grid ugFreifelder. The first
    ''' test adds a field through the manage dialog, edits and saves it, then calls the cell update
    ''' check of clsEditableGridFields directly. The second test registers the field up front and
    ''' saves a checkbox click. Saved values are read back from the database rather than from the
    ''' grid.
    ''' </summary>
    Public Class FreifelderTests
        Inherits FormsTest

        ''' <summary>
        ''' A free field of an article chosen in the manage dialog, shown with its value, changed
        ''' and saved to the Office Line database.
        ''' </summary>
        <Fact>
        Public Sub Freifelder_ChoosesShowsAndSavesTheFreeFieldsOfARecord()
            Connect()
            ' No ESCAPE clause is given, so the backslash is literal and only sections under
            ' Freifeldanzeige\ are removed; with no stored choice the grid starts empty, as
            ' asserted below.
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM APP_Registry WHERE Section LIKE 'Freifeldanzeige\%'"))
            ' A known value for the later check against the grid cell Wert.
            Assert.True(goData.oOLData.bExecSQL("UPDATE KHKArtikel SET USER_Gewicht = 0.0125 WHERE Artikelnummer = 'A-100'"))
            Dim oForm As New frmFreifelder(goData.oOLData, New ArrayList From {"KHKArtikel"}, "Artikel")
            Show(oForm)
            oForm.gUpdate("KHKArtikel:=Mandant = 1 AND Artikelnummer = 'A-100';Mandant:=1")
            Dim oGrid = oFind(Of UltraGrid)(oForm, "ugFreifelder")
            Assert.Equal(0, oGrid.Rows.Count)

            ' Registered before the menu click that opens the manage dialog; the handler selects
            ' only the USER_Gewicht row of the field list, adds it and confirms.
            OnDialog("frmFreifelderBearbeiten", Function(d)
                                                    Dim oFields = oFind(Of DataGridView)(d, "ugFields")
                                                    oFields.ClearSelection()
                                                    oFields.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells(0).Value) = "USER_Gewicht").Selected = True
                                                    oFind(Of Button)(d, "cmdAdd").PerformClick()
                                                    Assert.Equal(3, oMember(Of Infragistics.Win.UltraWinDataSource.UltraDataSource)(d, "udsFields").Rows.Count)
                                                    oFind(Of Button)(d, "cmdOK").PerformClick()
                                                    Return True
                                                End Function)
            ' tsmiVerwalten is a component and not a control, so Controls.Find cannot reach it and
            ' oMember reads it by reflection.
            oMember(Of ToolStripMenuItem)(oForm, "tsmiVerwalten").PerformClick()
            Assert.Equal(1, oGrid.Rows.Count)
            Assert.Equal("USER_Gewicht", oGrid.Rows(0).Cells("Bezeichnung").Value)
            Assert.Equal(0.0125D, CDec(oGrid.Rows(0).Cells("Wert").Value))

            ' Editing the value enables Save; after the click the new value is read from
            ' KHKArtikel and Save is disabled again.
            oGrid.Rows(0).Cells("Wert").Value = 0.5D
            Assert.True(oFind(Of Button)(oForm, "cmdSave").Enabled)
            oFind(Of Button)(oForm, "cmdSave").PerformClick()
            Assert.Equal(0.5D, CDec(goData.oOLData.oLookup("USER_Gewicht", "KHKArtikel", "Artikelnummer = 'A-100'")))
            Assert.False(oFind(Of Button)(oForm, "cmdSave").Enabled)

            ' A free combo on an Integer field refuses a typed number beyond the Integer range.
            Dim oData As clsEditableGridFieldData = oGrid.Rows(0).Cells("Entity").Value
            ' The row's field data are changed in place, and the check runs on a new
            ' clsEditableGridFields with a hand-made event, so no real grid edit happens;
            ' 3000000000 exceeds the Integer maximum of 2147483647.
            oData.iType = 4
            oData.iComboBoxMode = 1
            Dim oUpdate As New BeforeCellUpdateEventArgs(oGrid.Rows(0).Cells("Wert"), "3000000000")
            Dim sMessage As String = ""
            ' Cancel is set on the event and the refusal text comes back through sMessage.
            Call New clsEditableGridFields().BeforeCellUpdate(oUpdate, sMessage)
            Assert.True(oUpdate.Cancel)
            Assert.Equal("3000000000 ist keine ganze Zahl!", sMessage)
        End Sub

        ''' <summary>A yes/no free field stored as 0 is unchecked: a click checks it and saves -1.</summary>
        <Fact>
        Public Sub Freifelder_AYesNoFieldStoredAsZeroIsCheckedByAClick()
            Connect()
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM APP_Registry WHERE Section LIKE 'Freifeldanzeige\%'"))
            ' The display entries are written directly here, instead of through the manage dialog
            ' as in the test above.
            Assert.True(gbWriteRegistry("System", "OLViewer\BDF\USER_Stammkunde", "Freifeld", "Anzeigen", "-1"))
            Assert.True(gbWriteRegistry(1, "*", "User", "Freifeldanzeige\KHKAdressen\USER_Stammkunde", "Adresse", "Bezeichnung", "USER_Stammkunde", "Tabelle:=KHKAdressen;Feldname:=USER_Stammkunde"))
            Assert.True(goData.oOLData.bExecSQL("UPDATE KHKAdressen SET USER_Stammkunde = 0 WHERE Adresse = 10002"))
            Dim oForm As New frmFreifelder(goData.oOLData, New ArrayList From {"KHKAdressen"}, "Adresse")
            Show(oForm)
            oForm.gUpdate("KHKAdressen:=Mandant = 1 AND Adresse = 10002;Mandant:=1")
            ' Lets pending window messages run before the grid is read.
            Application.DoEvents()
            Dim oGrid = oFind(Of UltraGrid)(oForm, "ugFreifelder")
            oGrid.CurrentCell = oGrid(oGrid.Columns("Wert").Index, 0)
            ' OnCellContentClick is protected, so it is invoked by reflection as a click on the
            ' Wert cell made current above; EndEdit then commits the edit before Save.
            oGrid.GetType().GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid, {New DataGridViewCellEventArgs(oGrid.CurrentCell.ColumnIndex, 0)})
            oGrid.EndEdit()
            oFind(Of Button)(oForm, "cmdSave").PerformClick()
            Assert.Equal(-1, CInt(goData.oOLData.oLookup("USER_Stammkunde", "KHKAdressen", "Adresse = 10002")))
        End Sub

    End Class

End Namespace
