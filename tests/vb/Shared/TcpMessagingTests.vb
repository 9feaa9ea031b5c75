Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports bravovel.globals.shared.Communication
Imports Xunit

''' <summary>
''' Runs a loopback TCP server and client against each other and checks their events. The test picks
''' a free port and starts the server. It then connects the client in a retry loop and exchanges one
''' message in each direction. Finally the client disconnects, and the test waits until the server
''' has dropped the connection. Events arrive on other threads, so the checks that depend on them go
''' through WaitFor, which polls for up to ten seconds. A second test expects connecting to the
''' wildcard address or to a closed port to fail.
''' </summary>
Public Class TcpMessagingTests

    ''' <summary>
    ''' Binding to port 0 lets the system choose a free port; the listener is stopped again so that
    ''' the server under test can bind that number.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(10)
        ' Polls every 20 ms. The condition is evaluated once more after the loop, so a timeout
        ' fails the test instead of passing silently.
        While Not condition() AndAlso Date.Now < until
            Thread.Sleep(20)
        End While
        Assert.True(condition())
    End Sub

    <Fact>
    Public Sub ServerAndClientExchangeTextWithTheirEvents()
        Dim port As Integer = FreePort()
        Dim server As New clsTCPServer(IPAddress.Loopback, port)
        Dim connected As clsTCPConnection = Nothing
        Dim serverReceived As String = Nothing
        Dim disconnectType As Integer = -1
        ' The handlers only store their arguments; the test thread reads them after WaitFor.
        AddHandler server.AfterClientConnected, Sub(s, c) connected = c
        AddHandler server.AfterRecieved, Sub(s, c, msg) serverReceived = msg
        AddHandler server.AfterClientDisconnected, Sub(s, c, t) disconnectType = t
        server.Start()
        Try
            Dim client As New clsTCPClient(IPAddress.Loopback, port)
            Dim clientReceived As String = Nothing
            AddHandler client.AfterRecieve, Sub(s, msg) clientReceived = msg
            ' Connect is retried inside the poll because the server may not accept connections
            ' right after Start; success is judged by IsConnected.
            WaitFor(Function()
                        Try
                            If Not client.IsConnected Then client.Connect()
                        Catch ex As SocketException
                            ' The server may not listen yet.
                        End Try
                        Return client.IsConnected
                    End Function)
            WaitFor(Function() connected IsNot Nothing)
            Assert.Single(server.Connections)

            client.Send("Hallo Server")
            WaitFor(Function() serverReceived IsNot Nothing)
            Assert.Equal("Hallo Server", serverReceived)

            ' Sending to the client goes through the connection object delivered by
            ' AfterClientConnected, not through the server.
            connected.Send("Hallo Client")
            WaitFor(Function() clientReceived IsNot Nothing)
            Assert.Equal("Hallo Client", clientReceived)

            ' The client closes: the server sees the remote side gone (close type 2).
            client.Disconnect()
            ' The client side sees the disconnect at once, while the server notices it
            ' asynchronously.
            Assert.False(client.IsConnected)
            WaitFor(Function() disconnectType = 2)
            WaitFor(Function() server.Connections.Length = 0)
        Finally
            ' Stop runs even when an assertion above fails, so the port is released; it must
            ' report success.
            Assert.True(server.Stop())
        End Try
        Assert.False(server.IsRunning)
    End Sub

    <Fact>
    Public Sub ClientRefusesTheWildcardAddress()
        ' Call is needed because VB does not accept a New expression followed by a method call as
        ' a statement in a Sub lambda.
        Assert.ThrowsAny(Of Exception)(Sub() Call New clsTCPClient().Connect(IPAddress.Any, 1))
        ' A port where nobody listens is reported, not passed over.
        Assert.Throws(Of SocketException)(Sub() Call New clsTCPClient().Connect(IPAddress.Loopback, FreePort()))
    End Sub

End Class
