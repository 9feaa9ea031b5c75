''' <summary>
''' Reports whether a plugin registration succeeded and lists any error messages.
''' </summary>
Public Interface IPluginRegistrationStatus

    ReadOnly Property Successful() As Boolean
    ReadOnly Property ErrorMessages() As IEnumerable(Of String)

End Interface
