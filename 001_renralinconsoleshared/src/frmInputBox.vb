''' <summary>
''' Eingabedialog von gsInputBox: eine Frage (lblCaption), ein Eingabefeld (txtInput) und
''' OK/Abbrechen. Ohne bAllowNull ist OK erst mit einer Eingabe bedienbar; nLines > 1 macht das
''' Feld mehrzeilig. Eine Position kleiner 0 zentriert den Dialog auf dem Bildschirm.
''' </summary>
Public Class frmInputBox

    Private mbAllowNull As Boolean

    Public Sub New(ByVal nXPos As Integer, ByVal nYPos As Integer, ByVal bAllowNull As Boolean, ByVal nLines As Integer)
        InitializeComponent()
        mbAllowNull = bAllowNull
        If nLines > 1 Then
            txtInput.Multiline = True
            txtInput.AcceptsReturn = True
            txtInput.ScrollBars = ScrollBars.Vertical
            txtInput.Height = nLines * txtInput.Font.Height + 8
            cmdOK.Top = txtInput.Bottom + 12
            cmdCancel.Top = txtInput.Bottom + 12
            ClientSize = New Size(380, cmdOK.Bottom + 12)
        End If
        If nXPos >= 0 AndAlso nYPos >= 0 Then
            StartPosition = FormStartPosition.Manual
            Location = New Point(nXPos, nYPos)
        End If
    End Sub

    Private Sub txtInput_TextChanged(sender As Object, e As EventArgs) Handles txtInput.TextChanged
        cmdOK.Enabled = mbAllowNull OrElse txtInput.Text <> ""
    End Sub

    Private Sub frmInputBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtInput_TextChanged(Me, EventArgs.Empty)
    End Sub

End Class
