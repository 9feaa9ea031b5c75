' Runs a TCP server that accepts clients on a background thread, wraps each one in a
' clsTCPConnection and keeps it in a table keyed by its ConnectionID. Connection events are
' re-raised as server events, with the server as sender and the connection as Client. Start must
' run before any client is accepted. Stop disconnects every client, clears the running flag and
' stops the listener so the accept loop can end.
Imports System.Net
Imports System.Threading
Imports System.Net.Sockets
Namespace Communication
Public Class clsTCPServer


    ' == CLASS VARIBALES =======================================================
    Private moIPAddress As IPAddress
    Private miPort As Integer
    Private moTCPListener As TcpListener
    Private moListenerThread As Thread
    ''' <summary>
    ''' Synchronized Hashtable of clsTCPConnection keyed by ConnectionID (Guid); the listener thread
    ''' adds to it while callers read and remove.
    ''' </summary>
    Private moClients As Hashtable
    ''' <summary>
    ''' Set before the listener thread starts and read on every pass of the accept loop; clearing it
    ''' is what ends that loop.
    ''' </summary>
    Private mbIsRunning As Boolean


    ' == EVENTS ================================================================
    Event AfterStart(ByVal sender As Object)
    Event AfterClientConnected(ByVal Sender As Object, ByVal Client As clsTCPConnection)
    Event AfterClientDisconnected(ByVal Sender As Object, ByVal Client As clsTCPConnection, ByVal iCloseType As Integer)
    Event AfterRecieved(ByVal Sender As Object, ByVal Client As clsTCPConnection, ByVal sMsg As String)
    Event AfterSend(ByVal Sender As Object, ByVal Client As clsTCPConnection, ByVal sMsg As String)


    ' == INSTANCE =============================================================
    Public Sub New(ByVal iPort As Integer)
        Me.New(IPAddress.Any, iPort)
    End Sub
    Public Sub New(ByVal oIPAddress As IPAddress, ByVal iPort As Integer)
        Me.moIPAddress = oIPAddress
        Me.miPort = iPort

        Me.moClients = Hashtable.Synchronized(New Hashtable())
        Me.moTCPListener = Nothing
        Me.mbIsRunning = False

    End Sub


    Public ReadOnly Property IsRunning() As Boolean
        Get
            Return Me.mbIsRunning
        End Get
    End Property
    Public ReadOnly Property IPAddress() As IPAddress
        Get
            Return Me.moIPAddress
        End Get
    End Property
    Public ReadOnly Property Port() As Integer
        Get
            Return Me.miPort
        End Get
    End Property
    Public ReadOnly Property Connections() As clsTCPConnection()
        Get
            ' IPAddress.Any acts as a wildcard in the filtered overload, so this returns every
            ' connection.
            Return Me.Connections(System.Net.IPAddress.Any)
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing for an unknown id rather than throwing.
    ''' </summary>
    Public ReadOnly Property Connections(ByVal oConnectionId As Guid) As clsTCPConnection
        Get
            If Me.moClients.Contains(oConnectionId) = False Then Return Nothing
            Return CType(Me.moClients(oConnectionId), clsTCPConnection)
        End Get
    End Property
    Public ReadOnly Property Connections(ByVal oIPAddress As IPAddress) As clsTCPConnection()
        Get
            Dim oResults As New System.Collections.Generic.List(Of clsTCPConnection)

            ' Writes to a synchronized Hashtable lock the same SyncRoot, so adds and removes
            ' cannot change the table during this enumeration.
            SyncLock Me.moClients.SyncRoot
                Dim oEnumerator As IDictionaryEnumerator = Me.moClients.GetEnumerator()

                While oEnumerator.MoveNext()
                    Dim oClient As clsTCPConnection = CType(oEnumerator.Value, clsTCPConnection)
                    If oClient.RemoteIPAddress.Equals(oIPAddress) Or oIPAddress.Equals(System.Net.IPAddress.Any) Then oResults.Add(oClient)
                End While
            End SyncLock

            Return oResults.ToArray()

        End Get
    End Property


    ' == SERVER COMMANDS =======================================================
    Public Sub Start()

        ' On the first call the listener is only created; the listener thread calls Start on it. A
        ' later call, such as after Stop, restarts the existing listener here.
        If Me.moTCPListener Is Nothing Then
            Me.moTCPListener = New TcpListener(Me.moIPAddress, Me.miPort)
        Else
            Me.moTCPListener.Start()
        End If

        If Me.moTCPListener IsNot Nothing Then
            ' A thread that is already running is kept, so calling Start twice creates no second
            ' accept loop.
            If Me.moListenerThread Is Nothing Then
                Me.mbIsRunning = True
                Me.moListenerThread = New Thread(AddressOf mListenForClients)
                Me.moListenerThread.Name = "TCPCommunicator_Server"
                Me.moListenerThread.Start()
            End If
        Else
            Throw New Exception("TCPListener konnte nicht initialisiert werden")
        End If

    End Sub
    ''' <summary>
    ''' Returns False only when an exception escapes DisconnectAllConnections; failures to stop the
    ''' listener or abort the thread are ignored.
    ''' </summary>
    Public Function [Stop]() As Boolean
        Dim bReturn As Boolean = True

        Try
            If Me.moListenerThread IsNot Nothing Then
                Me.DisconnectAllConnections()
                ' Cleared before the listener stops, so the accept loop ends by itself even where
                ' the abort below does not reach the thread.
                Me.mbIsRunning = False
                Try
                    Me.moTCPListener.Stop()
                    Me.moListenerThread.Abort()
                Catch ex As Exception
                End Try
                Me.moListenerThread = Nothing
            End If
        Catch ex As Exception
            bReturn = False
        End Try

        Return bReturn
    End Function

    ''' <summary>
    ''' Returns False when the id is not in the table. Otherwise it raises AfterClientDisconnected
    ''' with close type 0.
    ''' </summary>
    Public Function DisconnectConnection(ByVal oConnectionId As Guid) As Boolean
        Dim bReturn As Boolean = False

        If Me.moClients.Contains(oConnectionId) Then
            Dim oConnection As clsTCPConnection = CType(Me.moClients(oConnectionId), clsTCPConnection)
            oConnection.Disconnect()
            Me.moClients.Remove(oConnectionId)
            RaiseEvent AfterClientDisconnected(Me, oConnection, 0)
            bReturn = True
        End If

        Return bReturn

    End Function
    Public Sub DisconnectAllConnections()
        Dim oEnumerator As IEnumerator = Me.moClients.GetEnumerator()
        Dim oClient As clsTCPConnection
        Dim iError As Integer = 0

        ' iError moves forward only past a client that still reports IsConnected after Disconnect.
        ' For any other client the index stays put, and the loop depends on the table count
        ' shrinking. Example: with three clients where one keeps its connection, the loop ends
        ' once iError reaches the count left.
        While Me.moClients.Count > 0 And iError < Me.moClients.Count
            oClient = CType(Me.moClients(Me.moClients.Keys(iError)), clsTCPConnection)
            oClient.Disconnect()
            If oClient.IsConnected = True Then iError += 1
        End While

        ' Removes any clients still held, without raising AfterClientDisconnected for them.
        Me.moClients.Clear()

    End Sub

    Private Sub mListenForClients()

        Me.moTCPListener.Start()

        While Me.mbIsRunning

            Dim oNewTcpClient As TcpClient = Nothing
            Dim oClient As clsTCPConnection

            ' AcceptTcpClient blocks. When Stop stops the listener it throws, the error is
            ' swallowed, and the loop re-checks mbIsRunning.
            Try
                oNewTcpClient = Me.moTCPListener.AcceptTcpClient()
            Catch ex As Exception

            End Try

            If oNewTcpClient IsNot Nothing Then

                oClient = New clsTCPConnection(oNewTcpClient)

                ' Handlers are attached before the connection enters the table and before reading
                ' starts, so no receive or disconnect event is missed.
                AddHandler oClient.AfterDisconnect, AddressOf Connection_AfterDisconnect
                AddHandler oClient.AfterRecieve, AddressOf Connection_AfterRecieve
                AddHandler oClient.AfterSend, AddressOf Connection_AfterSend
                Me.moClients.Add(oClient.ConnectionID, oClient)
                ' Raised before StartReading, so subscribers see the connection before any
                ' AfterRecieved for it; this runs on the listener thread.
                RaiseEvent AfterClientConnected(Me, oClient)
                oClient.StartReading()

            End If

        End While

    End Sub

    Private Sub Connection_AfterDisconnect(ByVal Sender As Object, ByVal iCloseType As Integer)
        Dim lpTCPClient As clsTCPConnection = CType(Sender, clsTCPConnection)

        ' The guard means a connection already removed from the table raises no second disconnect
        ' event from this handler.
        If Me.moClients.ContainsKey(lpTCPClient.ConnectionID) Then
            Me.moClients.Remove(lpTCPClient.ConnectionID)
            RaiseEvent AfterClientDisconnected(Me, lpTCPClient, iCloseType)
        End If

    End Sub
    ''' <summary>
    ''' The sender is swapped for the server, and the connection is passed as the Client argument.
    ''' </summary>
    Private Sub Connection_AfterRecieve(ByVal Sender As Object, ByVal sMsg As String)
        RaiseEvent AfterRecieved(Me, CType(Sender, clsTCPConnection), sMsg)
    End Sub
    Private Sub Connection_AfterSend(ByVal Sender As Object, ByVal sMsg As String)
        RaiseEvent AfterSend(Me, CType(Sender, clsTCPConnection), sMsg)
    End Sub

End Class
End Namespace
