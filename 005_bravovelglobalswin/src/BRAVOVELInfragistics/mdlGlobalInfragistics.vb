Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win
Imports System.Data.DataTable
Imports bravovel.globals.shared.Misc.GlobalMisc
Imports bravovel.globals.shared.Database


Namespace BRAVOVELInfragistics

    ''' <summary>
    ''' Diverse globale Funktionen
    ''' </summary>
    Public Module mdlGlobalInfragistics

        ''' <summary>
        ''' Füllt einen Infragistics Combo mit Daten aus der Tabelle oder einer User defined Query
        ''' Table, Query werden im Property Tag des Combos angegeben.
        ''' </summary>
        ''' <param name="oCombo">das Combobox Control, dessen Tag Eigenschaft enthält:
        ''' <list type="bullet">
        ''' <item>Table         -       Table, aus der die Daten gelesen werden sollen order</item>
        ''' <item>Query         -       Select-Statement, mit dem die Daten gelesen werden sollen</item>
        ''' <item>Clause        -       Einschränkung für den Datenabruf</item>
        ''' <item>OrderBy       -       Anzuwendende Sortierung</item>
        ''' <item>DataValue     -       Wert des Comboboxitems</item>
        ''' <item>DataText      -       Wert das angezeigt Textes des Comboboxitems</item>
        ''' <item>AddAllItem    -       Soll ein Item "alle Einträge" angezeigt werden?</item>
        ''' <item>AllItemText   -       Text des Items "alle Einträge"</item>
        ''' <item>AllItemValue  -       Wert des Items "alle Einträge"</item>
        ''' </list>
        ''' </param>
        ''' <param name="oDataDest">Connection, auf dem die Tabelle gelesen werden soll</param>
        ''' <remarks>
        ''' Beispiele:
        ''' Daten lesen und Items aufbauen. Die Items enthalten:
        ''' DataValue      DISPLCODE
        ''' Daten Text     DESCRIPT
        ''' Daten aus der Tabelle Untypeart mit einer Bedingung (Clause) wobei Datentyp = 2 geLesen 
        ''' und nach DISPLAYCODE sortiert werden
        ''' oCombo.Tag = "Table:='UNTYPEART';Clause:='DATENTYP=2';OrderBy:='DISPLAYCODE'"
        ''' 
        ''' </remarks>
        Public Sub gReadComboList(ByVal oCombo As UltraComboEditor, ByVal oDataDest As clsDatabaseConnection)
            Dim sTableName As String = ""
            Dim sQuery As String = ""
            Dim sClause As String = ""
            Dim sOrderBy As String = ""
            Dim sDataValue As String
            Dim sDataText As String
            Dim sDataTag As String
            Dim bAddAllItem As Boolean
            Dim sAllItemText As String
            Dim sAllItemValue As String
            Dim sSQL As String
            Dim oTable As DataTable
            Dim oRow As DataRow
            Dim oItem As ValueListItem

            ' A Query entry takes precedence. When it is present, Table, Clause and OrderBy are
            ' not read and play no part in the statement.
            sQuery = gsParamStr("Query", oCombo.Tag.ToString, ":=", ";", "")
            If sQuery = "" Then
                sTableName = gsParamStr("Table", oCombo.Tag.ToString, ":=", ";", "")
                sClause = gsParamStr("Clause", oCombo.Tag.ToString, ":=", ";", "")
                sOrderBy = gsParamStr("OrderBy", oCombo.Tag.ToString, ":=", ";", "")
            End If
            sDataValue = Trim(gsParamStr("DataValue", oCombo.Tag.ToString, ":=", ";", ""))
            sDataText = Trim(gsParamStr("DataText", oCombo.Tag.ToString, ":=", ";", ""))
            sDataTag = Trim(gsParamStr("DataTag", oCombo.Tag.ToString, ":=", ";", ""))
            bAddAllItem = gbIntToBool(gsParamStr("AddAllItem", oCombo.Tag.ToString, ":=", ";", "0"))
            ' These defaults apply when the Tag omits the key. The all-item value stays a string,
            ' so "-1" is stored as text; gbSelectItem still finds it for an integer -1 through its
            ' string comparison.
            sAllItemText = gsParamStr("AllItemText", oCombo.Tag.ToString, ":=", ";", "--Alle--")
            sAllItemValue = gsParamStr("AllItemValue", oCombo.Tag.ToString, ":=", ";", "-1")

            ' Without a table or query, or without a DataValue column name, the combo is left
            ' exactly as it was, current items included.
            If oCombo IsNot Nothing And _
               (Trim(sTableName) <> "" Or Trim(sQuery) <> "") And _
               Trim(sDataValue) <> "" Then
                ' Combo mit Tabelle laden
                oCombo.BeginUpdate()
                ' Clearing first makes repeated calls reload the list instead of appending
                ' duplicates. The optional all-item is added before any row, so it is always
                ' first.
                oCombo.Items.Clear()
                If bAddAllItem Then
                    oItem = New ValueListItem
                    oItem.DisplayText = sAllItemText
                    oItem.DataValue = sAllItemValue
                    oCombo.Items.Add(oItem)
                End If
                ' Daten auslesen und in das Data-Objekt laden
                If sQuery <> "" Then
                    sSQL = sQuery
                Else
                    ' The trailing spaces let the optional parts be appended. Example: Table X,
                    ' Clause A=1 and OrderBy B give "SELECT * FROM X WHERE A=1 ORDER BY B". Clause
                    ' and OrderBy are inserted verbatim.
                    sSQL = "SELECT * FROM " & sTableName & " "
                    If Trim(sClause) <> "" Then
                        sSQL = sSQL & "WHERE " & sClause & " "
                    End If
                    If Trim(sOrderBy) <> "" Then
                        sSQL = sSQL & "ORDER BY " & sOrderBy
                    End If
                End If
                oTable = oDataDest.oGetQueryData(sSQL)
                ' Combobox-Liste aufbauen
                If oTable IsNot Nothing Then
                    For Each oRow In oTable.Rows
                        oItem = New ValueListItem
                        ' If the result has no DataValue column, every row is skipped and the list
                        ' holds at most the all-item.
                        If oRow.Table.Columns.Contains(sDataValue) Then
                            oItem.DataValue = oRow(sDataValue)
                            ' An empty or unknown DataText column falls back to showing the value
                            ' itself.
                            If sDataText <> "" AndAlso oRow.Table.Columns.Contains(sDataText) Then
                                oItem.DisplayText = oRow(sDataText).ToString
                            Else
                                oItem.DisplayText = oRow(sDataValue).ToString
                            End If
                            If sDataTag <> "" Then
                                oItem.Tag = Nz(oRow(sDataTag), Nothing)
                            Else
                                oItem.Tag = Nothing
                            End If
                            oCombo.Items.Add(oItem)
                        End If
                    Next
                End If
                oCombo.EndUpdate()
            End If
        End Sub

        ''' <summary>
        ''' Das übergebene Infragistics Combo wird nach den gegeben Werten durchsucht und dann selektiert
        ''' </summary>
        ''' <param name="oCombo">das Combobox Control</param>
        ''' <param name="oValue">Selektionswert, nach dem gesucht werden soll</param>
        ''' <returns>true, wenn der Eintrag gefunden wurde</returns>
        Public Function gbSelectItem(ByVal oCombo As UltraComboEditor, _
                                     ByVal oValue As Object) As Boolean
            Dim bReturnValue As Boolean = False
            Dim oItem As ValueListItem

            ' The first matching item wins. Object.Equals catches same-typed values, and the
            ' string comparison then lets differently typed values match, e.g. DataValue Integer 3
            ' and oValue "3". Without a match the current selection stays unchanged and False is
            ' returned.
            With oCombo
                For Each oItem In .Items
                    If Object.Equals(oItem.DataValue, oValue) Then
                        .SelectedItem = oItem
                        bReturnValue = True
                        Exit For
                    ElseIf oValue IsNot Nothing AndAlso oItem.DataValue IsNot Nothing AndAlso _
                           oItem.DataValue.ToString = oValue.ToString Then
                        .SelectedItem = oItem
                        bReturnValue = True
                        Exit For
                    End If
                Next
            End With
            Return bReturnValue
        End Function

        ''' <summary>
        ''' Das übergebene Infragistics Combo wird nach dem gegeben String durchsucht und dann selektiert
        ''' Der Parameter Index bestimmt den wievielten Eintrag mit gleichem Text erreicht werden soll
        ''' </summary>
        ''' <param name="oCombo">das Combobox Control</param>
        ''' <param name="sValue">Selektionswert, nach dem gesucht werden soll</param>
        ''' <returns>true, wenn der Eintrag gefunden wurde</returns>
        Public Function gbSelectItemByText(ByVal oCombo As UltraComboEditor, _
                                            ByVal sValue As String, _
                                            Optional ByVal nIndex As Integer = 0) As Boolean
            Dim bReturnValue As Boolean = False
            Dim oItem As ValueListItem
            Dim nCount As Integer = 0

            ' nIndex is zero-based among items with the same DisplayText. For items A, B, A with
            ' sValue A and nIndex 1, the third item is selected.
            With oCombo
                For Each oItem In .Items
                    If oItem.DisplayText = sValue And nCount = nIndex Then
                        .SelectedItem = oItem
                        bReturnValue = True
                        Exit For
                    End If
                    ' Counting only after the check is what makes nIndex 0 hit the first
                    ' occurrence.
                    If oItem.DisplayText = sValue Then nCount += 1
                Next
            End With
            Return bReturnValue
        End Function

        ''' <summary>
        ''' Suche in einer Infragistics Datasource.
        ''' </summary>
        ''' <param name="oUltraDataSource">Datensource, in der gesucht werden soll.</param>
        ''' <param name="sColumnKey">Name Schlüsselspalte  (Primary Key)</param>
        ''' <param name="oValue">Wert nach dem gesucht werden soll</param>
        ''' <returns>True, wenn der Wert gefunden wurde. Zeiger auf den Datensatz</returns>
        Public Function gbFindData(ByVal oUltraDataSource As UltraDataSource, _
                                   ByVal sColumnKey As String, _
                                   ByVal oValue As Object) As Boolean
            Return goFindData(oUltraDataSource, sColumnKey, oValue) IsNot Nothing
        End Function

        ''' <summary>
        ''' Suche in einer Infragistics Datasource.
        ''' </summary>
        ''' <param name="oUltraDataSource">Datensource, in der gesucht werden soll.</param>
        ''' <param name="sColumnKey">Name Schlüsselspalte  (Primary Key)</param>
        ''' <param name="oValue">Wert nach dem gesucht werden soll</param>
        ''' <returns>True, wenn der Wert gefunden wurde. Zeiger auf den Datensatz</returns>
        Public Function goFindData(ByVal oUltraDataSource As UltraDataSource, _
                                   ByVal sColumnKey As String, _
                                   ByVal oValue As Object) As UltraDataRow
            Dim oRow As UltraDataRow
            Dim oReturnValue As UltraDataRow = Nothing

            ' Any exception, such as an unknown column key or a Nothing data source, is swallowed,
            ' so Nothing means either not found or failed.
            Try
                For Each oRow In oUltraDataSource.Rows
                    ' Unlike gbSelectItem there is no string fallback. The value must equal the
                    ' cell by type as well, so Integer 5 does not find a Long 5 or "5".
                    If Object.Equals(oRow(sColumnKey), oValue) Then
                        oReturnValue = oRow
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ' Fehler: Objekt nicht gefunden
            End Try
            Return oReturnValue
        End Function

        ''' <summary>
        ''' Suche in einem Infragistics Combo ValueList
        ''' </summary>
        ''' <param name="sQry">SQL Statement, über das die Daten gelesen werden.</param>
        ''' <param name="oDataDest">Verbindung, auf welcher das Statement abgearbeitet wird.</param>
        ''' <param name="sDataValue">Name der Spalte für den Item-Wert</param>
        ''' <param name="sDataText">Name der Spalte für den Item-String</param>
        ''' <param name="bAddAllItem">True, wenn das erste Item "Alle" sein soll.</param>
        ''' <returns>ValueList Objekt</returns>
        Public Function goValueList(ByVal sQry As String, _
                                     ByVal oDataDest As clsDatabaseConnection, _
                                     ByVal sDataValue As String, _
                                     ByVal sDataText As String, _
                                     ByVal bAddAllItem As Boolean) As Infragistics.Win.ValueList
            Dim oReturnValue As New Infragistics.Win.ValueList
            Dim oTable As New DataTable
            Dim oRow As DataRow

            ' The all-item here carries Nothing as its value, unlike the "-1" default in
            ' gReadComboList, so callers must test for Nothing to detect it. It is added before
            ' the rows and is always first.
            oTable = oDataDest.oGetQueryData(sQry)
            If bAddAllItem Then
                oReturnValue.ValueListItems.Add(Nothing, "- alle -")
            End If
            If oTable IsNot Nothing Then
                For Each oRow In oTable.Rows
                    oReturnValue.ValueListItems.Add(oRow(sDataValue), oRow(sDataText).ToString)
                Next
            End If
            Return oReturnValue
        End Function

    End Module


End Namespace
