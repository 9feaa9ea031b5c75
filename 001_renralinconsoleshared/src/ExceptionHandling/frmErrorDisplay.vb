' Shows an error dialog with a caption, explanatory text and error message, and lets the user
' close it or open a modal sender form built from bug-report settings.
Namespace ExceptionHandling
Friend Class frmErrorDisplay
    Private mScoutSettings As IBugScoutSettings

    Public Sub New(ByVal caption As String, ByVal text As String, ByVal errormessage As String)
        ' Without explicit settings, the report body joins the text and error message with a blank
        ' line between them.
        Me.New(caption, text, errormessage, New BugScoutSettings(caption, String.Concat(text, ControlChars.NewLine & ControlChars.NewLine, errormessage), False))
    End Sub

    Public Sub New(ByVal caption As String, ByVal text As String, ByVal errormessage As String, ByVal scoutSettings As IBugScoutSettings)
        InitializeComponent()
        mScoutSettings = scoutSettings
        Me.Text = caption
        Me.lblErrorText.Text = text
        Me.txtErrorMessage.Text = errormessage

    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles SimpleButton1.Click
        Close()
    End Sub

    Private Sub btnSendError_Click(sender As Object, e As EventArgs) Handles SimpleButton2.Click
        ' Using disposes the sender form once its modal dialog returns.
        Using aErrorSender As New frmErrorSender(mScoutSettings)
            aErrorSender.ShowDialog()
        End Using
    End Sub
End Class
End Namespace
