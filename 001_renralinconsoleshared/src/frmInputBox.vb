''' <summary>
''' Eingabedialog von gsInputBox: eine Frage (lblCaption), ein Eingabefeld (txtInput) und
''' OK/Abbrechen. Ohne bAllowNull ist OK erst mit einer Eingabe bedienbar; nLines > 1 macht das
''' Feld mehrzeilig. Eine Position kleiner 0 zentriert den Dialog auf dem Bildschirm.
''' </summary>
Public Class frmInputBox
    Inherits Form

    Friend WithEvents lblCaption As New Label With {.Name = "lblCaption", .Location = New Point(12, 12), .AutoSize = False, .Size = New Size(356, 40)}
    Friend WithEvents txtInput As New TextBox With {.Name = "txtInput", .Location = New Point(12, 56), .Width = 356}
    Private WithEvents cmdOK As New Button With {.Name = "cmdOK", .Text = "OK", .DialogResult = DialogResult.OK}
    Private WithEvents cmdCancel As New Button With {.Name = "cmdCancel", .Text = "Abbrechen", .DialogResult = DialogResult.Cancel}
    Private mbAllowNull As Boolean

    Public Sub New(ByVal nXPos As Integer, ByVal nYPos As Integer, ByVal bAllowNull As Boolean, ByVal nLines As Integer)
        mbAllowNull = bAllowNull
        FormBorderStyle = FormBorderStyle.FixedDialog
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        If nLines > 1 Then
            txtInput.Multiline = True
            txtInput.AcceptsReturn = True
            txtInput.ScrollBars = ScrollBars.Vertical
            txtInput.Height = nLines * txtInput.Font.Height + 8
        End If
        cmdOK.Location = New Point(212, txtInput.Bottom + 12)
        cmdCancel.Location = New Point(293, txtInput.Bottom + 12)
        ClientSize = New Size(380, cmdOK.Bottom + 12)
        Controls.AddRange(New Control() {lblCaption, txtInput, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        If nXPos >= 0 AndAlso nYPos >= 0 Then
            StartPosition = FormStartPosition.Manual
            Location = New Point(nXPos, nYPos)
        Else
            StartPosition = FormStartPosition.CenterScreen
        End If
    End Sub

    Private Sub txtInput_TextChanged(sender As Object, e As EventArgs) Handles txtInput.TextChanged
        cmdOK.Enabled = mbAllowNull OrElse txtInput.Text <> ""
    End Sub

    Private Sub frmInputBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtInput_TextChanged(Me, EventArgs.Empty)
    End Sub

End Class
