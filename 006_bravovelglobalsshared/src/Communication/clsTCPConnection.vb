Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Namespace Communication
    Public Class clsTCPConnection
        Private moClient As TcpClient
        Private moConnectionID As Guid
        Private moIPAddress As IPAddress
        Private mbOpen As Boolean = False
        Private mbLocalClose As Boolean = False
        Private moThread As Thread
        ''' <summary>
        ''' Handlers of these events run on the thread that raised them; for AfterRecieve and
        ''' reader-side AfterDisconnect that is the background reader, not the UI thread.
        ''' </summary>
        Public Event AfterDisconnect(ByVal Sender As Object, ByVal iCloseType As Int32) 'iCloetype: 0 = After normal close; 1 = after error occured; 2 = Client closed connection
        Public Event AfterRecieve(ByVal Sender As Object, ByVal sMsg As String)
        Public Event AfterSend(ByVal Sender As Object, ByVal sMsg As String)
        Public Event BeforeDisconnect(ByVal Sender As Object, ByRef bCancel As Boolean)
        Public Event BeforeSend(ByVal Sender As Object, ByVal sMsg As String, ByRef bCancel As Boolean)


        ''' <summary>
        ''' Reading starts with StartReading, once the caller has attached its handlers, so data
        ''' that arrives at once is not raised with no listener.
        ''' </summary>
        Public Sub New(ByVal oClient As TcpClient)
            moConnectionID = Guid.NewGuid()
            moClient = oClient
            mbOpen = True
            moThread = New Thread(AddressOf mHandleClientComm)
        End Sub

        ''' <summary>
        ''' Starts reading on its own thread.
        ''' </summary>
        Friend Sub StartReading()
            moThread.Start()
        End Sub

        Public ReadOnly Property LocalIPAddress As IPAddress
            Get
                Dim oEndPoint As IPEndPoint
                oEndPoint = moClient.Client.LocalEndPoint
                Return oEndPoint.Address
            End Get
        End Property

        Public ReadOnly Property LocalPort As Int32
            Get
                Dim oEndPoint As IPEndPoint
                oEndPoint = moClient.Client.LocalEndPoint
                Return oEndPoint.Port
            End Get
        End Property

        Public ReadOnly Property RemoteIPAddress As IPAddress
            Get
                Dim oEndPoint As IPEndPoint
                oEndPoint = moClient.Client.RemoteEndPoint
                Return oEndPoint.Address
            End Get
        End Property

        Public ReadOnly Property RemotePort As Int32
            Get
                Dim oEndPoint As IPEndPoint
                oEndPoint = moClient.Client.RemoteEndPoint
                Return oEndPoint.Port
            End Get
        End Property

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return mbOpen
            End Get
        End Property

        Public ReadOnly Property ConnectionID As Guid
            Get
                Return moConnectionID
            End Get
        End Property

        Public Sub Disconnect()
            Dim bCancel As Boolean = False
            ' A handler can set bCancel to keep the connection open; nothing below runs then.
            RaiseEvent BeforeDisconnect(Me, bCancel)
            If Not bCancel Then
                ' Cleared first so the reader loop ends if it gets past its blocking Read.
                mbOpen = False
                mbLocalClose = True
                Try
                    If Thread.CurrentThread IsNot moThread Then moThread.Abort()
                Catch ex As Exception
                End Try
                moClient.Close()
                ' Close type 0 always marks a disconnect asked for locally.
                RaiseEvent AfterDisconnect(Me, 0)
            End If
        End Sub

        Public Sub Send(sMsg As String)
            Dim moStream As NetworkStream
            Dim moASCIIEncoding As ASCIIEncoding
            Dim bCancel As Boolean = False
            ' While closed, or with no client, the message is silently dropped and no events are
            ' raised.
            If mbOpen And moClient IsNot Nothing Then
                ' sMsg is ByVal, so a handler can cancel the send but cannot change the text that
                ' is written.
                RaiseEvent BeforeSend(Me, sMsg, bCancel)
                If Not bCancel Then
                    moStream = moClient.GetStream()
                    ' ASCII encoding turns each character outside 0-127 into "?", so such text is
                    ' not sent as given.
                    moASCIIEncoding = New ASCIIEncoding()
                    Dim buffer() As Byte = moASCIIEncoding.GetBytes(sMsg)
                    moStream.Write(buffer, 0, buffer.Length)
                    moStream.Flush()
                    RaiseEvent AfterSend(Me, sMsg)
                End If
            End If
        End Sub

        Public Overrides Function ToString() As String
            Dim sTCPConnection As String

            sTCPConnection = "Class: " & Me.GetType().FullName & "; ConnectionID: " & moConnectionID.ToString()
            If moIPAddress IsNot Nothing Then
                sTCPConnection = sTCPConnection & "; Local IP-Address: " & LocalIPAddress.ToString & ":" & LocalPort.ToString & "; Remote ID-Address: " & RemoteIPAddress.ToString & ":" & RemotePort.ToString
            End If

            Return sTCPConnection

        End Function

        ''' <summary>
        ''' Runs until mbOpen is cleared; unless Disconnect has already done so, ends by closing
        ''' the client and raising AfterDisconnect with 0, 1 or 2.
        ''' </summary>
        Private Sub mHandleClientComm()
            Dim oStream As NetworkStream = moClient.GetStream()
            Dim recieveBuffer(4096) As Byte
            Dim iNumberOfBytesRead As Integer
            Dim moASCIIEncoding As New ASCIIEncoding
            Dim iCloseType As Int32 = 0

            '// ASSERT RECEIVED CONTENT IS SMALLER OR EQUAL TO 4096 BYTES
            While mbOpen
                iNumberOfBytesRead = 0
                Try
                    '// READ BYTES FROM NETWORK STREAM INTO A BYTE ARRAY. THE BYTE[] WILL HOLD
                    '// THE CONTENT SENT FROM THE REMOTE CLIENT. iNumberOfBytesRead WILL HOLD
                    '// THE NUMBER OF BYTES SENT FROM THE REMOTE CLIENT.
                    iNumberOfBytesRead = oStream.Read(recieveBuffer, 0, 4096)
                Catch
                    '// SOMETHING WENT WRONG. WE SHOULD LOG THIS BUT FOR NOW WE ARE
                    '// JUST GOING TO KILL THE CLIENT SOCKET BY LEAVING THE WHILE LOOP.
                    mbOpen = False
                    iCloseType = 1
                End Try

                ' A Read of zero bytes without an exception means the remote side closed the
                ' connection.
                If iCloseType = 0 AndAlso iNumberOfBytesRead = 0 Then
                    '// CONNECTION WAS CLOSED BACK DOWN
                    mbOpen = False
                    iCloseType = 2
                End If

                ' Only a read that returned data and did not fail reaches the event.
                If iCloseType = 0 Then
                    '// CONVERTS THE BYTE[] TO A STRING
                    RaiseEvent AfterRecieve(Me, moASCIIEncoding.GetString(recieveBuffer, 0, iNumberOfBytesRead))
                End If
            End While
            If Not mbLocalClose Then
                moClient.Close()
                RaiseEvent AfterDisconnect(Me, iCloseType)
            End If
        End Sub

    End Class
End Namespace
