Imports System.IO
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTabControl
Imports renralin.console.shared
Imports renralin.framework
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' Works frmDokumente against the forms001 database, using files in a fresh temp folder and
    ''' environment variables under which opened and printed files end up in folders that the test
    ''' reads back.
    ''' </summary>
    Public Class DokumenteTests
        Inherits FormsTest

        ''' <summary>
        ''' Clears the selection first so that a later command acts on this one row only; First
        ''' throws when no row carries the title, which fails the test at that step.
        ''' </summary>
        Private Shared Sub Choose(oForm As Form, sTitel As String)
            Dim oGrid = oFind(Of DataGridView)(oForm, "ugDokumente")
            oGrid.ClearSelection()
            oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Titel").Value) = sTitel).Selected = True
        End Sub

        ''' <summary>
        ''' Sorted, so the asserts below compare titles without depending on the grid's row order.
        ''' </summary>
        Private Shared Function asTitles(oForm As Form) As String()
            Return oFind(Of DataGridView)(oForm, "ugDokumente").Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Titel").Value)).OrderBy(Function(s) s).ToArray()
        End Function

        ''' <summary>
        ''' Resolves an assembly by its simple name plus .dll in the doc folder; returning Nothing
        ''' lets the load fail as it would without this handler.
        ''' </summary>
        Private Shared Function oFromDocFolder(sender As Object, e As ResolveEventArgs) As Reflection.Assembly
            Dim sFile As String = Path.Combine(Application.StartupPath, "doc", New Reflection.AssemblyName(e.Name).Name & ".dll")
            Return If(File.Exists(sFile), Reflection.Assembly.LoadFrom(sFile), Nothing)
        End Function

        Private Shared Sub Click(oForm As Form, sMenuItem As String)
            oMember(Of MenuItem)(oForm, sMenuItem).PerformClick()
        End Sub

        ''' <summary>
        ''' The documents of one record: added as a new file, from the library folder and (for
        ''' another record) from the archive; opened, printed, edited with the registered editor,
        ''' saved as, exported to Excel, unlinked and listed again.
        ''' </summary>
        <Fact>
        Public Sub Dokumente_OfARecord_AddOpenPrintEditSaveAsExportUnlink()
            Connect()
            ' A fresh folder for each run keeps files from earlier runs out of the geoeffnet and
            ' spool checks, which count files.
            Dim sDir As String = Path.Combine(Path.GetTempPath(), "forms-doc-" & Guid.NewGuid.ToString("N"))
            Dim sDocFolder As String = Path.Combine(Application.StartupPath, "doc")
            ' Taken before the folder is created, so the Finally block deletes the folder only
            ' when this test made it.
            Dim bDocFolder As Boolean = Not Directory.Exists(sDocFolder)
            Directory.CreateDirectory(Path.Combine(sDir, "Bibliothek"))
            Directory.CreateDirectory(Path.Combine(sDir, "geoeffnet"))
            File.WriteAllText(Path.Combine(sDir, "angebot.txt"), "Version 1")
            File.WriteAllText(Path.Combine(sDir, "Bibliothek", "preise.txt"), "Preise")
            ' The script that is set as SHELLEXECUTE_OPENER below copies the file it is given into
            ' geoeffnet, where the open and Excel steps look for it.
            File.WriteAllText(Path.Combine(sDir, "open.sh"), "#!/bin/sh" & vbLf & "cp ""$1"" """ & sDir & "/geoeffnet/""" & vbLf)
            ' File.WriteAllText sets no execute bit, so chmod must finish before the script can
            ' run as the opener.
            Process.Start("chmod", "+x """ & Path.Combine(sDir, "open.sh") & """").WaitForExit()
            Environment.SetEnvironmentVariable("SHELLEXECUTE_OPENER", Path.Combine(sDir, "open.sh"))
            Environment.SetEnvironmentVariable("SHELLEXECUTE_SPOOL", Path.Combine(sDir, "spool"))
            ' The editors are loaded from the doc folder beside the program, which the program's
            ' configuration names as a probing path.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf oFromDocFolder
            Directory.CreateDirectory(sDocFolder)
            File.Copy(Path.Combine(sRoot, "bin", "doc", "DocumentEditor.StandIn.dll"), Path.Combine(sDocFolder, "DocumentEditor.StandIn.dll"), True)
            Try
                ' Both tables are emptied so that the list starts empty and the later document
                ' count of 2 covers only this test's documents.
                Assert.True(goData.oAppData.bExecSQL("DELETE FROM DAT_DokumenteLinks"))
                Assert.True(goData.oAppData.bExecSQL("DELETE FROM DAT_Dokumente"))
                ' Registers Texteditor for .txt files; the edit step below expects frmTextEditor
                ' to open for angebot.txt.
                Assert.True(gbWriteRegistry(0, "*", "System", "Dokumente\Editoren", "clsDocument", ".txt", "Texteditor"))
                ' The library folder holds only preise.txt, so row 0 of the library grid is that
                ' file.
                Assert.True(gbWriteRegistry("System", "DocumentPath", "LibraryDocument", "Path", Path.Combine(sDir, "Bibliothek")))
                Dim oForm As New frmDokumente("Kunde", 5)
                Show(oForm)
                Assert.Empty(asTitles(oForm))

                ' A new file
                AddDocument(oForm, "Angebot", Path.Combine(sDir, "angebot.txt"))
                ' From the library folder
                OnDialog("frmDokumentNeu", Function(d)
                                               Dim oTabs = oFind(Of UltraTabControl)(d, "utcDokumentNeu")
                                               oTabs.SelectedTab = oTabs.Tabs("Library")
                                               Dim oLibrary = oFind(Of DataGridView)(d, "ugBibliothek")
                                               oLibrary.Rows(0).Selected = True
                                               ' OnDoubleClick is protected, so it is invoked
                                               ' through reflection; the double-click takes the
                                               ' library file into the Neu tab, as the next assert
                                               ' checks.
                                               oLibrary.GetType().GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oLibrary, {EventArgs.Empty})
                                               Assert.Same(oTabs.Tabs("Neu"), oTabs.SelectedTab)
                                               oFind(Of Control)(d, "txtTitel").Text = "Preisliste"
                                               oFind(Of Button)(d, "cmdOK").PerformClick()
                                               Return True
                                           End Function)
                ' The handler must be armed before the click, because asTitles is asserted right
                ' after it.
                oFind(Of Button)(oForm, "cmdAddDoc").PerformClick()
                Assert.Equal({"Angebot", "Preisliste"}, asTitles(oForm))

                ' From the archive, for another record
                Dim oOther As New frmDokumente("Kunde", 6)
                Show(oOther)
                OnDialog("frmDokumentNeu", Function(d)
                                               Dim oTabs = oFind(Of UltraTabControl)(d, "utcDokumentNeu")
                                               oTabs.SelectedTab = oTabs.Tabs("Archiv")
                                               Choose(d, "Angebot")
                                               oFind(Of Button)(d, "cmdOK").PerformClick()
                                               Return True
                                           End Function)
                oFind(Of Button)(oOther, "cmdAddDoc").PerformClick()
                Assert.Equal({"Angebot"}, asTitles(oOther))

                ' Open, print
                Choose(oForm, "Angebot")
                Click(oForm, "mniDokumentOeffnen")
                ' The opener runs as a separate process, so the test waits for its copy instead of
                ' reading the folder at once.
                Assert.True(bWaitFor(Function() Directory.GetFiles(Path.Combine(sDir, "geoeffnet")).Length = 1))
                Assert.Equal("Version 1", File.ReadAllText(Directory.GetFiles(Path.Combine(sDir, "geoeffnet"))(0)))
                Click(oForm, "mniDokumentDrucken")
                ' The spooled file's name starts with angebot, the document's file name; Single
                ' also checks that printing produced exactly one such file.
                Assert.Equal("Version 1", File.ReadAllText(Directory.GetFiles(Path.Combine(sDir, "spool"), "angebot*.txt").Single()))

                ' Edit with the registered editor: the closed editor's file goes back into the database.
                Dim lsMessages As New List(Of String)
                ' AnswerMessage is armed before Close, since the confirmation box appears after
                ' the editor closes and the file has been written back.
                OnDialog("frmTextEditor", Function(d)
                                              oFind(Of TextBox)(d, "txtText").Text = "Version 2"
                                              AnswerMessage("OK", lsMessages)
                                              d.Close()
                                              Return True
                                          End Function)
                Click(oForm, "mniDokumentBearbeiten")
                Assert.True(bWaitFor(Function() lsMessages.Count > 0))
                Assert.Equal("Das Dokument wurde erfolgreich in der Datenbank gespeichert!", lsMessages(0))
                Dim lDokID As Long = CLng(goData.oAppData.oLookup("DokID", "DAT_Dokumente", "Titel = 'Angebot'"))
                ' Reading the document back from the database shows that the edited text was
                ' stored, not the first file's text.
                Assert.True(New clsDocument(lDokID).bSaveDocument(Path.Combine(sDir, "aus-db.txt")))
                Assert.Equal("Version 2", File.ReadAllText(Path.Combine(sDir, "aus-db.txt")))

                ' Save as
                OnDialog("DialogForm", Function(d)
                                           ' The combo with the DropDown style is taken as the
                                           ' file-name field of the save dialog.
                                           AllControls(d).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Path.Combine(sDir, "kopie.txt")
                                           d.AcceptButton.PerformClick()
                                           Return True
                                       End Function)
                Click(oForm, "mniDokumentSpeichernUnter")
                Assert.Equal("Version 2", File.ReadAllText(Path.Combine(sDir, "kopie.txt")))

                ' Excel
                Click(oForm, "mniOpenExcel")
                ' The export is handed to the opener too, which copies it into geoeffnet as an
                ' .xls file that holds the listed titles.
                Assert.True(bWaitFor(Function() Directory.GetFiles(Path.Combine(sDir, "geoeffnet"), "*.xls").Length = 1))
                Assert.Contains("Preisliste", File.ReadAllText(Directory.GetFiles(Path.Combine(sDir, "geoeffnet"), "*.xls")(0)))

                ' Unlink: only the link goes, the document stays in the archive.
                Choose(oForm, "Preisliste")
                OnDialog("frmRadioSelectDialog", Function(d)
                                                     oFind(Of Button)(d, "cmdOK").PerformClick()
                                                     Return True
                                                 End Function)
                oFind(Of Button)(oForm, "cmdDelDoc").PerformClick()
                Assert.Equal({"Angebot"}, asTitles(oForm))
                Assert.Equal(2, CInt(goData.oAppData.oLookup("COUNT(*)", "DAT_Dokumente", "")))

                ' With no WHERE clause both documents are renamed, but only Angebot is still
                ' linked to record 5, so the refreshed list shows only Angebot 2024.
                Assert.True(goData.oAppData.bExecSQL("UPDATE DAT_Dokumente SET Titel = 'Angebot 2024'"))
                Click(oForm, "mniDokumenteAktualisieren")
                Assert.Equal({"Angebot 2024"}, asTitles(oForm))

                ' Properties: the document is saved in place.
                Choose(oForm, "Angebot 2024")
                OnDialog("frmDokumentNeu", Function(d)
                                               oFind(Of Control)(d, "txtTitel").Text = "Angebot 2025"
                                               ' The properties dialog reports its save in a
                                               ' message box, which AnswerMessage closes; its text
                                               ' is appended to lsMessages after the editor's
                                               ' confirmation.
                                               AnswerMessage("OK", lsMessages)
                                               oFind(Of Button)(d, "cmdOK").PerformClick()
                                               Return True
                                           End Function)
                Click(oForm, "mniDokumentVerweisBearbeiten")
                Assert.Equal({"Angebot 2025"}, asTitles(oForm))
                Assert.Equal(2, CInt(goData.oAppData.oLookup("COUNT(*)", "DAT_Dokumente", "")))
            Finally
                ' Restored even after a failed assert, so later tests start without the opener,
                ' the spool folder or the resolver.
                Environment.SetEnvironmentVariable("SHELLEXECUTE_OPENER", Nothing)
                Environment.SetEnvironmentVariable("SHELLEXECUTE_SPOOL", Nothing)
                RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf oFromDocFolder
                If bDocFolder Then Directory.Delete(sDocFolder, True)
            End Try
        End Sub

        ''' <summary>
        ''' The other two modes: a document added in the mode of a parameter string (one record),
        ''' then listed in the mode of a whole class with the record's text from its table.
        ''' </summary>
        <Fact>
        Public Sub Dokumente_ByParameterStringAndForAWholeClass()
            Connect()
            Dim sFile As String = Path.Combine(Path.GetTempPath(), "vertrag-" & Guid.NewGuid.ToString("N") & ".txt")
            File.WriteAllText(sFile, "Vertrag")
            Try
                ' Only the links of class Benutzer are removed, so the single-row check further
                ' down sees only this test's link, while documents from the other test may remain.
                Assert.True(goData.oAppData.bExecSQL("DELETE FROM DAT_DokumenteLinks WHERE ObjektKlasse = 'Benutzer'"))
                ' Mode 3 with ObjectID 1 ties the documents to user 1, the user that Connect
                ' inserts.
                Dim oOne As New frmDokumente("Benutzer", goData.oAppData, "Mode:=3;ObjectID:=1")
                Show(oOne)
                AddDocument(oOne, "Vertrag", sFile)
                Assert.Equal({"Vertrag"}, asTitles(oOne))

                ' Whole-class mode with the table SYS_Users, key column UserID and text column
                ' UserName; adding is disabled in this mode, as the next assert shows.
                Dim oAll As New frmDokumente("Benutzer", "SYS_Users", "UserID", "UserName")
                Show(oAll)
                Assert.False(oFind(Of Button)(oAll, "cmdAddDoc").Enabled)
                Dim oRow = oFind(Of DataGridView)(oAll, "ugDokumente").Rows.Cast(Of DataGridViewRow).Single()
                ' The Objekt column carries the UserName of user 1, Test Nutzer, as inserted by
                ' Connect.
                Assert.Equal("Vertrag|Test Nutzer", oRow.Cells("Titel").Value & "|" & oRow.Cells("Objekt").Value)

                ' The whole class without an object table lists its documents too.
                Dim oClass As New frmDokumente("Benutzer")
                Show(oClass)
                Assert.Equal({"Vertrag"}, asTitles(oClass))
            Finally
                ' The temp file is removed even when an assert fails.
                File.Delete(sFile)
            End Try
        End Sub

    End Class

End Namespace
