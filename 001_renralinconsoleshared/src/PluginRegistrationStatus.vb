''' <summary>
''' Carries the outcome of one plugin registration as a collection of error messages, and success
''' simply means that collection is empty. All three constructors funnel into the collection
''' constructor. Calling it with no argument, a null message or a null collection gives an empty
''' list, and a single message becomes a one-element array. Successful recounts the stored sequence
''' on every read.
''' </summary>
Public Class PluginRegistrationStatus
    Implements renralin.console.[shared].IPluginRegistrationStatus


    Private mErrorMessages As System.Collections.Generic.IEnumerable(Of String)

    Public Sub New()
        Me.New(New System.Collections.Generic.List(Of String)())
    End Sub

    Public Sub New(ByVal errorMessage As String)
        Me.New(If(errorMessage Is Nothing, New String() {}, New String() {errorMessage}))
    End Sub

    Public Sub New(ByVal errorMessages As System.Collections.Generic.IEnumerable(Of String))
        Me.mErrorMessages = If(errorMessages, New System.Collections.Generic.List(Of String)())
    End Sub

    '{ PublicData

    Public ReadOnly Property Successful() As Boolean Implements IPluginRegistrationStatus.Successful
        Get
            Return Me.mErrorMessages.Count() = 0
        End Get
    End Property

    Public ReadOnly Property ErrorMessages() As System.Collections.Generic.IEnumerable(Of String) Implements IPluginRegistrationStatus.ErrorMessages
        Get
            Return Me.mErrorMessages
        End Get
    End Property

    '} PublicData
End Class
