' Holds the description, body text, force-new flag and area that later become a bug report. The
' three-argument constructor chains to the four-argument one with area "app.box", so that value
' replaces the BugScout default area when these settings are sent.
Imports renralin.console.plugins.interface

Namespace ExceptionHandling
    Public Class BugScoutSettings
        Implements IBugScoutSettings
        Public Sub New(description As String, text As String, forceNewBug As Boolean)
            Me.New(description, text, forceNewBug, "app.box")
        End Sub
        Public Sub New(description As String, text As String, forceNewBug As Boolean, area As String)
            Me.Description = description
            Me.Text = text
            Me.ForceNewBug = forceNewBug
            Me.Area = area
        End Sub

        Public Property Description As String Implements IBugScoutSettings.Description
        Public Property Text As String Implements IBugScoutSettings.Text
        Public Property ForceNewBug As Boolean Implements IBugScoutSettings.ForceNewBug
        Public Property Area As String Implements IBugScoutSettings.Area
    End Class
End Namespace
