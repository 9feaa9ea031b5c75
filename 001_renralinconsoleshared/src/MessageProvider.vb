Imports System
Imports System.Windows.Forms
Imports belrevex.extensions.devexpress

Public NotInheritable Class MessageProvider

    ''' <summary>
    ''' The private constructor and NotInheritable keep the class from being instantiated or
    ''' subclassed, so callers use only the shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared Function AskUser(question As String, header As String) As Boolean
        ' Passes question and header through unchanged and returns the answer from
        ' MessageboxProvider.AskYesNo as is.
        Return MessageboxProvider.AskYesNo(question, header)
    End Function

    Public Shared Sub ShowError(ByVal [error] As String, header As String)
        MessageboxProvider.ShowError([error], header)
    End Sub

End Class
