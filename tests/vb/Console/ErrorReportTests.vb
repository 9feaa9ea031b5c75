Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports renralin.console.shared.ExceptionHandling
Imports Xunit

Namespace ConsoleShared

    ''' <summary>The error report's text, and its POST to the bug tracker.</summary>
    Public Class ErrorReportTests

        <Fact>
        Public Sub ErrorReport_TextAndPost()
            ' A nested exception, so the report text must carry both the outer and the inner
            ' message.
            Dim oError As New InvalidOperationException("außen", New ArgumentException("innen"))
            Dim sText As String = ExceptionHandler.CreateExceptionText(oError)
            ' The outer message opens the text on its own CRLF-ended line, and the inner message
            ' follows on a line of its own.
            Assert.StartsWith("Exception Message: außen" & vbCrLf, sText)
            Assert.Contains(vbCrLf & "Inner Exception Message: innen", sText)

            ' The machine's proxy setting leads the tracker's address to a listener on this machine.
            Dim oTracker As New TcpListener(IPAddress.Loopback, 0)
            ' Port 0 lets the operating system choose a free port; the proxy address below reads
            ' the chosen port from LocalEndpoint.
            oTracker.Start()
            ' A one-connection HTTP server on a background task: it reads one request, answers it,
            ' and returns the raw request text for the asserts.
            Dim tRequest = Task.Run(Function()
                                        Using oClient = oTracker.AcceptTcpClient(), oStream = oClient.GetStream()
                                            Dim abBuffer(65535) As Byte, sRequest As String = ""
                                            Do
                                                sRequest &= Encoding.UTF8.GetString(abBuffer, 0, oStream.Read(abBuffer, 0, abBuffer.Length))
                                            Loop Until sRequest.Contains(vbCrLf & vbCrLf) AndAlso sRequest.Length - sRequest.IndexOf(vbCrLf & vbCrLf) - 4 >= CInt(Text.RegularExpressions.Regex.Match(sRequest, "Content-Length: (\d+)").Groups(1).Value)
                                            ' A fixed 200 reply with Connection: close, so the
                                            ' client does not wait for more data on the socket.
                                            Dim abAnswer = Encoding.ASCII.GetBytes("HTTP/1.1 200 OK" & vbCrLf & "Content-Length: 2" & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & "OK")
                                            oStream.Write(abAnswer, 0, abAnswer.Length)
                                            Return sRequest
                                        End Using
                                    End Function)
            ' The default proxy is process-wide, so it is saved here and restored in Finally;
            ' otherwise later tests would keep sending through the stopped listener.
            Dim oProxy As IWebProxy = WebRequest.DefaultWebProxy
            ' Requests sent through a proxy carry the full target URI in their request line, which
            ' is why the assert below expects the tracker's absolute address after POST.
            WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & CType(oTracker.LocalEndpoint, IPEndPoint).Port)
            Try
                ExceptionHandler.SendBug(New BugScoutSettings("Absturz", sText, True))
            Finally
                WebRequest.DefaultWebProxy = oProxy
                oTracker.Stop()
            End Try

            ' The body is form-encoded: "+" is turned into a space before percent-decoding, so the
            ' asserts compare plain text.
            Dim sPost As String = Uri.UnescapeDataString(tRequest.Result.Replace("+", " "))
            Assert.StartsWith("POST http://bugtracker.example/scoutSubmit.asp", sPost)
            Assert.Contains("ScoutProject=Automatisierte Fehlermeldungen&ScoutArea=app.box&Description=Absturz", sPost)
            Assert.Contains("Inner Exception Message: innen", sPost)
            Assert.Contains("ForceNewBug=1", sPost)
        End Sub

    End Class

End Namespace
