' A dialog where the user chooses, per table, which columns to show as extra fields, and stores
' that choice per user and per class name in APP_Registry. On load, saved entries fill
' udsFreifelder first; then the table list is bound to uceTabellen. Selecting a table fills
' udsFields with that table's columns that are not already chosen. Buttons and double-clicks move
' rows between the two lists, and rows are keyed by table plus field name. Closing without Cancel
' deletes all stored entries for this user and class and writes the current list back.
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc
Imports renralin.framework
Public Class frmFreifelderBearbeiten

    ''' <summary>
    ''' Table names offered in uceTabellen; kept here and bound to the combo only in the Load
    ''' handler.
    ''' </summary>
    Private moTableList As ArrayList
    ''' <summary>
    ''' Used only to read the column lists of the chosen tables; registry reads and writes go
    ''' through goData.oAppData instead.
    ''' </summary>
    Private moData As clsDatabaseConnection
    ''' <summary>
    ''' Value of the Class column that scopes the saved entries, so each calling class keeps its own
    ''' set of fields.
    ''' </summary>
    Private msClassName As String

    Public Sub New(oData As clsDatabaseConnection, ByVal oTables As ArrayList, sClassName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        moData = oData

        moTableList = oTables
        ' With no tables there is nothing to choose from, so the user is warned and the form is
        ' asked to close.
        If moTableList.Count = 0 Then
            MessageBox.Show(("Es wurden keine Tabellen zur Anzeige angegeben!").Translate, ("Freifelder bearbeiten").Translate(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.Close()
        End If

        msClassName = sClassName

        Me.Translate()
    End Sub

    Private Sub uceTabellen_ValueChanged(sender As Object, e As EventArgs) Handles uceTabellen.ValueChanged

        ' Every table change rebuilds the list of available fields for the new table.
        mEinlesenFelder()
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        mAdd()
    End Sub

    Private Sub cmdAddAll_Click(sender As Object, e As EventArgs) Handles cmdAddAll.Click
        mAddAll()
    End Sub

    Private Sub cmdDel_Click(sender As Object, e As EventArgs) Handles cmdDel.Click
        mDel()
    End Sub

    Private Sub cmdDelAll_Click(sender As Object, e As EventArgs) Handles cmdDelAll.Click
        mDelAll()
    End Sub


    Private Sub ugFields_DoubleClickRow(sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles ugFields.DoubleClickRow
        Dim oRow As UltraDataRow

        Dim oNewRow As UltraDataRow

        ' The grid row index addresses the data source row directly, which relies on the grid
        ' showing udsFields rows in the same order.
        oRow = udsFields.Rows(e.Row.Index)

        oNewRow = udsFreifelder.Rows.Add
        oNewRow("Tabelle") = uceTabellen.SelectedItem.DisplayText
        oNewRow("Feldname") = oRow("ItemText")
        ' Nz falls back to the column name when no label is set, e.g. a column Preis with no
        ' Bezeichnung is stored with the label Preis.
        oNewRow("Bezeichnung") = Nz(oRow("Bezeichnung"), oRow("ItemText"))

        udsFields.Rows.RemoveAt(e.Row.Index)
    End Sub

    Private Sub ugFreifelder_DoubleClickRow(sender As Object, e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles ugFreifelder.DoubleClickRow
        Dim oRow As UltraDataRow

        Dim oNewRow As UltraDataRow

        oRow = udsFreifelder.Rows(e.Row.Index)
        ' Only fields of the currently shown table go back into udsFields, because that list holds
        ' just one table's columns. Fields of other tables are simply dropped and reappear when
        ' their table is selected, since mbFindRow no longer finds them.
        If oRow("Tabelle") = uceTabellen.SelectedItem.DisplayText Then

            oNewRow = udsFields.Rows.Add
            oNewRow("ItemText") = oRow("Feldname")
            oNewRow("Bezeichnung") = oRow("Bezeichnung")
        End If

        udsFreifelder.Rows.RemoveAt(e.Row.Index)
    End Sub
#Region "Methoden"
    Private Sub mEinlesenFelder()
        Dim voTable As DataTable
        Dim voColumn As DataColumn
        Dim vsSQL As String
        Dim voNewRow As Infragistics.Win.UltraWinDataSource.UltraDataRow

        ' Cleared first so that switching tables never mixes columns of two tables.
        udsFields.Rows.Clear()
        If Not uceTabellen.SelectedItem Is Nothing Then

            ' Only the column names of the result are used; TOP 1 keeps the returned row data to a
            ' minimum.
            vsSQL = "SELECT TOP 1 * FROM " & uceTabellen.SelectedItem.DisplayText
            voTable = moData.oGetQueryData(vsSQL)
            If Not voTable Is Nothing Then

                For Each voColumn In voTable.Columns
                    ' Columns already chosen for this table are skipped, so a field is never
                    ' offered and chosen at the same time.
                    If Not mbFindRow(uceTabellen.SelectedItem.DisplayText, voColumn.ColumnName) Then
                        voNewRow = udsFields.Rows.Add
                        voNewRow("ItemText") = voColumn.ColumnName
                    End If
                Next
            End If
        End If
    End Sub
    Private Sub mAdd()
        Dim vsRow As UltraGridRow
        Dim voSourceRow As UltraDataRow
        Dim voNewRow As UltraDataRow

        ' Rows are copied first and removed afterwards in one call; DeleteSelectedRows(False)
        ' deletes them without asking the user.
        For Each vsRow In ugFields.Selected.Rows
            voSourceRow = udsFields.Rows(vsRow.Index)

            voNewRow = udsFreifelder.Rows.Add
            voNewRow("Tabelle") = uceTabellen.SelectedItem.DisplayText
            voNewRow("Feldname") = voSourceRow("ItemText")
            voNewRow("Bezeichnung") = Nz(voSourceRow("Bezeichnung"), voSourceRow("ItemText"))
        Next
        ugFields.DeleteSelectedRows(False)
    End Sub
    Private Sub mAddAll()
        Dim voSourceRow As UltraDataRow
        Dim voNewRow As UltraDataRow

        For Each voSourceRow In udsFields.Rows
            voNewRow = udsFreifelder.Rows.Add
            voNewRow("Tabelle") = uceTabellen.SelectedItem.DisplayText
            voNewRow("Feldname") = voSourceRow("ItemText")
            voNewRow("Bezeichnung") = Nz(voSourceRow("Bezeichnung"), voSourceRow("ItemText"))
        Next
        ' After every row has been copied, the source list is emptied in one step.
        udsFields.Rows.Clear()
    End Sub
    Private Sub mDel()
        Dim vsRow As UltraGridRow

        Dim voSourceRow As UltraDataRow

        Dim voNewRow As UltraDataRow
        For Each vsRow In ugFreifelder.Selected.Rows
            voSourceRow = udsFreifelder.Rows(vsRow.Index)
            ' Same rule as the double-click: only fields of the shown table return to udsFields.
            If voSourceRow("Tabelle") = uceTabellen.SelectedItem.DisplayText Then

                voNewRow = udsFields.Rows.Add
                voNewRow("ItemText") = voSourceRow("Feldname")
                voNewRow("Bezeichnung") = voSourceRow("Bezeichnung")
            End If
        Next
        ugFreifelder.DeleteSelectedRows(False)
    End Sub
    Private Sub mDelAll()
        Dim voSourceRow As UltraDataRow
        Dim voNewRow As UltraDataRow

        ' All chosen fields are removed, including those of other tables; only the shown table's
        ' fields are put back into udsFields.
        For Each voSourceRow In udsFreifelder.Rows
            If voSourceRow("Tabelle") = uceTabellen.SelectedItem.DisplayText Then

                voNewRow = udsFields.Rows.Add
                voNewRow("ItemText") = voSourceRow("Feldname")
                voNewRow("Bezeichnung") = voSourceRow("Bezeichnung")
            End If
        Next
        udsFreifelder.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Scans every chosen row and returns True if any row matches both table and field; an empty
    ''' list yields False.
    ''' </summary>
    Private Function mbFindRow(sTable As String, sField As String) As Boolean
        Dim voRow As UltraDataRow


        mbFindRow = False
        For Each voRow In udsFreifelder.Rows
            If voRow("Tabelle") = sTable And voRow("Feldname") = sField Then
                mbFindRow = True
            End If
        Next
    End Function
#End Region
    ''' <summary>
    ''' Rebuilds udsFreifelder from the memo text written by mbSaveData, in the form
    ''' Tabelle:=X;Feldname:=Y. Returns True whenever the query returned a table, even one with no
    ''' rows.
    ''' </summary>
    Private Function mbLoadData() As Boolean
        Dim sSQL As String
        Dim voTbl As DataTable
        Dim vsMemo As String
        Dim voRow As DataRow
        Dim voNewRow As UltraDataRow
        mbLoadData = False

        ' The filter matches the DELETE in mbSaveData, so loading and saving act on the same set
        ' of entries.
        sSQL = "SELECT * FROM APP_Registry "
        sSQL = sSQL & "WHERE UserID = " & goUserData.UserID & " "
        sSQL = sSQL & "AND Station = '*' "
        sSQL = sSQL & "AND RootKey = " & gsSQLString("User") & " "
        sSQL = sSQL & "AND Section LIKE 'Freifeldanzeige\%' "
        sSQL = sSQL & "AND Class = " & gsSQLString(msClassName)
        voTbl = goData.oAppData.oGetQueryData(sSQL)
        If Not voTbl Is Nothing Then
            For Each voRow In voTbl.Rows
                vsMemo = voRow.Item("memo").ToString
                ' Entries lacking either key are skipped; e.g. the memo
                ' Tabelle:=Artikel;Feldname:=Preis yields the table Artikel and the field Preis.
                If gsParamStr("Tabelle", vsMemo, ":=", ";"c, "") <> "" And gsParamStr("Feldname", vsMemo, ":=", ";"c, "") <> "" Then

                    voNewRow = udsFreifelder.Rows.Add
                    voNewRow("Tabelle") = gsParamStr("Tabelle", vsMemo, ":=", ";"c, "")
                    voNewRow("Feldname") = gsParamStr("Feldname", vsMemo, ":=", ";"c, "")
                    ' The label comes from the Value column, or from the field name when that is
                    ' null.
                    voNewRow("Bezeichnung") = Nz(voRow("Value"), gsParamStr("Feldname", vsMemo, ":=", ";"c, ""))
                End If
            Next
            mbLoadData = True
        End If

    End Function
    ''' <summary>
    ''' Replace-all save: the old entries are deleted first so that removed fields do not survive,
    ''' then one entry is written per chosen row. If the delete fails, nothing is written and False
    ''' is returned.
    ''' </summary>
    Private Function mbSaveData() As Boolean
        Dim vsSection As String
        Dim voRow As UltraDataRow
        Dim vsMemo As String
        Dim sSQL As String

        mbSaveData = True
        sSQL = "DELETE FROM APP_Registry "
        sSQL = sSQL & "WHERE UserID = " & goUserData.UserID & " "
        sSQL = sSQL & "AND Station = '*' "
        sSQL = sSQL & "AND RootKey = " & gsSQLString("User") & " "
        sSQL = sSQL & "AND Section LIKE 'Freifeldanzeige\%' "
        sSQL = sSQL & "AND Class = " & gsSQLString(msClassName)
        If goData.oAppData.bExecSQL(sSQL) Then

            For Each voRow In udsFreifelder.Rows
                ' The section path starts with Freifeldanzeige\, so the LIKE filter used for
                ' loading and deleting matches it.
                vsSection = "Freifeldanzeige\" & voRow("Tabelle") & "\" & voRow("Feldname")
                vsMemo = "Tabelle:=" & voRow("Tabelle") & ";Feldname:=" & voRow("Feldname")
                ' A failed write is reported and the result becomes False, but the loop goes on
                ' with the remaining rows.
                If Not gbWriteRegistry(goUserData.UserID, "*", "User", vsSection, msClassName, "Bezeichnung", voRow("Bezeichnung"), vsMemo) Then
                    MessageBox.Show("Fehler beim Speichern der Freifeld-Einstellungen! Feld: " & voRow("Tabelle") & "." & voRow("Feldname"), "Speichern", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    mbSaveData = False
                End If
            Next
        Else
            MessageBox.Show("Fehler beim Speichern der Freifeld-Einstellungen!", "Speichern", MessageBoxButtons.OK, MessageBoxIcon.Error)
            mbSaveData = False
        End If
    End Function

    Private Sub frmFreifelderBearbeiten_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Must run before the table list is bound, because selecting the first table fills
        ' udsFields through mbFindRow, which checks the already loaded fields.
        mbLoadData()
        uceTabellen.DataSource = moTableList

        If uceTabellen.Items.Count > 0 Then
            uceTabellen.SelectedItem = uceTabellen.Items(0)
        End If
    End Sub


    Private Sub frmFreifelderBearbeiten_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Any close other than Cancel saves, and a failed save cancels the close so the dialog
        ' stays open.
        If Me.DialogResult <> Windows.Forms.DialogResult.Cancel Then
            e.Cancel = Not mbSaveData()
        End If
    End Sub
End Class
