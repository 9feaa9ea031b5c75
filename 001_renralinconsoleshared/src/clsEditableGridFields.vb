' Sets up each grid row's value cell to edit the field described by the clsEditableGridFieldData
' held in the row's entity cell, and checks new values before they are written. InitializeGridRow
' picks one of two editors. One is a shared typed editor, looked up by type code in a value list
' built once. The other is a new combo editor, filled from a semicolon-separated string or by a
' LoadListByGroup handler. BeforeCellUpdate cancels a rejected update and reports the reason
' through sMsg. Type codes 1, 3, 4, 5, 8 and 10 map to Boolean, Short, Integer, Decimal, Date and
' String, both in the editor list and in GetBDFDataType.
Imports bravovel.globals.shared.Misc

''' <summary>
''' Describes one editable field; an instance sits in a row's entity cell and decides how that row's
''' value cell is edited.
''' </summary>
Public Class clsEditableGridFieldData
    Public sClass As String
    Public sField As String
    Public sDescription As String
    ''' <summary>
    ''' Codes outside the mapped set get no typed editor, and in a combo they get the data type
    ''' Object.
    ''' </summary>
    Public iType As Integer
    Public iSize As Integer
    Public bReadOnly As Boolean
    ''' <summary>
    ''' 0 means a plain typed editor, 1 a combo filled from sComboBoxSource and 2 a combo filled by
    ''' the LoadListByGroup handler; any other value leaves the cell's editor as it was.
    ''' </summary>
    Public iComboBoxMode As Integer
    ''' <summary>
    ''' Used only in mode 1, as values separated by semicolons.
    ''' </summary>
    Public sComboBoxSource As String
    Public bComboBoxLimitToList As Boolean
    Public sParam As String
End Class

Public Class clsEditableGridFields
    ''' <summary>
    ''' Built on first use and then reused, so the typed editors are shared by every row this
    ''' instance initializes.
    ''' </summary>
    Private moValueListEditors As Infragistics.Win.ValueList = Nothing

    ''' <summary>
    ''' Raised for combo mode 2; the handler sets oValueList by reference, and if no handler assigns
    ''' it, the combo gets no list.
    ''' </summary>
    Public Event LoadListByGroup(sender As Object, oListItem As clsEditableGridFieldData, ByRef oValueList As Infragistics.Win.ValueList)

    ''' <summary>
    ''' Rows without field data get a greyed, read-only value cell; read-only fields return before
    ''' any editor is set.
    ''' </summary>
    Public Sub InitializeGridRow(e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs, Optional sEntityFieldName As String = "Entity", Optional sValueFieldName As String = "Value")
        If e.Row Is Nothing Then Return

        If GlobalMisc.Nz(e.Row.Cells(sEntityFieldName).Value, Nothing) Is Nothing Then
            e.Row.Cells(sValueFieldName).Appearance.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlLight)
            e.Row.Cells(sValueFieldName).Appearance.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlText)
            e.Row.Cells(sValueFieldName).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.ReadOnly
            Exit Sub
        End If

        Dim oRowData As clsEditableGridFieldData = e.Row.Cells(sEntityFieldName).Value
        Dim oValueList As Infragistics.Win.ValueList

        If oRowData.bReadOnly Then
            e.Row.Cells(sValueFieldName).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.ReadOnly
            Exit Sub
        End If

        oValueList = moGetEditorsValueList()

        Dim iIdx As Integer
        Dim oEditor As Infragistics.Win.EmbeddableEditorBase = Nothing
        Select Case oRowData.iComboBoxMode
            Case 0 ' Kein ComboBox
                ' The type code is matched as text against the item display texts set in
                ' moGetEditorsValueList; for example, iType 4 finds the item shown as 4, whose Tag
                ' is the Integer mask editor.
                iIdx = oValueList.FindStringExact(oRowData.iType)
                If iIdx >= 0 Then
                    oEditor = oValueList.ValueListItems(iIdx).Tag
                End If

                ' For an unknown type code, oEditor stays Nothing and is assigned as such.
                e.Row.Cells(sValueFieldName).Editor = oEditor
            Case 1, 2 ' Werte fest oder aus Gruppe
                ' Each call builds a new combo editor, so every combo row has its own list.
                e.Row.Cells(sValueFieldName).Editor = moGetValueListEditor(oRowData)
                If oRowData.bComboBoxLimitToList Then
                    e.Row.Cells(sValueFieldName).Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList
                End If
        End Select

        ' Short, Integer and Decimal values are right-aligned, in combo rows as well as plain
        ' ones.
        If oRowData.iType = 3 Or oRowData.iType = 4 Or oRowData.iType = 5 Then
            e.Row.Cells(sValueFieldName).Appearance.TextHAlign = Infragistics.Win.HAlign.Right
        End If

    End Sub

    ''' <summary>
    ''' sMsg is always reset to empty; on rejection it receives the translated reason and e.Cancel
    ''' is set.
    ''' </summary>
    Public Sub BeforeCellUpdate(e As Infragistics.Win.UltraWinGrid.BeforeCellUpdateEventArgs, ByRef sMsg As String)
        sMsg = ""

        If e.Cell Is Nothing Then Exit Sub
        ' Empty or null input is accepted without any check.
        If GlobalMisc.Nz(e.NewValue, "").ToString = "" Then Exit Sub


        Dim oRowData As clsEditableGridFieldData = e.Cell.Row.Cells("Entity").Value
        ' Only Short and Integer fields whose combo accepts values outside its list are checked;
        ' plain editors and limited lists pass straight through. For example, abc typed into such
        ' a combo fails IsNumeric and the update is cancelled.
        If (oRowData.iType = 3 Or oRowData.iType = 4) And oRowData.iComboBoxMode > 0 And Not oRowData.bComboBoxLimitToList Then ' Numerische Typen
            If Not IsNumeric(e.NewValue) Then
                e.Cancel = True
                sMsg = String.Format(Translate("{0} ist kein gültiger Zahlenwert!"), e.NewValue)
                Exit Sub
            End If

            ' This round trip rejects anything that is no Integer as written: "12.5", "007" and
            ' values beyond the Integer range all fail.
            Dim nValue As Integer
            If Not Integer.TryParse(e.NewValue.ToString, nValue) OrElse nValue.ToString <> e.NewValue.ToString Then
                e.Cancel = True
                sMsg = String.Format(Translate("{0} ist keine ganze Zahl!"), e.NewValue)
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each item's display text is a type code and its Tag holds the editor for that type; the
    ''' String item stores the text 10 as its value, while the others store the editor itself.
    ''' </summary>
    Private Function moGetEditorsValueList() As Infragistics.Win.ValueList
        If moValueListEditors IsNot Nothing Then
            Return moValueListEditors
        End If

        moValueListEditors = New Infragistics.Win.ValueList()

        Dim oEditor As Infragistics.Win.EmbeddableEditorBase = Nothing
        Dim oOwnerSettings As Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings = Nothing

        oOwnerSettings = New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings()
        oOwnerSettings.DataType = GetType(String)

        oEditor = New Infragistics.Win.EditorWithText(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(oOwnerSettings))
        moValueListEditors.ValueListItems.Add("10").Tag = oEditor

        oOwnerSettings = New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings()
        oOwnerSettings.DataType = GetType(Decimal)
        ' The mask allows a sign, 14 integer digits and 2 decimals.
        oOwnerSettings.MaskInput = "-nn,nnn,nnn,nnn,nnn.nn"
        oOwnerSettings.MinValue = Decimal.MinValue
        oOwnerSettings.MaxValue = Decimal.MaxValue

        oEditor = New Infragistics.Win.EditorWithMask(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(oOwnerSettings))
        moValueListEditors.ValueListItems.Add(oEditor, "5").Tag = oEditor

        oOwnerSettings = New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings()
        oOwnerSettings.DataType = GetType(Short)
        oOwnerSettings.MaskInput = "-nnnnn"
        oOwnerSettings.MinValue = Short.MinValue
        oOwnerSettings.MaxValue = Short.MaxValue

        oEditor = New Infragistics.Win.EditorWithMask(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(oOwnerSettings))
        moValueListEditors.ValueListItems.Add(oEditor, "3").Tag = oEditor

        oOwnerSettings = New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings()
        oOwnerSettings.DataType = GetType(Integer)
        oOwnerSettings.MaskInput = "-nnnnnnnnnn"
        oOwnerSettings.MinValue = Integer.MinValue
        oOwnerSettings.MaxValue = Integer.MaxValue

        oEditor = New Infragistics.Win.EditorWithMask(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(oOwnerSettings))
        moValueListEditors.ValueListItems.Add(oEditor, "4").Tag = oEditor

        oOwnerSettings = New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings()
        oOwnerSettings.DataType = GetType(Boolean)

        oEditor = New Infragistics.Win.CheckEditor(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(oOwnerSettings))
        ' Three-state adds an indeterminate state besides checked and unchecked.
        CType(oEditor, Infragistics.Win.CheckEditor).ThreeState = True
        moValueListEditors.ValueListItems.Add(oEditor, "1").Tag = oEditor

        oOwnerSettings = New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings()
        oOwnerSettings.DataType = GetType(Date)
        oOwnerSettings.MaskInput = "dd.mm.yyyy"

        oEditor = New Infragistics.Win.DateTimeEditor(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(oOwnerSettings))
        moValueListEditors.ValueListItems.Add(oEditor, "8").Tag = oEditor

        Return moValueListEditors
    End Function

    ''' <summary>
    ''' The data type follows GetBDFDataType, so combo entries are typed like the plain editors;
    ''' only types 3 and 4 get a digit mask.
    ''' </summary>
    Private Function moGetValueListEditor(oFieldData As clsEditableGridFieldData) As Infragistics.Win.EmbeddableEditorBase
        Dim oEditor As Infragistics.Win.EmbeddableEditorBase = Nothing
        Dim oOwnerSettings As Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings = Nothing

        oOwnerSettings = New Infragistics.Win.UltraWinEditors.DefaultEditorOwnerSettings()
        oOwnerSettings.DataType = GetBDFDataType(oFieldData)

        Select Case oFieldData.iType
            Case 3
                oOwnerSettings.MaskInput = "-nnnnn"
            Case 4
                oOwnerSettings.MaskInput = "-nnnnnnnnnn"
        End Select

        oOwnerSettings.ValueList = moGetValueList(oFieldData)

        oEditor = New Infragistics.Win.EditorWithCombo(New Infragistics.Win.UltraWinEditors.DefaultEditorOwner(oOwnerSettings))

        Return oEditor
    End Function

    ''' <summary>
    ''' Mode 0 and unknown modes give Nothing.
    ''' </summary>
    Private Function moGetValueList(oFieldData As clsEditableGridFieldData) As Infragistics.Win.ValueList
        Dim oValueList As Infragistics.Win.ValueList = Nothing

        If oFieldData.iComboBoxMode = 1 Then
            oValueList = moGetListByValues(oFieldData.sComboBoxSource)
        ElseIf oFieldData.iComboBoxMode = 2 Then
            ' oValueList starts as Nothing and is returned as the handler left it.
            RaiseEvent LoadListByGroup(Me, oFieldData, oValueList)
        Else
            Return Nothing
        End If

        Return oValueList
    End Function

    Private Function moGetListByValues(sValueString As String) As Infragistics.Win.ValueList
        Dim oValueList As Infragistics.Win.ValueList = Nothing
        ' Split never returns an empty array, so "" yields one empty item and "A;B;" yields A, B
        ' and an empty item; for a non-null source, the result is never Nothing.
        Dim asValues() As String = sValueString.Split(";"c)

        For Each sItem As String In asValues
            If oValueList Is Nothing Then
                oValueList = New Infragistics.Win.ValueList()
            End If

            oValueList.ValueListItems.Add(sItem)
        Next

        Return oValueList
    End Function

    ''' <summary>
    ''' Unknown codes fall back to Object, which leaves the combo untyped.
    ''' </summary>
    Private Function GetBDFDataType(oFieldData As clsEditableGridFieldData) As Type
        Select Case oFieldData.iType
            Case 1
                Return GetType(Boolean)
            Case 3
                Return GetType(Short)
            Case 4
                Return GetType(Integer)
            Case 5
                Return GetType(Decimal)
            Case 8
                Return GetType(Date)
            Case 10
                Return GetType(String)
        End Select

        Return GetType(Object)
    End Function
End Class
