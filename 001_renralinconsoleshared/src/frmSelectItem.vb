' Lets the user pick one row of a query result and returns it as a clsListItem. Load runs Query
' through DataObject and adds one ListBoxElement per row, taking the key from the first DataField
' name, the visible text from ListField and packing the remaining DataField columns into a text
' string. Closing with OK turns the selected element into a clsListItem, with that string as Tag,
' and Result exposes it. Query, ListField and DataField must be set before the form is shown,
' because Load reads them.
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc
Imports renralin.framework

Public Class frmSelectItem
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' The blank defaults make Load skip the query until the caller sets all three. DataObject
    ''' starts as goData.oAppData and can be replaced before showing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Query = ""
        DataField = ""
        ListField = ""
        oResult = Nothing
        DataObject = goData.oAppData
    End Sub

#Region " Classes "

    ''' <summary>
    ''' One list entry per row. ToString returns Description, so the list box displays that text.
    ''' </summary>
    Private Class ListBoxElement

        Public Property Key As Object
            Set(ByVal value As Object)
                _Key = value
            End Set
            Get
                Return _Key
            End Get
        End Property
        Private _Key As Object
        Public Property Description As String
        Public Property Data As String
        Public Overrides Function ToString() As String
            Return Description
        End Function
        ''' <summary>
        ''' When both keys are non-null and their type names match, the result is the key
        ''' comparison: two elements with Integer key 5 are equal. Otherwise it falls back to the
        ''' base comparison.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            If TypeOf obj Is ListBoxElement Then
                Dim oElement As ListBoxElement = obj
                If Me.Key IsNot Nothing AndAlso oElement.Key IsNot Nothing Then
                    If Me.Key.GetType().Name = oElement.Key.GetType().Name Then
                        Return Me.Key.Equals(oElement.Key)
                    End If
                End If
            End If
            Return MyBase.Equals(obj)
        End Function

    End Class

#End Region

    ''' <summary>
    ''' Written only in Closing; it stays Nothing unless the form closed with OK and a selection.
    ''' </summary>
    Dim oResult As Object

    '**********************************************************************************************************************
    '** Properties
    '**********************************************************************************************************************
#Region " Properties "
    '**********************************************************
    '
    '   Property: Anzeige des gewählten Objektes
    '   READONLY!!
    '
    '**********************************************************
    '
    Public ReadOnly Property Result() As clsListItem
        Get
            ' A Nothing oResult casts to Nothing, so callers get Nothing after a cancel.
            Return DirectCast(oResult, clsListItem)
        End Get
    End Property
    '**********************************************************
    '
    '   Property: Abfrage der Daten
    '   
    '**********************************************************
    '
    Public Property Query As String

    '**********************************************************
    '
    '   Property: Anzeige des Datenfeldes
    '   
    '**********************************************************
    '
    Public Property ListField As String
    '**********************************************************
    '
    '   Property: Anzeige des Datenfeldes
    '   
    '**********************************************************
    '
    Public Property DataField As String
    '**********************************************************
    '
    '   Property: Anzeige des Captions
    '   
    '**********************************************************
    '
    Public Property Caption() As String
        Get
            Caption = Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property
    '**********************************************************
    '
    '   Property: Anzeige des Messages
    '   
    '**********************************************************
    '
    Public Property Message() As String
        Get
            Message = Me.lblMessage.Text
        End Get
        Set(ByVal value As String)
            Me.lblMessage.Text = value
        End Set
    End Property

    Public Property DataObject As clsDatabaseConnection
#End Region
    '**********************************************************************************************************************
    '** Initialize
    '**********************************************************************************************************************
#Region " Form initialise "
    '*******  Form init  *********
    '
    '
    '   öffnen des Formulares
    '
    '**********************************************************
    '  

    Private Sub frmSelectItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Laden der Daten
        If Trim(Me.Query) <> "" And Trim(Me.ListField) <> "" And Trim(Me.DataField) <> "" Then
            ' The Using disposes the query result once the list is filled. A Nothing result leaves
            ' the list empty.
            Using oDS = Me.DataObject.oGetQueryData(Me.Query)
                If oDS IsNot Nothing Then
                    ' DataField is semicolon-separated. The first name is the key column and any
                    ' further names are extra columns.
                    Dim DataFields = Me.DataField.Split(";"c)
                    For Each oRow As DataRow In oDS.Rows
                        Dim oItem As New ListBoxElement
                        oItem.Data = String.Empty
                        oItem.Key = oRow(DataFields(0))
                        oItem.Description = oRow(Me.ListField).ToString
                        If DataFields.Length > 1 Then
                            For i = 1 To DataFields.Length - 1
                                ' Each extra column is appended as "name:=value;". With DataField
                                ' "ID;Ort;Plz", Data becomes "Ort:=Bonn;Plz:=53111;" for that row.
                                oItem.Data &= DataFields(i) & ":=" & oRow(DataFields(i)) & ";"
                            Next
                        End If
                        Me.lbData.Items.Add(oItem)
                    Next
                End If
            End Using

        End If
    End Sub
    '**********************************************************
    '
    '   schliessen des Formulares
    '
    '**********************************************************
    '
    Private Sub frmSelectItem_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Cleared first so a result from an earlier close of the same instance does not survive a
        ' cancel.
        Me.oResult = Nothing
        If (Me.DialogResult = Windows.Forms.DialogResult.OK) Then

            If (Me.lbData.SelectedItem IsNot Nothing AndAlso (TypeOf Me.lbData.SelectedItem Is ListBoxElement)) Then
                Dim oListboxElement = TryCast(Me.lbData.SelectedItem, ListBoxElement)
                If oListboxElement IsNot Nothing Then
                    Dim oItem As New clsListItem(oListboxElement.Description, oListboxElement.Key)
                    oItem.Tag = oListboxElement.Data
                    Me.oResult = oItem
                    Exit Sub
                End If
            End If
            ' Choosing OK with no selected element keeps the form open instead of returning an
            ' empty result.
            e.Cancel = True
        End If
    End Sub

#End Region

    Private Sub lbData_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles lbData.SelectedValueChanged
        ' Enables OK on any selection change. Closing still checks that a ListBoxElement is
        ' selected.
        Me.btnOk.Enabled = True
    End Sub

    Private Sub lbData_DoubleClick(sender As System.Object, e As System.EventArgs) Handles lbData.DoubleClick
        ' A double-click on an empty area closes nothing. With an element selected it sets OK, so
        ' Closing builds the result.
        If Me.lbData.SelectedItem IsNot Nothing AndAlso TypeOf Me.lbData.SelectedItem Is ListBoxElement Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
