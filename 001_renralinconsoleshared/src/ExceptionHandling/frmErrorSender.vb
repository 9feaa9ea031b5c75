Imports System.IO

Namespace ExceptionHandling

    ''' <summary>
    ''' Sendet einen Fehlerbericht mit dem Namen des Meldenden und seiner Beschreibung an den
    ''' Bugtracker. Schlägt das fehl, wird der Bericht in eine Datei im Temp-Ordner geschrieben.
    ''' </summary>
    Friend Class frmErrorSender

        Private mScoutSettings As IBugScoutSettings

        Public Sub New(ByVal scoutSettings As IBugScoutSettings)
            InitializeComponent()
            mScoutSettings = scoutSettings
            Text = My.Resources.strings.renralinFehlerbericht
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
