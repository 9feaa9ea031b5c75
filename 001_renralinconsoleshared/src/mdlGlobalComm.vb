' Sends e-mail through a chain of overloads that fill in empty CC, BCC and reply address and the
' port, while the shortest ones read server, port, login, decrypted password and sender from the
' registry section System/SMTP/Administration. Every SMTP path ends in
' gbSendMailWithAttachmentWaited, which retries once, and then in SendAsyncMail. SendAsyncMail
' builds the mail model and parks it with the server values in module fields. It then starts
' SendMail on a worker thread, which merges those values with the database-stored settings through
' GetSettingsProvider, while the calling thread pumps window messages until the worker reports. A
' separate path drives the local Outlook through COM to list draft subjects and to send mails,
' optionally copied from a draft used as a template.
Imports System
Imports System.Net.Sockets
Imports renralin.framework

Imports bravovel.globals.[shared].Cryptography
Imports bravovel.globals.[shared].Communication
Imports bravovel.globals.[shared].Misc
Imports System.Net.Mail
Imports System.Threading
Imports System.Text
Imports System.Windows.Forms
Imports Belrevex.MailSystem.Core

Public Module mdlGlobalComm

#Region "Declarations"
    Public gsConnectionIP As String = ""
    Public gnConsoleMode As ConsoleMode = ConsoleMode.CM_None

    Public goListenerThread As Thread
    Public goTcpClient As clsTCPClient

    ''' <summary>
    ''' CM_None (0) is the starting value of gnConsoleMode; the numbers are fixed, so stored or
    ''' compared values keep their meaning.
    ''' </summary>
    Public Enum ConsoleMode
        CM_None = 0
        CM_Workstation = 1              ' Einzelplatzmodus
        CM_Network = 2                  ' Netzmodus
        CM_Network_Disconncted = 3      ' Unterbrochener Netzmodus
        CM_Network_Only = 4             ' Nur verbundener Netzmodus
    End Enum
#End Region


#Region "E-Mail"


    ''' <summary>
    ''' These short overloads pass empty CC and BCC strings and end in the registry-reading
    ''' overload; without a ByRef ex they hand on a local that the caller never sees.
    ''' </summary>
    Public Function gbSendMail(ByVal sRecipients As String, ByVal sSubject As String, ByVal sMailBody As String) As Boolean
        Return gbSendMail(sRecipients, "", "", sSubject, sMailBody)
    End Function

    Public Function gbSendMail(ByVal sRecipients As String, ByVal sCC As String, ByVal sSubject As String, ByVal sMailBody As String) As Boolean
        Return gbSendMail(sRecipients, sCC, "", sSubject, sMailBody)
    End Function

    ''' <summary>
    ''' Because the retry path throws on a second failure, every SMTP overload here returns True or
    ''' raises an exception.
    ''' </summary>
    Public Function gbSendMail(ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String) As Boolean
        Dim ex As Exception = Nothing
        Return gbSendMail(sRecipients, sCC, sBCC, sSubject, sMailBody, ex)
    End Function

    Public Function gbSendMail(ByVal sRecipients As String, ByVal sSubject As String, ByVal sMailBody As String, ByRef ex As Exception) As Boolean
        Return gbSendMail(sRecipients, "", "", sSubject, sMailBody, ex)
    End Function

    Public Function gbSendMail(ByVal sRecipients As String, ByVal sCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByRef ex As Exception) As Boolean
        Return gbSendMail(sRecipients, sCC, "", sSubject, sMailBody, ex)
    End Function

    ''' <summary>
    ''' Forwards an empty BCC to the registry-reading attachment overload.
    ''' </summary>
    Public Function gbSendMailWithAttachment(ByVal sRecipients As String, ByVal sCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByVal files() As String, ByRef ex As Exception) As Boolean
        Return gbSendMailWithAttachment(sRecipients, sCC, "", sSubject, sMailBody, files, ex)
    End Function

    ''' <summary>
    ''' Connection data comes from the registry keys Server, Port, Username, Passwort, Anmeldung,
    ''' From and FromText under System/SMTP/Administration, with "25" as the default port string and
    ''' "0" as the default login flag.
    ''' </summary>
    Public Function gbSendMail(ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByRef ex As Exception) As Boolean
        Dim oCrypt As New clsTripleDES("<CRYPT_KEY>", "<CRYPT_SALT>")
        Dim sServer As String = gsGetRegistry("System", "SMTP", "Administration", "Server", "")
        Dim sPort As String = gsGetRegistry("System", "SMTP", "Administration", "Port", "25")
        Dim nPort = IIf(IsNumeric(sPort), CInt(sPort), 25)
        Dim sUser As String = gsGetRegistry("System", "SMTP", "Administration", "Username", "")
        ' The stored password is decrypted with the same clsTripleDES key and salt that mailcrypt
        ' uses, so a password saved through the database provider decodes here too.
        Dim sPassword As String = oCrypt.Decrypt(gsGetRegistry("System", "SMTP", "Administration", "Passwort", ""))
        ' CInt throws if the stored Anmeldung value is not a number, before any mail is built.
        Dim bLogin As Boolean = gbIntToBool(CInt(gsGetRegistry("System", "SMTP", "Administration", "Anmeldung", "0")))
        Dim sFrom As String = gsGetRegistry("System", "SMTP", "Administration", "From", "")
        Dim sFromText As String = gsGetRegistry("System", "SMTP", "Administration", "FromText", "")

        ' The user name is passed only when the login flag converts to True, while the decrypted
        ' password is passed either way; FromText becomes the sender's display name.
        Return gbSendMail(sServer, IIf(bLogin, sUser, ""), sPassword, sFrom, sFromText, sRecipients, sCC, sBCC, sSubject, sMailBody, ex, nPort)
    End Function

    ''' <summary>
    ''' Reads the same registry settings as the plain registry overload and hands the file paths on,
    ''' so a change to one reading should be matched in the other.
    ''' </summary>
    Public Function gbSendMailWithAttachment(ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByVal files() As String, ByRef ex As Exception) As Boolean
        Dim oCrypt As New clsTripleDES("<CRYPT_KEY>", "<CRYPT_SALT>")
        Dim sServer As String = gsGetRegistry("System", "SMTP", "Administration", "Server", "")
        Dim sPort As String = gsGetRegistry("System", "SMTP", "Administration", "Port", "25")
        Dim nPort = IIf(IsNumeric(sPort), CInt(sPort), 25)
        Dim sUser As String = gsGetRegistry("System", "SMTP", "Administration", "Username", "")
        Dim sPassword As String = oCrypt.Decrypt(gsGetRegistry("System", "SMTP", "Administration", "Passwort", ""))
        Dim bLogin As Boolean = gbIntToBool(CInt(gsGetRegistry("System", "SMTP", "Administration", "Anmeldung", "0")))
        Dim sFrom As String = gsGetRegistry("System", "SMTP", "Administration", "From", "")
        Dim sFromText As String = gsGetRegistry("System", "SMTP", "Administration", "FromText", "")

        Return gbSendMailWithAttachment(sServer, IIf(bLogin, sUser, ""), sPassword, sFrom, sFromText, sRecipients, sCC, sBCC, sSubject, sMailBody, files, ex, nPort)
    End Function

    ''' <summary>
    ''' Overloads with an explicit server but no port reach the final gbSendMail, whose optional
    ''' smtpPort then gives 25.
    ''' </summary>
    Public Function gbSendMail(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String) As Boolean
        Dim ex As Exception = Nothing
        Return gbSendMail(sServer, sUser, sPassword, sFrom, "", "", sRecipients, sCC, sBCC, sSubject, sMailBody, ex)
    End Function

    Public Function gbSendMail(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sFromText As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String) As Boolean
        Dim ex As Exception = Nothing
        Return gbSendMail(sServer, sUser, sPassword, sFrom, sFromText, "", sRecipients, sCC, sBCC, sSubject, sMailBody, ex)
    End Function

    Public Function gbSendMail(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sFromText As String, ByVal sReply As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String) As Boolean
        Dim ex As Exception = Nothing
        Return gbSendMail(sServer, sUser, sPassword, sFrom, sFromText, sReply, sRecipients, sCC, sBCC, sSubject, sMailBody, ex)
    End Function

    Public Function gbSendMail(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByRef ex As Exception) As Boolean
        Return gbSendMail(sServer, sUser, sPassword, sFrom, "", "", sRecipients, sCC, sBCC, sSubject, sMailBody, ex)
    End Function

    ''' <summary>
    ''' Forwards an empty reply address, so GetSettingsProvider later falls back to the stored Reply
    ''' value.
    ''' </summary>
    Public Function gbSendMail(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sFromText As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByRef ex As Exception, ByVal port As Integer) As Boolean
        Return gbSendMail(sServer, sUser, sPassword, sFrom, sFromText, "", sRecipients, sCC, sBCC, sSubject, sMailBody, ex, port)
    End Function

    Public Function gbSendMailWithAttachment(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sFromText As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByVal files() As String, ByRef ex As Exception, ByVal port As Integer) As Boolean
        Return gbSendMailWithAttachment(sServer, sUser, sPassword, sFrom, sFromText, "", sRecipients, sCC, sBCC, sSubject, sMailBody, files, ex, port)
    End Function

    ''' <summary>
    ''' Versendet EMail.
    ''' </summary>
    ''' <param name="sServer">Server</param>
    ''' <param name="sUser">Benutzername</param>
    ''' <param name="sPassword">Passwort</param>
    ''' <param name="sFrom">Absenderadresse</param>
    ''' <param name="sFromText">Absendertext</param>
    ''' <param name="sRecipients">EMail Empfänger (',' oder ';' delimited)</param>
    ''' <param name="sCC">EMail Kopie an</param>
    ''' <param name="sBCC">EMail versteckte Kopie an</param>
    ''' <param name="sSubject">Betreff</param>
    ''' <param name="sMailBody">Mailtext</param>
    ''' <param name="ex">Exception Fehlerobjekt</param>
    ''' <returns>Boolean</returns>
    Public Function gbSendMail(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sFromText As String, ByVal sReply As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByRef ex As Exception, Optional ByVal smtpPort As Integer = 25) As Boolean
        ' A plain mail is the attachment path with files set to Nothing, which SendAsyncMail
        ' treats as no attachments.
        Return gbSendMailWithAttachment(sServer, sUser, sPassword, sFrom, sFromText, sReply, sRecipients, sCC, sBCC, sSubject, sMailBody, Nothing, ex, smtpPort)
    End Function

    ''' <summary>
    ''' Builds a provider over APP_Registry rows with the fixed token 0\*\System\SMTP and maps each
    ''' library setting name to the registry key used above, e.g. SMTPPassword reads the row whose
    ''' Property is Administration\Passwort.
    ''' </summary>
    Private Function GetSettingsProvider(overrideFrom As String, Optional handedIn As Provider.SimpleSettingsProvider = Nothing) As Belrevex.MailSystem.Core.Contracts.ISettingsProvider
        Dim settings = New Provider.DBSettingsProvider(goData.oAppData.oConnection)
        ' Inserted rows get UserID 0, station '*' and a NULL memo, matching the token the select
        ' and update queries look for.
        settings.QueryInsert = "INSERT INTO [APP_Registry] ([Token], [Property], [UserID], [Station], [RootKey], [Section], [Class], [Key], [Value], [Memo]) VALUES ('0\*\System\SMTP', 'Administration\' + @Key, 0, '*', 'System', 'SMTP', 'Administration', @Key, @Value, NULL)"
        settings.QueryUpdate = "UPDATE [APP_Registry] SET [Value] = @Value WHERE [Token] = '0\*\System\SMTP' AND [Property] = 'Administration\' + @Key"
        settings.QuerySelect = "SELECT TOP 1 [Value] FROM [APP_Registry] WHERE [Token] = '0\*\System\SMTP' AND [Property] = 'Administration\' + @Key"

        settings.Mapping("SMTPServer") = "Server"
        settings.Mapping("SMTPPort") = "Port"
        settings.Mapping("SMTPUserName") = "Username"
        settings.Mapping("SMTPPassword") = "Passwort"
        settings.Mapping("Sender") = "From"
        settings.Mapping("Recipient") = "Reply"
        settings.Mapping("DisplayName") = "FromText"
        ' mailcrypt encrypts and decrypts the stored password with the registry overloads' key and
        ' salt.
        settings.CryptoProvider = New mailcrypt()

        ' With nothing handed in, the database-backed provider is returned unchanged and loads
        ' its values itself.
        If String.IsNullOrWhiteSpace(overrideFrom) AndAlso handedIn Is Nothing Then
            Return settings
        End If

        ' Loads the stored settings once and copies every value into an in-memory provider. Only
        ' Sender and GraphUserName are replaced by the override address, and server, port, login,
        ' sender name and reply address by the values handed in. A setting added to the provider
        ' must also be copied here.
        Dim s = settings.Load()
        Dim overrideSettings = If(handedIn, New Provider.SimpleSettingsProvider With {.DisplayName = s.DisplayName, .SMTPPassword = s.SMTPPassword, .SMTPPort = s.SMTPPort, .SMTPServer = s.SMTPServer, .SMTPUserName = s.SMTPUserName})
        ' Only the reply address falls back to storage when empty; a handed-in provider keeps its
        ' server, port, login and display name even when they are empty.
        If String.IsNullOrWhiteSpace(overrideSettings.Recipient) Then overrideSettings.Recipient = s.Recipient
        overrideSettings.Encoding = s.Encoding
        overrideSettings.GraphAuthority = s.GraphAuthority
        overrideSettings.GraphClientId = s.GraphClientId
        overrideSettings.GraphClientSecret = s.GraphClientSecret
        overrideSettings.GraphUserName = If(String.IsNullOrWhiteSpace(overrideFrom), s.GraphUserName, overrideFrom)
        overrideSettings.IMAPActive = s.IMAPActive
        overrideSettings.IMAPPassword = s.IMAPPassword
        overrideSettings.IMAPPort = s.IMAPPort
        overrideSettings.IMAPServer = s.IMAPServer
        overrideSettings.IMAPSsl = s.IMAPSsl
        overrideSettings.IMAPUserName = s.IMAPUserName
        overrideSettings.LogLevel = s.LogLevel
        overrideSettings.Sender = If(String.IsNullOrWhiteSpace(overrideFrom), s.Sender, overrideFrom)
        overrideSettings.SMTPActive = s.SMTPActive
        overrideSettings.SMTPSsl = s.SMTPSsl
        overrideSettings.Type = s.Type

        Return overrideSettings
    End Function

    ''' <summary>
    ''' Versendet EMail.
    ''' </summary>
    ''' <param name="sServer">Server</param>
    ''' <param name="sUser">Benutzername</param>
    ''' <param name="sPassword">Passwort</param>
    ''' <param name="sFrom">Absenderadresse</param>
    ''' <param name="sFromText">Absendertext</param>
    ''' <param name="sRecipients">EMail Empfänger (',' oder ';' delimited)</param>
    ''' <param name="sCC">EMail Kopie an</param>
    ''' <param name="sBCC">EMail versteckte Kopie an</param>
    ''' <param name="sSubject">Betreff</param>
    ''' <param name="sMailBody">Mailtext</param>
    ''' <param name="ex">Exception Fehlerobjekt</param>
    ''' <returns>Boolean</returns>
    Public Function gbSendMailWithAttachment(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sFromText As String, ByVal sReply As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByVal files() As String, ByRef ex As Exception, Optional ByVal smtpPort As Integer = 25) As Boolean
        Return gbSendMailWithAttachmentWaited(sServer, sUser, sPassword, sFrom, sFromText, sReply, sRecipients, sCC, sBCC, sSubject, sMailBody, files, ex, False, smtpPort)
    End Function

    ''' <summary>
    ''' The second flag allows exactly one retry: a first failure logs warnings, sleeps 5000 ms on
    ''' the calling thread and calls itself with second True; a second failure logs errors, assigns
    ''' ex and throws a new Exception that carries only the original message, so a caller that
    ''' catches still has the original in ex.
    ''' </summary>
    Public Function gbSendMailWithAttachmentWaited(ByVal sServer As String, ByVal sUser As String, ByVal sPassword As String, ByVal sFrom As String, ByVal sFromText As String, ByVal sReply As String, ByVal sRecipients As String, ByVal sCC As String, ByVal sBCC As String, ByVal sSubject As String, ByVal sMailBody As String, ByVal files() As String, ByRef ex As Exception, second As Boolean, Optional ByVal smtpPort As Integer = 25) As Boolean
        Try
            ' The handed-in settings carry only the caller's server values; GetSettingsProvider
            ' adds the remaining stored values to this same object on the worker thread.
            SendAsyncMail(sFrom, sRecipients, sCC, sBCC, sSubject, sMailBody, files, New Provider.SimpleSettingsProvider With {.SMTPServer = sServer, .SMTPPort = smtpPort, .SMTPUserName = sUser, .SMTPPassword = sPassword, .DisplayName = sFromText, .Recipient = sReply})
            Return True
        Catch oEx As Exception
            If second Then
                LogProvider.Error("Es ist ein weiterer Fehler im E-Mail Versand aufgetreten.")
                LogProvider.Error(oEx)
                ex = oEx
                Throw New Exception("Mail-Fehler : " + oEx.Message)
            End If
            If Not second Then
                ' Fehler nur warnen, da meist kurzfristige Netzwerk oder Nameserverprobleme:
                LogProvider.Warn("Es ist ein weiterer Fehler im E-Mail Versand aufgetreten.")
                LogProvider.Warn(oEx)
                LogProvider.Warn("Nach einem Wartezyklus ")
                ' The wait blocks the calling thread, which may be the UI thread, for five seconds
                ' before the retry.
                Threading.Thread.Sleep(5000)
                Return gbSendMailWithAttachmentWaited(sServer, sUser, sPassword, sFrom, sFromText, sReply, sRecipients, sCC, sBCC, sSubject, sMailBody, files, ex, True, smtpPort)
            End If
        End Try
    End Function

    ''' <summary>
    ''' The state for the background send lives in module-level fields. Callers are serialized with
    ''' _async_lock, and _async_busy refuses a second send on the thread that waits for the first,
    ''' so that one send cannot overwrite another's mail or result.
    ''' </summary>
    Private _async_lock As Object = New Object
    Private _async_busy As Boolean
    Private _async_mail As Models.Mail
    Private _async_overridefrom As String
    Private _async_server As Provider.SimpleSettingsProvider
    ''' <summary>
    ''' Reset before each send, set by the worker in its Finally and polled by the calling thread.
    ''' </summary>
    Private _async_done As Boolean
    Private _async_result As Boolean
    Private _async_error As Exception

    ''' <summary>
    ''' Despite its name it returns only after the worker has finished and rethrows the worker's
    ''' exception on failure, so the caller sees a synchronous send.
    ''' </summary>
    Public Sub SendAsyncMail(sFrom As String, sRecipients As String, sCC As String, sBCC As String, sSubject As String, sMailBody As String, files() As String, Optional oServer As Provider.SimpleSettingsProvider = Nothing)
        SyncLock _async_lock
            ' The lock lets the waiting thread in again, through a window message pumped below.
            If _async_busy Then Throw New InvalidOperationException("Es wird bereits eine E-Mail versendet.")
            _async_overridefrom = String.Empty
            _async_done = False
            _async_error = Nothing
            _async_result = False

            Dim oMail As New Models.Mail
            If Not String.IsNullOrWhiteSpace(sRecipients) Then
                ' Addresses are split on ';' and ',' without trimming or dropping empty pieces,
                ' e.g. "a@x; b@y," gives "a@x", " b@y" and "".
                oMail.Recipient = sRecipients.Split({";"c, ","c}).ToList()
            End If
            If Not String.IsNullOrWhiteSpace(sCC) Then
                oMail.RecipientCC = sCC.Split({";"c, ","c}).ToList()
            End If
            If Not String.IsNullOrWhiteSpace(sBCC) Then
                oMail.RecipientBcc = sBCC.Split({";"c, ","c}).ToList()
            End If
            oMail.Subject = sSubject
            Dim body As String = sMailBody
            If Not String.IsNullOrWhiteSpace(body) Then
                Try
                    ' The lines are rejoined with CRLF after stray CR and LF are stripped from
                    ' their ends, and trailing CR/LF is cut from the whole text; if anything here
                    ' fails, the body is sent as given.
                    body = String.Join(vbCrLf, body.Split(Environment.NewLine).Select(Function(line) line.TrimStart(vbCr).TrimStart(vbCr).Trim(vbLf))).TrimEnd(vbCr).TrimEnd(vbCr).TrimEnd(vbLf)
                Catch ex As Exception
                End Try
            End If
            oMail.Body = body

            ' Each file path becomes a Models.Attachment; Nothing or an empty array adds none.
            If files IsNot Nothing AndAlso files.Any() Then
                For Each attachment In files.Select(Function(f) New Models.Attachment(f))
                    oMail.AddAttachment(attachment)
                Next
            End If

            ' The worker reads these fields, so they must be set before the thread starts.
            _async_mail = oMail
            _async_overridefrom = sFrom
            _async_server = oServer

            ' The flag is set after the mail is built and cleared in Finally, so a failed thread
            ' start or wait does not block later sends.
            _async_busy = True
            Try
                Dim t As New Threading.Thread(New Threading.ThreadStart(AddressOf SendMail))
                t.Start()

                ' The loop polls _async_done without sleeping and ends only when the worker's
                ' Finally sets it.
                Do
                    Application.DoEvents()
                Loop Until _async_done
            Finally
                _async_busy = False
            End Try

            ' SendMail's Catch sets _async_error whenever the result is False, so the worker's
            ' exception is rethrown here on the calling thread.
            If Not _async_result Then Throw _async_error
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the worker thread, with the server, port and credentials handed to SendAsyncMail,
    ''' else those of the database settings.
    ''' </summary>
    Public Sub SendMail()
        Try
            ' With no provider handed in and an empty sender, the database-backed provider is used
            ' unchanged; otherwise the handed-in provider is completed from storage.
            Dim p = New MailProvider(GetSettingsProvider(_async_overridefrom, _async_server))
            p.SendMail(_async_mail)
            _async_result = True
        Catch ex As Exception
            _async_error = ex
            _async_result = False
        Finally
            _async_done = True
            _async_mail = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Lists the subjects of the Outlook Drafts folder, which gbSendOutlookMail looks up as
    ''' templates by subject; every item is cast to MailItem, so a draft of another item type
    ''' throws.
    ''' </summary>
    Public Function goGetOutlookTemplates() As List(Of String)
        Dim goApp As New Microsoft.Office.Interop.Outlook.Application
        Dim goNameSpace As Microsoft.Office.Interop.Outlook.NameSpace
        Dim goVorlagenFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
        Dim Result As New List(Of String)


        goNameSpace = goApp.GetNamespace("MAPI")
        goVorlagenFolder = goNameSpace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDrafts)

        goNameSpace.Logon("", "", False, True)

        For Each Cont As Microsoft.Office.Interop.Outlook.MailItem In goVorlagenFolder.Items
            Result.Add(Cont.Subject)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Finds the first draft whose subject equals the template name and returns a copy, leaving the
    ''' draft itself in place; no match or any Outlook error gives Nothing.
    ''' </summary>
    Private Function oGetOutlookTemplate(ByVal Items As Microsoft.Office.Interop.Outlook.Items, ByVal sVorlage As String) As Microsoft.Office.Interop.Outlook.MailItem
        Try
            Dim oVorlage As Microsoft.Office.Interop.Outlook.MailItem = Items.Find("[subject]=""" & sVorlage & """")
            If oVorlage IsNot Nothing Then
                Return oVorlage.Copy
            End If
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Sends through the local Outlook profile: returns False after an error box on any exception,
    ''' False when the named template is missing, and True otherwise, even when the send was
    ''' declined in the debugger.
    ''' </summary>
    Public Function gbSendOutlookMail(ByVal receipient As String, ByVal cc As String, ByVal bcc As String, ByVal subject As String, Optional ByVal vorlage As String = "", Optional ByVal body As String = "", Optional ByVal user As String = "", Optional ByVal password As String = "") As Boolean

        Dim goNameSpace As Microsoft.Office.Interop.Outlook.NameSpace
        Dim goOutboxFolder As Microsoft.Office.Interop.Outlook.MAPIFolder

        Try
            Dim goApp As New Microsoft.Office.Interop.Outlook.Application
            goNameSpace = goApp.GetNamespace("MAPI")
            goOutboxFolder = goNameSpace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderOutbox)

            goNameSpace.Logon(user, password, False, True)

            ' With no template the subject and body parameters are used; with a template its own
            ' subject and body are kept and only the addresses and sent folder are set.
            If vorlage = "" Then
                Dim oOLMail = goOutboxFolder.Items.Add(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
                oOLMail.Subject = subject
                oOLMail.To = receipient
                oOLMail.CC = cc
                oOLMail.BCC = bcc
                oOLMail.Body = body
                oOLMail.SaveSentMessageFolder = goOutboxFolder
                SendMail(oOLMail)
            Else
                Dim goVorlagenFolder As Microsoft.Office.Interop.Outlook.MAPIFolder
                goVorlagenFolder = goNameSpace.GetDefaultFolder(Microsoft.Office.Interop.Outlook.OlDefaultFolders.olFolderDrafts)
                Dim oMail = oGetOutlookTemplate(goVorlagenFolder.Items, vorlage)
                If oMail IsNot Nothing Then
                    oMail.To = receipient
                    oMail.CC = cc
                    oMail.BCC = bcc
                    oMail.SaveSentMessageFolder = goOutboxFolder
                    SendMail(oMail)
                Else
                    ' Without the template no mail is sent.
                    Return False
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(String.Format("Ein Fehler ist beim Versand der Mail aufgetreten.{0}{1}", vbNewLine, ex.Message), Translate("Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' With a debugger attached the mail is sent only when the message box returns OK; otherwise it
    ''' is sent at once.
    ''' </summary>
    Private Sub SendMail(mail As Microsoft.Office.Interop.Outlook.MailItem)
        If Not Debugger.IsAttached OrElse MessageBox.Show("Sie befinden sich im Debug-Modus. Möchten Sie die Mail tatsächlich versenden?", Translate("Debug-Modus.")) = DialogResult.OK Then
            mail.Send()
        End If
    End Sub


    ''' <summary>
    ''' Splits on ';' only and drops empty pieces; an address the collection rejects is skipped,
    ''' e.g. "a@x;bad;b@y" adds a@x and b@y.
    ''' </summary>
    Private Sub mAddRecipients(ByVal oCollection As MailAddressCollection, ByVal sMailAddressList As String)
        Dim asRecipients() As String = sMailAddressList.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
        For Each sAdress As String In asRecipients
            Try
                oCollection.Add(sAdress)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Adapts clsTripleDES to the mail library's crypto contract, so stored settings use the same
    ''' key and salt as the registry overloads.
    ''' </summary>
    Private Class mailcrypt
        Implements Belrevex.MailSystem.Core.Contracts.ICrypoProvider

        Public Function Encrypt(value As String) As String Implements Belrevex.MailSystem.Core.Contracts.ICrypoProvider.Encrypt
            Dim oCrypt As New clsTripleDES("<CRYPT_KEY>", "<CRYPT_SALT>")
            Return oCrypt.Encrypt(value)
        End Function

        Public Function Decrypt(value As String) As String Implements Belrevex.MailSystem.Core.Contracts.ICrypoProvider.Decrypt
            Dim oCrypt As New clsTripleDES("<CRYPT_KEY>", "<CRYPT_SALT>")
            Return oCrypt.Decrypt(value)
        End Function
    End Class

#End Region


End Module
