''' <summary>
''' Shows one radio option per entry. Each option's value is its zero-based index, so Result and
''' Execute return an index, or -1 when the dialog was not closed with OK.
''' </summary>
Public Class frmRadioSelectDialog
    '**********************************************************
    '
    '  Innitialisierung des Optionsdialoges
    '
    '**********************************************************
    '
    '  Parameter:  sItems --- Die Auswahlbegriffe in einem String-Array
    '
    Sub New(ByVal sItems As String())

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        'Hinzufügen von Listeneinträgen
        Me.uosItems.Items.Clear()
        ' With an empty array no option is added and nothing is preselected.
        If sItems.Length > 0 Then
            Dim i As Integer
            For i = 0 To sItems.Length - 1
                ' The index is stored as the option value. The Closing handler reads it back as
                ' the result.
                Me.uosItems.Items.Add(i, sItems(i))
            Next
            ' Preselecting the first entry means OK yields a valid index whenever at least one
            ' entry exists.
            Me.uosItems.Value = 0 'Vorauswahl
        End If
        'Miscellaneous
        miResult = -1 '"nicht gewähltes" Ergebnis
        Me.Translate()
    End Sub
    '**********************************************************
    '
    '  Innitialisierung des Optionsdialoges
    '
    '**********************************************************
    '
    '  Parameter:  sItems --- Die Auswahlbegriffe in einer ArrayList
    '
    Sub New(ByVal sItems As ArrayList)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        'Hinzufügen von Listeneinträgen
        Me.uosItems.Items.Clear()
        ' A Nothing list is accepted and gives a dialog with no options.
        If Not sItems Is Nothing Then
            If sItems.Count > 0 Then
                Me.uosItems.Items.Clear()
                Dim i As Integer
                For i = 0 To sItems.Count - 1
                    ' The element's ToString text becomes the label. The index stays the value.
                    Me.uosItems.Items.Add(i, sItems(i).ToString())
                Next
                Me.uosItems.Value = 0 'Vorauswahl
            End If
        End If
        'Miscellaneous
        miResult = -1 '"nicht gewähltes" Ergebnis
        Me.Translate()
    End Sub
#Region " Eigenschaften "
    '**********************************************************
    '
    '  Ritual-Eigenschaft: Text des Captions
    '
    '**********************************************************
    '
    Property Caption() As String
        Get
            Caption = Me.lblCaption.Text
        End Get
        Set(ByVal Value As String)
            Me.lblCaption.Text = Value
        End Set
    End Property
    '**********************************************************
    '
    '  Ritual-Eigenschaft: aktuell gewählter Begriff
    '
    '**********************************************************
    '
    ReadOnly Property Result As Integer
        Get
            Result = miResult
        End Get
    End Property
    ''' <summary>
    ''' Stays -1 unless the dialog closes with OK.
    ''' </summary>
    Private miResult As Integer
#End Region
#Region " Eigenschaften und Initialisierung "
    '*******  Eigenschaften  *********
    'Höhe des Fensters anpassen
    '
    Private Sub frmRadioSelectDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '**********************************************************
        '
        '  Laden des Formulares: Höhe anpassen.
        '
        '**********************************************************
        '
        Me.Height = 150 + (Me.uosItems.Items.Count - 1) * 20
    End Sub

    ''' <summary>
    ''' Only an OK close with items overwrites miResult. Cancel, Escape, the close box or an
    ''' empty list leave -1.
    ''' </summary>
    Private Sub frmRadioSelectDialog_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        '**********************************************************
        '
        '  Schliessen des Formulares: Rückgabe des gewählten Indexes
        ' oder gleich "-1" wenn nichts gewählt ist
        '
        '**********************************************************
        '
        If Me.DialogResult = DialogResult.OK AndAlso Me.uosItems.Items.Count > 0 Then
            'Wert abziehen
            Me.miResult = CInt(Me.uosItems.Value)
        End If
    End Sub
#End Region
#Region " Prozeduren "
    '**********************************************************
    '
    '  Öffentliche Methode: Ausführen des "ShowDialog"
    '       Rückgabe des gewählten Indexes
    '
    '**********************************************************
    '
    Public Function Execute() As Integer
        ' ShowDialog returns only after Closing has run, so miResult is final here.
        Me.ShowDialog()
        ' Returns -1 when the user cancelled.
        Execute = Me.Result
    End Function
#End Region

End Class
