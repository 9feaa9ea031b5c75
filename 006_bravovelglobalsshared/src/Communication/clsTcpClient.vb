Imports System.Net
Imports System.Net.Sockets

Namespace Communication
Public Class clsTCPClient

    ''' <summary>
    ''' IP Adresse des Servers
    ''' </summary>
    Private moIPAddress As IPAddress

    ''' <summary>
    ''' Port auf dem verbunden werden soll
    ''' </summary>
    Private miPort As Integer

    ''' <summary>
    ''' Verbindung mit dem Server
    ''' </summary>
    Private WithEvents moConnection As clsTCPConnection

#Region "Events"
    Public Event AfterDisconnect(ByVal Sender As Object, ByVal iCloseType As Integer)
    Public Event AfterRecieve(ByVal Sender As Object, ByVal sMsg As String)
    Public Event AfterSend(ByVal Sender As Object, ByVal sMsg As String)
    Public Event BeforeDisconnect(ByVal Sender As Object, ByRef bCancel As Boolean)
    Public Event BeforeSend(ByVal Sender As Object, ByVal sMsg As String, ByRef bCancel As Boolean)
#End Region

    Public Sub New()
        ' No address is stored, so Connect() without arguments always throws until the other
        ' overload is used.
        Me.New(Nothing, 0)
    End Sub

    Public Sub New(ByVal oIPAddress As IPAddress, ByVal iPort As Integer)
        moIPAddress = oIPAddress
        miPort = iPort
    End Sub

    ''' <summary>
    ''' Gibt es eine aktive Verbindung zum Server
    ''' </summary>
    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return Not moConnection Is Nothing AndAlso moConnection.IsConnected
        End Get
    End Property
    ''' <summary>
    ''' Ermöglicht Zugriff auf die Verbindung zum Server
    ''' </summary>
    Public ReadOnly Property Connection() As clsTCPConnection
        Get
            Return moConnection
        End Get
    End Property

    ''' <summary>
    ''' Verbindung zum Server herstellen
    ''' </summary>
    Public Sub Connect()
        Connect(moIPAddress, miPort)
    End Sub

    ''' <summary>
    ''' Verbindung zu einem Server herstellen
    ''' </summary>
    ''' <param name="oIPAddress">IP-Adresse des Servers</param>
    ''' <param name="iPort">Port auf dem verbunden wird</param>
    Public Sub Connect(ByVal oIPAddress As IPAddress, ByVal iPort As Integer)
        ' IPAddress.Any is the wildcard address and names no server to reach.
        If oIPAddress Is Nothing OrElse oIPAddress.Equals(IPAddress.Any) Then
            Throw New Exception("Ungültige Server IP-Adresse")
        End If
        Dim tc As New TcpClient
        Dim ep As New IPEndPoint(oIPAddress, iPort)
        Try
            tc.Connect(ep)
            ' Assigning the WithEvents field moves the handlers below onto the new connection, so
            ' the earlier connection no longer forwards events. Reading starts once they are on.
            moConnection = New clsTCPConnection(tc)
            moConnection.StartReading()
        Catch ex As Exception
            tc.Close()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Verbindung zum Server trennen
    ''' </summary>
    Public Sub Disconnect()
        If Not moConnection Is Nothing Then
            moConnection.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Nachricht an Server senden
    ''' </summary>
    ''' <param name="sMsg">Nachricht</param>
    Public Sub Send(sMsg As String)
        ' Without a connection the message is dropped and no event is raised.
        If Not moConnection Is Nothing Then
            moConnection.Send(sMsg)
        End If
    End Sub

    ''' <summary>
    ''' Sender is passed on unchanged, so listeners receive the connection, not this client.
    ''' </summary>
    Public Sub moConnection_AfterDisconnect(ByVal Sender As Object, ByVal iCloseType As Integer) Handles moConnection.AfterDisconnect
        RaiseEvent AfterDisconnect(Sender, iCloseType)
    End Sub

    Public Sub moConnection_AfterRecieve(ByVal Sender As Object, ByVal sMsg As String) Handles moConnection.AfterRecieve
        RaiseEvent AfterRecieve(Sender, sMsg)
    End Sub

    Public Sub moConnection_AfterSend(ByVal Sender As Object, ByVal sMsg As String) Handles moConnection.AfterSend
        RaiseEvent AfterSend(Sender, sMsg)
    End Sub

    Public Sub moConnection_BeforeDisconnect(ByVal Sender As Object, ByRef bCancel As Boolean) Handles moConnection.BeforeDisconnect
        ' bCancel is passed on ByRef, so a listener that sets it to True cancels the disconnect in
        ' the connection itself.
        RaiseEvent BeforeDisconnect(Sender, bCancel)
    End Sub

    Public Sub moConnection_BeforeSend(ByVal Sender As Object, ByVal sMsg As String, ByRef bCancel As Boolean) Handles moConnection.BeforeSend
        ' bCancel is passed on ByRef, so a listener setting it to True stops the connection from
        ' sending sMsg.
        RaiseEvent BeforeSend(Sender, sMsg, bCancel)
    End Sub

End Class
End Namespace
