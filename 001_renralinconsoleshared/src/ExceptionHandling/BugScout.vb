' Packages a bug report as form fields and posts them to a fixed tracker endpoint. The DefaultBug
' overloads fill in the endpoint, user and project constants and all lead to the four-argument
' version. The settings overload maps the settings' Text to Extra. Send is the only step that
' touches the network.
Imports System
Imports System.Collections.Specialized
Imports System.Net
Imports renralin.console.plugins.interface

Namespace ExceptionHandling
    Class BugScout
        Public Property URL As String
        Public Property UserName As String
        Public Property Project As String
        Public Property Area As String
        Public Property Description As String
        Public Property Extra As String
        Public Property ForceNewBug As Boolean

        ''' <summary>
        ''' Fields are posted in the order they are added. ForceNewBug becomes "1" or "0", Email is
        ''' always sent empty, and FriendlyResponse is fixed at "1". Any failure from UploadValues,
        ''' such as an unreachable URL, reaches the caller.
        ''' </summary>
        Public Sub Send()
            Dim values As New NameValueCollection()
            values.Add("ScoutDefaultMessage", "Bug has been submitted")
            values.Add("ScoutUserName", UserName)
            values.Add("ScoutProject", Project)
            values.Add("ScoutArea", Area)
            values.Add("Description", Description)
            values.Add("Email", "")
            values.Add("Extra", Extra)
            values.Add("FriendlyResponse", "1")
            values.Add("ForceNewBug", (If((ForceNewBug), "1", "0")))

            Using client As New WebClient()
                Dim response As Byte() = client.UploadValues(URL, "POST", values)
            End Using
        End Sub

        ''' <summary>
        ''' Passes the settings' Area through, so the "Sonstiges" default of the three-argument
        ''' overload is not applied on this path.
        ''' </summary>
        Public Shared Function DefaultBug(bugSettings As IBugScoutSettings) As BugScout
            Return DefaultBug(bugSettings.Description, bugSettings.Text, bugSettings.ForceNewBug, bugSettings.Area)
        End Function

        Public Shared Function DefaultBug(description As String, text As String, forceNewBug As Boolean) As BugScout
            Return DefaultBug(description, text, forceNewBug, "Sonstiges")
        End Function

        Public Shared Function DefaultBug(description As String, text As String, forceNewBug As Boolean, area As String) As BugScout
            Return New BugScout() With {
                .URL = "http://bugtracker.example/scoutSubmit.asp",
                .UserName = "Zu haben",
                .Project = "Automatisierte Fehlermeldungen",
                .Area = area,
                .Description = description,
                .Extra = text,
                .ForceNewBug = forceNewBug
            }
        End Function
    End Class
End Namespace
