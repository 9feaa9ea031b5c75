Imports System.IO

Namespace ExceptionHandling

    ''' <summary>
    ''' Sendet einen Fehlerbericht mit dem Namen des Meldenden und seiner Beschreibung an den
    ''' Bugtracker. Schlägt das fehl, wird der Bericht in eine Datei im Temp-Ordner geschrieben.
    ''' </summary>
    Friend Class frmErrorSender
        Inherits Form

        Private mScoutSettings As IBugScoutSettings
        Friend WithEvents txtName As New TextBox With {.Name = "txtName", .Location = New Point(12, 28), .Width = 400}
        Friend WithEvents txtDescription As New TextBox With {.Name = "txtDescription", .Location = New Point(12, 76), .Size = New Size(400, 120), .Multiline = True, .ScrollBars = ScrollBars.Vertical}
        Friend WithEvents cmdSend As New Button With {.Name = "cmdSend", .Text = "Senden", .Location = New Point(256, 208)}
        Private WithEvents cmdCancel As New Button With {.Name = "cmdCancel", .Text = "Abbrechen", .Location = New Point(337, 208), .DialogResult = DialogResult.Cancel}

        Public Sub New(ByVal scoutSettings As IBugScoutSettings)
            mScoutSettings = scoutSettings
            Text = My.Resources.strings.renralinFehlerbericht
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ClientSize = New Size(424, 243)
            Controls.AddRange(New Control() {
                New Label With {.Text = "Ihr Name:", .Location = New Point(12, 10), .AutoSize = True}, txtName,
                New Label With {.Text = "Was haben Sie zuletzt getan?", .Location = New Point(12, 58), .AutoSize = True}, txtDescription,
                cmdSend, cmdCancel})
            CancelButton = cmdCancel
        End Sub

        ''' <summary>
        ''' Der Bericht: Name, Beschreibung und der Fehlertext der Einstellungen.
        ''' </summary>
        Friend Function ReportText() As String
            Return String.Format(My.Resources.strings.NameDesFehlermeldendenX0X1, txtName.Text, vbCrLf) &
                   String.Format(My.Resources.strings.FehlerbeschreibungX0X1, txtDescription.Text, vbCrLf) &
                   String.Format(My.Resources.strings.FehlerreportX0X1, mScoutSettings.Text, vbCrLf)
        End Function

        Private Sub cmdSend_Click(sender As Object, e As EventArgs) Handles cmdSend.Click
            Dim report As New BugScoutSettings(mScoutSettings.Description, ReportText(), mScoutSettings.ForceNewBug, mScoutSettings.Area)
            Try
                ExceptionHandler.SendBug(report)
                MessageBox.Show(My.Resources.strings.FehlermeldungWurdeVersendet, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                Dim sFile = Path.Combine(Path.GetTempPath(), "Fehlerbericht_" & Now.ToString("yyyyMMdd_HHmmss") & ".txt")
                File.WriteAllText(sFile, report.Description & vbCrLf & report.Text)
                MessageBox.Show(String.Format(My.Resources.strings.FehlermeldungKonnteNichtVersendetWerdenWur, sFile), My.Resources.strings.FehlerBeimVersendenVonFehlermeldung, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
            DialogResult = DialogResult.OK
        End Sub

    End Class

End Namespace
