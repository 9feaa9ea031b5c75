' Holds the caption, description and message text that describe an error.
Namespace ExceptionHandling

Public Interface IErrorInfo

    Property Caption() As String
    Property Description() As String
    Property ErrorMessage() As String

End Interface

End Namespace
