Imports System.IO
Imports System.Windows.Forms
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace ConsoleShared

    ''' <summary>Documents, links, user filters and mail of part 001, through the stand-ins.</summary>
    Public Class ConsoleDataTests

        ''' <summary>
        ''' xUnit builds a new instance for each test, so every test begins with emptied tables and
        ''' user 1 signed in again.
        ''' </summary>
        Public Sub New()
            Prepare()
        End Sub

        <Fact>
        Public Sub Document_SavedAttachedUpdatedRestoredAndRemoved()
            ' A fresh folder for each run keeps the file names that the document and its restore
            ' use from clashing with earlier runs.
            Dim sDir As String = Path.Combine(Path.GetTempPath(), "p001doc_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sDir)
            Dim oDoc As New clsDocument With {.sTitel = "Angebot", .sAutor = "mm", .sDateiPfad = sDir, .sDateiName = "Angebot.txt"}
            ' Without its file nothing is saved, and the document stays new for the next try.
            Assert.False(oDoc.bSave())
            ' The file is written only after the failed save. The byte 250 checks that the restore
            ' returns the raw bytes unchanged.
            File.WriteAllBytes(Path.Combine(sDir, "Angebot.txt"), {1, 2, 3, 250})
            Assert.True(oDoc.bSave())
            Assert.True(oDoc.lDokID > 0)

            Dim oLinks As New clsAttachedDocuments("clsKontakteintrag", "5")
            ' The first link gets index 0. Adding the same document again returns -1, and a list
            ' read fresh from the database still counts one link, so the duplicate was not stored.
            Assert.Equal(0, oLinks.Add(oDoc))
            Assert.Equal(-1, oLinks.Add(oDoc))
            Assert.Equal(1, New clsAttachedDocuments("clsKontakteintrag", "5").Count)

            Dim oOpen As New clsDocument(oDoc.lDokID)
            Assert.True(oOpen.bValid)
            ' The count reflects the single link made above.
            Assert.Equal(1L, oOpen.lCountAttached)
            oOpen.sTitel = "Angebot 2"
            Assert.True(oOpen.bSave())
            Assert.Equal("Angebot 2", New clsDocument(oDoc.lDokID).sTitel)
            ' Angebot.txt still lies in the folder. The assertion below therefore expects the
            ' restored copy under the numbered name Angebot(1).txt.
            Assert.True(oOpen.bRestoreDocument())
            Assert.Equal({1, 2, 3, 250}, File.ReadAllBytes(Path.Combine(sDir, "Angebot(1).txt")).Select(Function(b) CInt(b)))

            Dim oAttached As New clsAttachedDocuments("clsKontakteintrag", "5")
            ' The link is removed first. Only afterwards is the document itself removed, and after
            ' that it can no longer be loaded as valid.
            Assert.True(oAttached.bRemove(oAttached(0), 0, False))
            Assert.Equal(0, New clsAttachedDocuments("clsKontakteintrag", "5").Count)
            Assert.True(oOpen.bRemove())
            Assert.False(New clsDocument(oDoc.lDokID).bValid)
            Directory.Delete(sDir, True)
        End Sub

        <Fact>
        Public Sub Link_AndUserFilter_FromTheDatabase()
            ' A link row with ObjectID 0 and UserID 0 for the token "Web".
            goData.oAppData.bExecSQL("INSERT INTO DAT_Links (ClassID, Token, ObjectID, UserID, Linkbeschriftung, Link) VALUES ('clsKunde', 'Web', 0, 0, 'Homepage', 'http://localhost/')")
            Dim oLabel As New LinkLabel With {.Text = "leer"}
            gSetLink(oLabel, "clsKunde", "Web")
            ' The row's caption becomes the label's text and its target becomes the Tag.
            Assert.Equal({"Homepage", "http://localhost/"}, {oLabel.Text, CStr(oLabel.Tag)})
            gSetLink(oLabel, "clsKunde", "Mail")
            ' No row has the token "Mail". The label keeps the caption from before instead of
            ' being reset.
            Assert.Equal("Homepage", oLabel.Text)

            ' A filter stored for user 1 alone is returned as it stands.
            gbWriteRegistry(1, "*", "User", "OLViewer\Berechtigungen", "Administration", "Filter", "Kunden", "Ort = 'Bonn'")
            Assert.Equal("Ort = 'Bonn'", gsGetUserFilter(1))
            gbWriteRegistry(10, "*", "Group", "OLViewer\Berechtigungen", "Administration", "Filter", "Vertrieb", "Land = 'DE'")
            gbWriteRegistry("System", "OLViewer\Berechtigungen", "Administration", "Filter", "0")
            ' With the group filter of group 10 added, the result joins the user's filter and the
            ' group part with AND. Each part is wrapped in parentheses.
            Assert.Equal("(Ort = 'Bonn') AND ((Land = 'DE'))", gsGetUserFilter(1))
            goData.oAppData.bExecSQL("UPDATE SYS_Users SET Chef = 1")
            ' Once the user is marked Chef, no filter applies and the result is empty.
            Assert.Equal("", gsGetUserFilter(1))
        End Sub

        <Fact>
        Public Sub Mail_WithAttachment_ReachesTheSmtpSink()
            ' The SMTP sink stores each received message as an .eml file in this folder. The
            ' environment variable can point elsewhere.
            Dim sSink As String = If(Environment.GetEnvironmentVariable("SMTPSINK_DIR"), "/tmp/smtpsink")
            gbWriteRegistry("System", "SMTP", "Administration", "Server", "127.0.0.1")
            gbWriteRegistry("System", "SMTP", "Administration", "Port", If(Environment.GetEnvironmentVariable("SMTPSINK_PORT"), "2525"))
            gbWriteRegistry("System", "SMTP", "Administration", "From", "console@example.test")
            Dim sFile As String = Path.Combine(Path.GetTempPath(), "Bericht_p001.txt")
            File.WriteAllText(sFile, "Anhang")
            ' A new subject each run lets the search below pick this message out of files that
            ' earlier runs left in the folder.
            Dim sSubject As String = "Test " & Guid.NewGuid.ToString("N")
            Dim oError As Exception = Nothing

            Assert.True(gbSendMailWithAttachment("kunde@example.test", "", sSubject, "Hallo", {sFile}, oError))

            ' Single fails if no message or more than one message carries the subject.
            Dim sMail As String = Directory.GetFiles(sSink, "*.eml").Select(Function(f) File.ReadAllText(f)).Single(Function(t) t.Contains(sSubject))
            Assert.Contains("kunde@example.test", sMail)
            Assert.Contains("Bericht_p001.txt", sMail)
            ' The body "Hallo" in base64, without a byte-order mark before it.
            Assert.Contains(vbCrLf & "SGFsbG8=" & vbCrLf, sMail)
            ' Without a recipient the mail server refuses the mail.
            Assert.Throws(Of Exception)(Function() gbSendMail("", "Leer " & sSubject, "Hallo", oError))
        End Sub

        <Fact>
        Public Sub Mail_ToAGivenServer_CarriesTheSendersName()
            Dim sSink As String = If(Environment.GetEnvironmentVariable("SMTPSINK_DIR"), "/tmp/smtpsink")
            Dim sSubject As String = "Test " & Guid.NewGuid.ToString("N")

            ' The database names no mail server: the server and port handed in are used. A second
            ' send, started from a window message that the wait pumps, fails and leaves this one.
            Dim nPort As Integer = CInt(If(Environment.GetEnvironmentVariable("SMTPSINK_PORT"), "2525"))
            ' Set inside the queued callback. It can only be true if that callback ran while the
            ' send below was still waiting.
            Dim bSecondFailed As Boolean
            Using oControl As New Control
                ' BeginInvoke needs the control's window handle and throws without it, so the
                ' handle is created first.
                oControl.CreateControl()
                oControl.BeginInvoke(New Action(Sub()
                                                    Try
                                                        ' Besides the subject, this call passes the server,
                                                        ' sender address, sender name, recipient, body and
                                                        ' port explicitly. The subject contains sSubject, so
                                                        ' the search below would find two messages if this
                                                        ' send had gone through.
                                                        gbSendMail("127.0.0.1", "", "", "console@example.test", "Vertrieb", "kunde@example.test", "", "", "Zweite " & sSubject, "Hallo", Nothing, nPort)
                                                    Catch
                                                        bSecondFailed = True
                                                    End Try
                                                End Sub))
                Assert.True(gbSendMail("127.0.0.1", "", "", "console@example.test", "Vertrieb", "kunde@example.test", "", "", sSubject, "Hallo", Nothing, nPort))
            End Using
            Assert.True(bSecondFailed)

            Dim sMail As String = Directory.GetFiles(sSink, "*.eml").Select(Function(f) File.ReadAllText(f)).Single(Function(t) t.Contains(sSubject))
            Assert.Contains("Subject: " & sSubject, sMail)
            ' The sender name handed in appears as the quoted display name of the From header.
            Assert.Contains("From: ""Vertrieb"" <console@example.test>", sMail)
            ' Through Outlook, a template that is not there sends nothing and says so.
            Assert.False(gbSendOutlookMail("kunde@example.test", "", "", sSubject, "Fehlt"))
        End Sub

        <Fact>
        Public Sub Durations_ConvertedAndParsed()
            ' Two days of 8 hours are 2 × 8 × 60 = 960 minutes, and 1.5 hours are 90 minutes.
            Assert.Equal(960.0, gnCalculateMinutes(2, "t"c, 8))
            Assert.Equal(90.0, gnCalculateMinutes(1.5, "h"c, 8))
            ' The reverse direction: 90 minutes shown in hours is 1.5.
            Assert.Equal(1.5, gnFormatDauer(90, "h"c))
            Dim sValue As String = "1h 30m"
            ' The string is passed by reference. On success it is replaced by the total in
            ' minutes, 60 + 30 = 90. On failure it stays as it was.
            Assert.True(gbParseDauer(sValue))
            Assert.Equal("90", sValue)
            sValue = "abc"
            Assert.False(gbParseDauer(sValue))
            Assert.Equal("abc", sValue)
        End Sub

    End Class

End Namespace
