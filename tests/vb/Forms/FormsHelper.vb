Imports System.Windows.Forms
Imports System.IO
Imports System.Net
Imports bravovel.globals.shared.Cryptography
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.database.connectors.mssql
Imports renralin.framework
Imports renralin.framework.users
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' The forms' tests: the app.box database "forms001" (db\base.sql) with its Office Line database
    ''' "forms001_ol" (stubs/OfficeLine/officeline.sql) on the SQL Server stand-in, or on the server
    ''' that MSSQL_STANDIN names; and what a user's clicks do to the dialogs a form opens.
    ''' </summary>
    Friend Module FormsHelper

        Friend ReadOnly sServer As String = If(Environment.GetEnvironmentVariable("MSSQL_STANDIN"), "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!")
        Friend ReadOnly sRoot As String = Path.GetDirectoryName(Path.GetDirectoryName(GetType(FormsHelper).Assembly.Location))
        Private mbConnected As Boolean

        Friend Function oSettings(sDatabase As String) As clsDatabaseSettings
            Return New clsDatabaseSettings(sServer & ";ServerSystem:=MSSQL;Database:=" & sDatabase & ";")
        End Function

        ''' <summary>
        ''' Creates both databases (once) and connects them, with user 1 signed in; again for each
        ''' test, since other tests connect the console's globals elsewhere.
        ''' </summary>
        Friend Sub Connect()
            goData.RegisterDatabaseSystem("MSSQL", New clsMSSQLConnector())
            If Not mbConnected Then
                Dim oMaster As New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), oSettings("master").ToString())
                oMaster.bExecSQL("DROP DATABASE IF EXISTS forms001_ol")
                oMaster.bExecSQL("DROP DATABASE IF EXISTS forms001")
                Assert.True(oMaster.bExecSQL("CREATE DATABASE forms001"))
                Assert.True(oMaster.bExecSQL("CREATE DATABASE forms001_ol"))
                oMaster.Close()
                Dim oOL As New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), oSettings("forms001_ol").ToString())
                Assert.True(oOL.bExecSQLScript("officeline.sql", Path.Combine(sRoot, "stubs", "OfficeLine")))
                oOL.Close()

                Assert.True(goData.gbConnect(oSettings("forms001")))
                Assert.True(goData.oAppData.bExecSQLScript("base.sql", Path.Combine(sRoot, "001_renralinconsoleshared", "src", "db")))
                Dim oCrypto As New clsTripleDES("ApplicationFramework#001", "$crypt#2")
                Dim oStandIn As clsDatabaseSettings = oSettings("master")
                gbWriteRegistry("OLDB", "Server", oStandIn.sServer)
                gbWriteRegistry("OLDB", "Database", "forms001_ol")
                gbWriteRegistry("OLDB", "User", oCrypto.Encrypt(oStandIn.sUser))
                gbWriteRegistry("OLDB", "Password", oCrypto.Encrypt(oStandIn.sPassword))
                Assert.True(goData.oAppData.bExecSQL("INSERT INTO SYS_Users (UserID, LoginName, UserName, Kuerzel) VALUES (1, 'tester', 'Test Nutzer', 'TN')"))
                mbConnected = True
            End If
            Assert.True(goData.gbConnect(oSettings("forms001")))
            Assert.NotNull(goData.oOLData)
            goUserData = New clsUser(1)
        End Sub

        ''' <summary>
        ''' Once a form whose type name is sType (or, with Nothing, a message box) opens, runs the
        ''' action on it, as the user would answer it; the action returns False to wait for the next one.
        ''' </summary>
        Friend Sub OnDialog(sType As String, oAction As Func(Of Form, Boolean))
            Dim oTimer As New Timer With {.Interval = 100}
            AddHandler oTimer.Tick,
                Sub()
                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(
                        Function(f) f.Visible AndAlso If(sType Is Nothing, f.GetType().Name = "MessageBoxForm", f.GetType().Name = sType))
                    If oForm Is Nothing Then Return
                    oTimer.Stop()
                    If Not oAction(oForm) Then oTimer.Start() Else oTimer.Dispose()
                End Sub
            oTimer.Start()
        End Sub

        ''' <summary>Answers the next message box with the button that has the text sButton, and keeps its text.</summary>
        Friend Sub AnswerMessage(sButton As String, Optional oTexts As List(Of String) = Nothing)
            OnDialog(Nothing,
                Function(f)
                    If oTexts IsNot Nothing Then oTexts.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                    ' A message box of another thread is answered on its thread.
                    f.Invoke(Sub() AllControls(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sButton).PerformClick())
                    Return True
                End Function)
        End Sub

        ''' <summary>Closes what a failed test left open.</summary>
        Friend Sub CloseAll()
            For Each oForm As Form In Application.OpenForms.Cast(Of Form).Reverse().ToArray()
                oForm.Dispose()
            Next
        End Sub

        Friend Function AllControls(oParent As Control) As IEnumerable(Of Control)
            Return oParent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
        End Function

        ''' <summary>Shows the form and lets it lay itself out.</summary>
        Friend Sub Show(oForm As Form)
            oForm.Show()
            Pump()
            Assert.True(oForm.Visible)
            Assert.True(AllControls(oForm).Any(Function(c) c.Visible AndAlso c.Width > 0 AndAlso c.Height > 0))
        End Sub

        ''' <summary>Waits, pumping messages, until bDone holds (at most 15 seconds).</summary>
        Friend Function bWaitFor(bDone As Func(Of Boolean)) As Boolean
            Dim dEnd As Date = Now.AddSeconds(15)
            Do Until bDone()
                If Now > dEnd Then Return False
                Pump(50)
            Loop
            Return True
        End Function

        Friend Sub Pump(Optional nMilliseconds As Integer = 200)
            Dim dEnd As Date = Now.AddMilliseconds(nMilliseconds)
            Do
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop While Now < dEnd
        End Sub

    End Module

    ''' <summary>
    ''' The browser engine stand-in, as the console's start picks it (MONO_BROWSER_ENGINE), and one
    ''' small page served on a loopback port, keeping each path asked for; Dispose undoes both.
    ''' </summary>
    Friend Class TestPages
        Implements IDisposable

        Friend ReadOnly Requests As New List(Of String)
        Private ReadOnly moListener As New HttpListener
        Private ReadOnly msEngine As String = Path.Combine(Application.StartupPath, "mono-webkit.dll")
        Private ReadOnly mbEngine As Boolean = Not File.Exists(msEngine)

        Friend Sub New(nPort As Integer)
            If mbEngine Then File.Copy(Path.Combine(sRoot, "bin", "mono-webkit.dll"), msEngine)
            Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", "webkit")
            moListener.Prefixes.Add("http://127.0.0.1:" & nPort & "/")
            moListener.Start()
            moListener.BeginGetContext(AddressOf Answer, Nothing)
        End Sub

        Private Sub Answer(r As IAsyncResult)
            Dim oContext As HttpListenerContext
            Try
                oContext = moListener.EndGetContext(r)
            Catch ex As Exception
                Return
            End Try
            SyncLock Requests
                Requests.Add(oContext.Request.Url.AbsolutePath)
            End SyncLock
            Dim abPage = Text.Encoding.UTF8.GetBytes("<html><head><title>Startseite der Tests</title></head><body>Willkommen</body></html>")
            oContext.Response.OutputStream.Write(abPage, 0, abPage.Length)
            oContext.Response.Close()
            moListener.BeginGetContext(AddressOf Answer, Nothing)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            moListener.Close()
            Environment.SetEnvironmentVariable("MONO_BROWSER_ENGINE", Nothing)
            If mbEngine Then File.Delete(msEngine)
        End Sub

    End Class

End Namespace
