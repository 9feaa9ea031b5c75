' Shows one record's configurable extra fields in an editable grid and writes changed values back
' to the database. A caller passes a clause string through gUpdate, and mEinlesenDaten reads the
' field definitions from APP_Registry, checks that each column exists, fetches its current value
' and stores it twice, as Wert and as OriginalValue. Every dirty check in the form compares those
' two columns, and that comparison drives the bold labels, the button states, the confirmation
' prompts and the set of fields cmdSave writes. Saving groups changed fields by entity class into
' one UPDATE per table, all inside a single transaction, with WHERE criteria taken from the stored
' clause.
Imports System.IO
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports renralin.console.plugins.[interface]
Imports bravovel.globals.[shared]
Imports bravovel.globals.win
Imports bravovel.globals.[shared].Database.mdlGlobalDatabase
Imports bravovel.globals.[shared].Log.mdlGlobal
Imports bravovel.globals.[shared].Misc.GlobalMisc
Imports renralin.framework.mdlGlobalFramework
Imports bravovel.globals.win.Misc

Imports System.Transactions


Public Class frmFreifelder
    ''' <summary>
    ''' Passed on unchanged to the field management dialog.
    ''' </summary>
    Private moTableList As ArrayList
    ''' <summary>
    ''' Which object this is decides what happens: loading rows, reading field metadata and filling
    ''' group lists run only when it is the very same object as goData.oOLData. The save transaction
    ''' is also started on this connection.
    ''' </summary>
    Private moData As bravovel.globals.[shared].Database.clsDatabaseConnection
    Private msClassName As String
    ''' <summary>
    ''' Holds the clause of the last completed load. Refresh, cancel and the management dialog reuse
    ''' it, and cmdSave reads the per-table WHERE criteria from it.
    ''' </summary>
    Private msClause As String
    ''' <summary>
    ''' Declared WithEvents so its LoadListByGroup event reaches the handler further down.
    ''' </summary>
    Private WithEvents moEditableGridFields As clsEditableGridFields


    Public Sub New(oData As bravovel.globals.[shared].Database.clsDatabaseConnection, oTables As ArrayList, sClassName As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        moData = oData
        moTableList = oTables
        msClassName = sClassName
        msClause = ""
        moEditableGridFields = New clsEditableGridFields
        Translate(Me)
    End Sub
    Private Sub frmFreifelder_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each row keeps its field metadata object in the Entity column, so the column type is set
        ' here before any rows are added.
        udsFreifelder.Band.Columns("Entity").DataType = GetType(clsEditableGridFieldData)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid for one record. The clause is a "key:=value;" string that carries an
    ''' optional Mandant plus one WHERE criterion per table, keyed by table name.
    ''' </summary>
    Private Sub mEinlesenDaten(sClause As String)
        Dim sSQL As String
        Dim sFilterSQL As String
        Dim oTable As DataTable
        Dim oRow As DataRow
        Dim oNewRow As UltraDataRow
        Dim oValue As Object
        Dim bAppend As Boolean
        Dim sData As String
        Dim sTable As String
        Dim sField As String
        Dim iMandant As Integer

        iMandant = 0

        ' Clearing the rows drops any unsaved edits. Freshly loaded rows have Wert equal to
        ' OriginalValue, so both buttons start disabled.
        udsFreifelder.Rows.Clear()
        cmdCancel.Enabled = False
        cmdSave.Enabled = False

        ' An empty clause leaves the grid empty and forgets the previous clause.
        If sClause <> "" Then
            ' Selects the current user's field definitions for this class: station '*', root key
            ' User, and sections under Freifeldanzeige\. Memo holds the parameters and Value holds
            ' the label.
            sSQL = "SELECT * FROM APP_Registry "

            sSQL &= "WHERE UserID = " & goUserData.UserID & " "
            sSQL &= "AND Station = '*' "
            sSQL &= "AND RootKey = " & gsSQLString("User") & " "
            sSQL &= "AND Section LIKE 'Freifeldanzeige\%' "
            sSQL &= "AND Class = " & gsSQLString(msClassName)

            oTable = goData.oAppData.oGetQueryData(sSQL)

            If (oTable IsNot Nothing) Then
                'Felder und Spalten abrufen
                For Each oRow In oTable.Rows
                    sData = oRow("Memo").ToString()
                    ' For example, a Memo of "Tabelle:=KHKArtikel;Feldname:=USER_Farbe;" gives
                    ' sTable KHKArtikel and sField USER_Farbe.
                    sTable = gsParamStr("Tabelle", sData, ":=", ";", "")
                    sField = gsParamStr("Feldname", sData, ":=", ";", "")

                    If moData Is goData.oOLData Then
                        ' Falls back to "0" when the clause carries no Mandant. The result is
                        ' later handed to moGetFieldData for group lists.
                        iMandant = Nz(gsParamStr("Mandant", sClause, ":=", ";", ""), "0").ToString

                        If sData <> "" Then
                            Try
                                ' Looks up the column in the system catalog (user tables only), so
                                ' a definition whose table or column no longer exists returns
                                ' nothing and the field is skipped.
                                sSQL = "SELECT syscolumns.name FROM sysobjects "
                                sSQL &= "INNER JOIN syscolumns ON sysobjects.id = syscolumns.id "
                                sSQL &= "WHERE (sysobjects.type = 'U') "
                                sSQL &= "AND (sysobjects.name = N" & gsSQLString(sTable) & ") "
                                sSQL &= "AND (syscolumns.name = N" & gsSQLString(sField) & ")"
                                bAppend = CStr(Nz(moData.oExecScalar(sSQL, ""), "")) <> ""

                                ' USER_ fields on KHKAdressen need one more condition. A System
                                ' registry entry under OLViewer\BDF\<field> with the true value
                                ' must also exist, or the field is hidden.
                                If bAppend And UCase(sField).StartsWith("USER_") Then
                                    'User Feld nur Anfügen, wenn es nicht deaktiviert ist
                                    If LCase(sTable) = "khkadressen" Then
                                        sFilterSQL = "Value = " & gsSQLString(gnBoolToInt(True)) & " "
                                        sFilterSQL &= "AND UserID = 0 "
                                        sFilterSQL &= "AND Station = '*' "
                                        sFilterSQL &= "AND RootKey = " & gsSQLString("System") & " "
                                        sFilterSQL &= "AND [Section] = 'OLViewer\BDF\" & Replace(sField, "'", "''") & "'"

                                        bAppend = Nz(goData.oAppData.oLookup("Value", "APP_Registry", sFilterSQL, ""), "") <> ""
                                    End If
                                End If

                                If bAppend Then
                                    ' Reads the current value using this table's criterion from
                                    ' the clause as the WHERE condition.
                                    oValue = goData.oOLData.oLookup(sField, sTable, gsParamStr(sTable, sClause, ":=", ";", ""), "")

                                    'Einlesen
                                    oNewRow = udsFreifelder.Rows.Add()
                                    oNewRow("Key") = oRow("Memo").ToString()
                                    oNewRow("Bezeichnung") = oRow("Value").ToString()
                                    oNewRow("Wert") = oValue
                                    oNewRow("OriginalValue") = oValue
                                    oNewRow("Entity") = moGetFieldData(sData, iMandant)
                                End If
                            Catch ex As Exception

                            End Try

                        End If
                    Else
                    End If
                Next

                ' Stored only after the registry query returned a table, so a failed query keeps
                ' the old clause.
                msClause = sClause
            End If
        Else
            msClause = ""
        End If
    End Sub
    ''' <summary>
    ''' Builds the editing metadata for one field from USysClassFields, keyed by the class name
    ''' derived from the table. It returns Nothing for non-USER_ fields, when no metadata row
    ''' matches, or when moData is not goData.oOLData.
    ''' </summary>
    Private Function moGetFieldData(sKey As String, iMandant As Integer) As clsEditableGridFieldData
        Dim oResult As clsEditableGridFieldData = Nothing
        Dim sTable As String
        Dim sClass As String
        Dim sField As String
        Dim sSQL As String
        Dim oTable As DataTable
        Dim oRow As DataRow

        If (sKey <> "") Then
            If moData Is goData.oOLData Then
                sTable = gsParamStr("Tabelle", sKey, ":=", ";", "")
                sClass = ""

                'Class ermitteln
                Select Case LCase(sTable)
                    Case "khkadressen"
                        sClass = "Adresse"
                    Case "khkkontokorrent"
                        sClass = "Kontokorrent"
                    Case "khkansprechpartner"
                        sClass = "Ansprechpartner"
                    Case "khkartikel"
                        sClass = "Artikel"
                End Select

                sField = gsParamStr("Feldname", sKey, ":=", ";", "")

                If UCase(sField).StartsWith("USER_") Then
                    'User Feld nur abrufen, wenn es nicht deaktiviert ist
                    sSQL = "SELECT * FROM USysClassFields "
                    sSQL &= "WHERE Class = " & gsSQLString(sClass)
                    sSQL &= "AND Field = " & gsSQLString(sField)

                    oTable = goData.oOLData.oGetQueryData(sSQL)

                    ' When several metadata rows match, only the first one is used.
                    If (oTable IsNot Nothing) AndAlso oTable.Rows.Count > 0 Then
                        oRow = oTable.Rows(0)
                        oResult = New clsEditableGridFieldData()
                        oResult.sClass = sClass
                        oResult.sField = oRow("Field").ToString()
                        oResult.sDescription = oRow("Description").ToString()
                        oResult.iType = CType(oRow("Type"), Integer)
                        oResult.iSize = CType(oRow("Size"), Integer)
                        ' ReadOnly and ComboBoxLimitToList are stored as integers; any non-zero
                        ' value counts as true.
                        oResult.bReadOnly = CType(oRow("ReadOnly"), Integer) <> 0
                        oResult.iComboBoxMode = CType(oRow("ComboBoxMode"), Integer)
                        oResult.sComboBoxSource = oRow("ComboBoxSource").ToString()
                        oResult.bComboBoxLimitToList = CType(oRow("ComboBoxLimitToList"), Integer) <> 0
                        ' Stores the Mandant in "key:=value" form so the LoadListByGroup handler
                        ' can parse it back out to filter groups.
                        oResult.sParam = "Mandant:=" & iMandant
                    End If
                End If
            Else

            End If

        End If

        Return oResult
    End Function
    ''' <summary>
    ''' Public entry point for callers to load the fields of another record.
    ''' </summary>
    Public Sub gUpdate(sClause As String)
        Call mEinlesenDaten(sClause)
    End Sub

    Private Sub ugFreifelder_InitializeRow(sender As Object, e As InitializeRowEventArgs) Handles ugFreifelder.InitializeRow
        ' Hands cell setup to the helper, naming the metadata column and the value column.
        moEditableGridFields.InitializeGridRow(e, "Entity", "Wert")
    End Sub

    Private Sub ugFreifelder_BeforeCellUpdate(sender As Object, e As BeforeCellUpdateEventArgs) Handles ugFreifelder.BeforeCellUpdate
        Dim sMessage As String = ""

        ' The helper may cancel the edit and fill sMessage, which is then shown as a warning while
        ' the cell keeps its old value.
        moEditableGridFields.BeforeCellUpdate(e, sMessage)

        If e.Cancel = True Then
            MessageBox.Show(sMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Fills a combo list with groups when the helper asks for one. The group type comes from
    ''' USysUserdefinedGroups by field type and combo source, and the groups come from KHKGruppen
    ''' for that type and Mandant.
    ''' </summary>
    Private Sub moEditableGridFields_LoadListByGroup(sender As Object, oListItem As clsEditableGridFieldData, ByRef oValueList As Infragistics.Win.ValueList) Handles moEditableGridFields.LoadListByGroup
        Dim lGroupType As Long
        Dim sSQL As String
        Dim oTable As DataTable
        Dim oRow As DataRow

        If moData Is goData.oOLData Then
            'Liste mit Gruppen laden
            lGroupType = Nz(goData.oOLData.oLookup("ID", "USysUserdefinedGroups", "Type = " & oListItem.iType & " AND Property = " & gsSQLString(oListItem.sComboBoxSource), Nothing), 0)

            If lGroupType > 0 Then
                sSQL = "SELECT * FROM KHKGruppen "
                sSQL &= "WHERE Typ = " & lGroupType & " "
                ' Reads back the Mandant stored in sParam by moGetFieldData, or 0 if it is
                ' missing.
                sSQL &= "AND Mandant = " & Nz(gsParamStr("Mandant", oListItem.sParam, ":=", ";", ""), 0)

                oTable = goData.oOLData.oGetQueryData(sSQL)

                If (oTable IsNot Nothing) Then
                    For Each oRow In oTable.Rows
                        ' The list is created only when a group row arrives. With no rows,
                        ' oValueList stays as the caller passed it.
                        If oValueList Is Nothing Then
                            oValueList = New ValueList()
                        End If
                        oValueList.ValueListItems.Add(oRow("Gruppe").ToString(), oRow("Bezeichnung").ToString())
                    Next
                End If
            End If
        Else
        End If
    End Sub

    Private Sub ugFreifelder_AfterCellUpdate(sender As Object, e As CellEventArgs) Handles ugFreifelder.AfterCellUpdate
        ' The edited row's label turns bold while its value differs from the loaded one and
        ' returns to normal once it matches again.
        If Not e.Cell.Value.Equals(e.Cell.Row.Cells("OriginalValue").Value) Then
            e.Cell.Row.Cells("Bezeichnung").Appearance.FontData.Bold = DefaultableBoolean.True
        Else
            e.Cell.Row.Cells("Bezeichnung").Appearance.FontData.Bold = DefaultableBoolean.Default
        End If

        Dim bDataChanged As Boolean

        ' Scans every row rather than only the edited one, so the buttons stay enabled while any
        ' other row is still changed.
        For Each oRow As UltraGridRow In ugFreifelder.Rows
            If Not oRow.Cells("Wert").Value.Equals(oRow.Cells("OriginalValue").Value) Then
                bDataChanged = True
                Exit For
            End If
        Next

        cmdCancel.Enabled = bDataChanged
        cmdSave.Enabled = bDataChanged
    End Sub
    ''' <summary>
    ''' Opens the context menu on right click. It first activates and selects the row under the
    ''' pointer, which tsmiZuruecksetzen_Click relies on through Selected.Rows(0).
    ''' </summary>
    Private Sub ugFreifelder_MouseDown(sender As Object, e As MouseEventArgs) Handles ugFreifelder.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim oUIElement As Infragistics.Win.UIElement = ugFreifelder.DisplayLayout.UIElement.ElementFromPoint(e.Location)

            If oUIElement Is Nothing Then
                Exit Sub
            End If

            ' GetContext finds the row and column behind the element that was hit. Either one is
            ' Nothing for headers or empty space.
            Dim oRow As UltraGridRow = CType(oUIElement.GetContext(GetType(UltraGridRow)), UltraGridRow)
            Dim oColumn As UltraGridColumn = CType(oUIElement.GetContext(GetType(UltraGridColumn)), UltraGridColumn)

            If Not oRow Is Nothing Then
                oRow.Activated = True
                oRow.Selected = True

                tsmiExcelExport.Enabled = (udsFreifelder.Rows.Count > 0)
                tsmiOpenExcel.Enabled = (udsFreifelder.Rows.Count > 0)
                tsmiPrintExcel.Enabled = (udsFreifelder.Rows.Count > 0)

                ' Reset is offered only when the click lands on the label column, and it is
                ' enabled only if that row has been changed.
                If Not oColumn Is Nothing AndAlso LCase(oColumn.Key) = "bezeichnung" Then
                    tsmiZuruecksetzen.Visible = True
                    Separator1.Visible = True
                    tsmiZuruecksetzen.Enabled = Not oRow.Cells("Wert").Value.Equals(oRow.Cells("OriginalValue").Value)
                Else
                    tsmiZuruecksetzen.Visible = False
                    Separator1.Visible = False
                End If
            Else
                tsmiZuruecksetzen.Visible = False
                Separator1.Visible = False
                tsmiExcelExport.Enabled = (udsFreifelder.Rows.Count > 0)
                tsmiOpenExcel.Enabled = (udsFreifelder.Rows.Count > 0)
                tsmiPrintExcel.Enabled = (udsFreifelder.Rows.Count > 0)
            End If

            cmsFreifelder.Show(ugFreifelder, e.Location)
        End If

    End Sub
    Private Sub tsmiVerwalten_Click(sender As Object, e As EventArgs) Handles tsmiVerwalten.Click
        ' The dialog always works on goData.oOLData. Any result other than Cancel reloads with the
        ' last clause so that edited definitions appear.
        Using oForm As New frmFreifelderBearbeiten(goData.oOLData, moTableList, msClassName)
            If oForm.ShowDialog <> DialogResult.Cancel Then
                mEinlesenDaten(msClause)
            End If
        End Using
    End Sub

    Private Sub tsmiZuruecksetzen_Click(sender As Object, e As EventArgs) Handles tsmiZuruecksetzen.Click
        ' Writes the loaded value back into Wert for the first selected row.
        If ugFreifelder.Selected.Rows.Count > 0 Then
            With ugFreifelder.Selected.Rows(0)
                If Not .Cells("Wert").Value.Equals(.Cells("OriginalValue").Value) Then
                    .Cells("Wert").Value = .Cells("OriginalValue").Value
                End If
            End With
        End If
    End Sub
    Private Sub tsmiOpenExcel_Click(sender As Object, e As EventArgs) Handles tsmiOpenExcel.Click
        Application.UseWaitCursor = True

        Try
            Dim sTempfile As String

            ' GetTempFileName creates a unique temp file. Its base name is reused with an .xls
            ' extension in the same folder.
            sTempfile = Path.GetTempFileName()
            sTempfile = Path.Combine(Path.GetDirectoryName(sTempfile), Path.GetFileNameWithoutExtension(sTempfile) & ".xls")

            ' The export runs with row layout switched off, and the column layout is restored
            ' afterwards.
            ugFreifelder.Rows.Band.RowLayoutStyle = RowLayoutStyle.None
            xlsExport.Export(ugFreifelder, sTempfile)
            ugFreifelder.Rows.Band.RowLayoutStyle = RowLayoutStyle.ColumnLayout

            ' Hands the file to gFileOpen so it opens outside the form.
            gFileOpen(sTempfile)
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub
    Private Sub tsmiExcelExport_Click(sender As Object, e As EventArgs) Handles tsmiExcelExport.Click
        If SaveExcelDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Application.UseWaitCursor = True

            Try
                ugFreifelder.Rows.Band.RowLayoutStyle = RowLayoutStyle.None
                xlsExport.Export(ugFreifelder, SaveExcelDialog.FileName)
                ugFreifelder.Rows.Band.RowLayoutStyle = RowLayoutStyle.ColumnLayout
            Finally
                Application.UseWaitCursor = False
            End Try
        End If
    End Sub
    Private Sub tsmiPrintExcel_Click(sender As Object, e As EventArgs) Handles tsmiPrintExcel.Click
        Application.UseWaitCursor = True

        Try
            Dim sTempfile As String

            sTempfile = Path.GetTempFileName()
            sTempfile = Path.Combine(Path.GetDirectoryName(sTempfile), Path.GetFileNameWithoutExtension(sTempfile) & ".xls")

            ugFreifelder.Rows.Band.RowLayoutStyle = RowLayoutStyle.None
            xlsExport.Export(ugFreifelder, sTempfile)
            ugFreifelder.Rows.Band.RowLayoutStyle = RowLayoutStyle.ColumnLayout

            ' Uses the same temp file export as tsmiOpenExcel_Click.
            gFileOpen(sTempfile)
        Finally
            Application.UseWaitCursor = False
        End Try
    End Sub
    Private Sub tsmiAktualisieren_Click(sender As Object, e As EventArgs) Handles tsmiAktualisieren.Click
        Dim bDataChanged As Boolean = False
        ' Starts as True, so a refresh with no changes reloads without asking. With changes, only
        ' a Yes answer reloads.
        Dim bAntwort As Boolean = True

        For Each oRow As UltraGridRow In ugFreifelder.Rows
            If Not oRow.Cells("Wert").Value.Equals(oRow.Cells("OriginalValue").Value) Then
                bDataChanged = True
                Exit For
            End If
        Next

        If bDataChanged Then
            bAntwort = MessageBox.Show(Translate("Sie haben Änderungen vorgenommen, die beim Aktualisieren verworfen werden. Sind Sie sicher, dass sie jetzt aktualisisren wollen?"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
        End If

        If bAntwort = True Then
            'Aktuallisieren
            mEinlesenDaten(msClause)
        End If
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Dim bDataChanged As Boolean = False
        ' Starts as False, so cancel does nothing when no row is changed. With changes, only a Yes
        ' answer reloads the last clause.
        Dim bAntwort As Boolean = False

        For Each oRow As UltraGridRow In ugFreifelder.Rows
            If Not oRow.Cells("Wert").Value.Equals(oRow.Cells("OriginalValue").Value) Then
                bDataChanged = True
                Exit For
            End If
        Next

        If bDataChanged Then
            bAntwort = MessageBox.Show(Translate("Sie haben Änderungen vorgenommen. Sollen diese Änderungen verworfen werden?"), Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
        End If

        If bAntwort = True Then
            'Neu einlesen
            mEinlesenDaten(msClause)
        End If
    End Sub

    ''' <summary>
    ''' Collects the changed rows into one SET list per entity class, then runs one UPDATE per table
    ''' in a shared transaction.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim sSQL As String = ""
        Dim sSetClause As String = ""
        Dim oEntity As clsEditableGridFieldData
        Dim oTableFields As Dictionary(Of String, String)
        Dim bResult As Boolean
        Dim oTrans As Common.DbTransaction

        oTableFields = New Dictionary(Of String, String)

        For Each oRow As UltraGridRow In ugFreifelder.Rows
            If Not oRow.Cells("Wert").Value.Equals(oRow.Cells("OriginalValue").Value) Then
                oEntity = CType(oRow.Cells("Entity").Value, clsEditableGridFieldData)

                ' The first changed field of a class adds an empty entry. Later fields append to
                ' it after a comma, so two changed Adresse fields give, for example, "USER_A = 1,
                ' USER_B = 'x'".
                If oTableFields.ContainsKey(oEntity.sClass) Then
                    sSetClause = oTableFields.Item(oEntity.sClass)
                Else
                    oTableFields.Add(oEntity.sClass, "")
                    sSetClause = ""
                End If

                If sSetClause <> "" Then
                    sSetClause &= ", "
                End If

                sSetClause = sSetClause & oEntity.sField & " = "

                ' A DBNull value is written as NULL no matter what its field type is.
                If oRow.Cells("Wert").Value Is System.DBNull.Value Then
                    sSetClause &= "NULL"
                Else
                    ' Each type code picks a conversion: 1 goes through CBool and gnBoolToInt, 3
                    ' and 4 through CInt, 5 through CDec and gsFormatSQLNumString, 8 through CDate
                    ' and gsSQLDateString, and 10 is quoted as a string.
                    Select Case oEntity.iType
                        Case 1
                            sSetClause &= gnBoolToInt(CBool(oRow.Cells("Wert").Value))
                        Case 3
                            sSetClause &= CInt(oRow.Cells("Wert").Value)
                        Case 4
                            sSetClause &= CInt(oRow.Cells("Wert").Value)
                        Case 5
                            sSetClause &= gsFormatSQLNumString(CDec(oRow.Cells("Wert").Value), "")
                        Case 8
                            sSetClause &= gsSQLDateString(CDate(oRow.Cells("Wert").Value))
                        Case 10
                            sSetClause &= gsSQLString(oRow.Cells("Wert").Value.ToString())
                    End Select
                End If

                oTableFields(oEntity.sClass) = sSetClause
            End If
        Next

        oTrans = moData.oConnection.BeginTransaction()

        If oTableFields.Count > 0 Then
            bResult = True

            For Each sKey In oTableFields.Keys
                sSetClause = oTableFields.Item(sKey)
                ' For the Adresse entry above this becomes "UPDATE KHKAdressen SET USER_A = 1,
                ' USER_B = 'x' WHERE" followed by the khkadressen criterion from msClause.
                sSQL = "UPDATE {0} SET {1} WHERE {2}"

                Select Case LCase(sKey)
                    Case "adresse"
                        sSQL = String.Format(sSQL, "KHKAdressen", sSetClause, gsParamStr("khkadressen", msClause, ":=", ";", ""))
                    Case "ansprechpartner"
                        sSQL = String.Format(sSQL, "KHKAnsprechpartner", sSetClause, gsParamStr("khkansprechpartner", msClause, ":=", ";", ""))
                    Case "kontokorrent"
                        sSQL = String.Format(sSQL, "KHKKontokorrent", sSetClause, gsParamStr("khkkontokorrent", msClause, ":=", ";", ""))
                    Case "artikel"
                        sSQL = String.Format(sSQL, "KHKArtikel", sSetClause, gsParamStr("khkartikel", msClause, ":=", ";", ""))
                End Select

                ' Every statement runs in the same transaction, and the loop stops at the first
                ' failure.
                bResult = goData.oOLData.bExecSQL(sSQL, Nothing, oTrans)

                If Not bResult Then
                    Exit For
                End If
            Next

            If Not bResult Then
                'Abbrechen
                oTrans.Rollback()
                MessageBox.Show(Translate("Die Änderungen konnten nicht gespeichert werden!"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                oTrans.Commit()
                ' After the commit the saved values become the new baseline, so later change
                ' checks treat these rows as unchanged.
                For Each oRow As UltraGridRow In ugFreifelder.Rows
                    If Not oRow.Cells("Wert").Value.Equals(oRow.Cells("OriginalValue").Value) Then
                        oRow.Cells("OriginalValue").Value = oRow.Cells("Wert").Value
                    End If
                Next

                cmdCancel.Enabled = False
                cmdSave.Enabled = False
            End If
        End If
    End Sub
End Class
