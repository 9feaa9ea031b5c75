Imports System
Imports System.Windows.Forms

Imports bravovel.globals.shared

Imports renralin.framework.navigation

Public Module mdlGlobalMessages

    ''' <summary>
    ''' Offers a message to the frame first and then to each registered plugin, stopping at the
    ''' first one that sets Handled, and returns that handler's result.
    ''' </summary>
    Public Function BroadcastMessage(ByVal Sender As renralin.console.plugins.interface.clsAvailablePlugin, _
                                     ByVal MessageStr As String, _
                                     ByVal ParamStr As String, _
                                     ByRef Handled As Boolean) As Object

        Dim moPluginEnumerator As Collections.Generic.IEnumerator(Of plugins.interface.clsAvailablePlugin)
        Dim oReturn As Object = Nothing

        Handled = False
        'Zunächst die Nachricht an den Frame senden
        oReturn = moMessage(Sender, MessageStr, ParamStr, Handled)
        If Handled Then Return oReturn

        '*
        '* Alle Instanzen der Plugins benachrichtigen
        '*
        moPluginEnumerator = renralin.console.plugins.interface.clsPluginServices.GetInstance().GetEnumerator()
        moPluginEnumerator.Reset()
        While moPluginEnumerator.MoveNext()
            If Not (moPluginEnumerator.Current Is Nothing) Then
                ' Each plugin gets the original sender plus itself as the receiver; the first one
                ' that sets Handled ends the broadcast.
                oReturn = moPluginEnumerator.Current.Message(Sender, moPluginEnumerator.Current, MessageStr, ParamStr, Handled)
                If Handled Then Return oReturn
            End If
        End While

        ' Returns Nothing when no plugin sets Handled, even if a plugin returned a value.
        Return Nothing

    End Function

    Private Function moMessage(ByVal Sender As renralin.console.plugins.interface.clsAvailablePlugin, _
                               ByVal MessageStr As String, _
                               ByVal ParamStr As String, _
                               ByRef Handled As Boolean) As Object

        Return Nothing

    End Function

End Module
