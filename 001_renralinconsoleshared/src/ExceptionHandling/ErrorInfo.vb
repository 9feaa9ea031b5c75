' Carries the caption, description and error text for the error dialog. The constructor fills
' them, and ExceptionHandler reads them when it creates the dialog.
Imports renralin.console.plugins.interface

Namespace ExceptionHandling
    Public Class ErrorInfo
        Implements IErrorInfo

        Public Sub New(caption As String, description As String, errorMessage As String)
            Me.Caption = caption
            Me.Description = description
            Me.ErrorMessage = errorMessage
        End Sub

        Public Property Caption As String Implements IErrorInfo.Caption
        Public Property Description As String Implements IErrorInfo.Description
        Public Property ErrorMessage As String Implements IErrorInfo.ErrorMessage
    End Class
End Namespace
