Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.database.connectors.mssql
Imports renralin.console.plugins.interface
Imports renralin.console.shared
Imports renralin.console.views
Imports renralin.framework
Imports renralin.framework.navigation
Imports tests.vb.Forms.FormsHelper
Imports Xunit

Namespace ConsoleStart

    ''' <summary>
    ''' The console's start as its Sub Main runs it from its folder bin/, on a fresh database of the
    ''' SQL Server stand-in (or the server that MSSQL_STANDIN names); each test starts it afresh.
    ''' </summary>
    Public Class ConsoleStartTests
        Implements IDisposable

        ''' <summary>Mono's Application.ExecutablePath is the process's first argument.</summary>
        <DllImport("__Internal")>
        Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
        End Function

        ''' <summary>
        ''' The main window returned by Program.Start; Dispose closes it with ?. in case the start
        ''' produced none.
        ''' </summary>
        Private ReadOnly moMain As MainView
        ''' <summary>The database of the start, one for each checkout, so that checkouts sharing the server don't meet.</summary>
        Private ReadOnly msDatabase As String = ConsoleShared.msDatabase & "_start"
        ''' <summary>
        ''' The start's configuration file, named after the test database and placed in the temp
        ''' folder.
        ''' </summary>
        Private ReadOnly msConfig As String = Path.Combine(Path.GetTempPath(), msDatabase & ".cfg")
        ''' <summary>
        ''' A snapshot of the console's globals, which the start replaces. The databases are copied
        ''' to an array of pairs, so clearing the dictionary later does not empty the snapshot that
        ''' Dispose restores from.
        ''' </summary>
        Private ReadOnly moGlobals As Object() = {goSettings, goData.oAppData, goData.oOLData, goData.oDatabases.ToArray(), goUserData}

        Public Sub New()
            Dim sBin As String = Path.GetDirectoryName(GetType(MainView).Assembly.Location)
            ' MSSQL_STANDIN overrides the default connection settings when it is set.
            Dim sServer As String = If(Environment.GetEnvironmentVariable("MSSQL_STANDIN"), "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!")
            Dim oMaster As New clsDatabaseConnection(New clsMSSQLConnector, sServer & ";Database:=master", True)
            ' Dropping and re-creating the database gives every test an empty database of its own.
            oMaster.bExecSQL("IF DB_ID('" & msDatabase & "') IS NOT NULL DROP DATABASE " & msDatabase)
            oMaster.bExecSQL("CREATE DATABASE " & msDatabase)
            oMaster.Close()
            ' Only the user, registry and language tables, with the operating-system login as user
            ' and English as its language: the console makes the rest.
            Dim oSettings As New clsDatabaseSettings(sServer & ";ServerSystem:=MSSQL;Database:=" & msDatabase & ";")
            Dim oApp As New clsDatabaseConnection(New clsMSSQLConnector, oSettings.ToString(), True)
            For Each sTable In {"SYS_Users", "APP_Registry", "SYS_Sprachen", "SYS_SprachenControls"}
                ' base.sql is split at lines that hold only GO (Multiline makes ^ and $ match at
                ' each line). For each table, the first batch that mentions "[dbo].[Table]" runs;
                ' First throws if no batch matches.
                Assert.True(oApp.bExecSQL(Regex.Split(File.ReadAllText(Path.Combine(sBin, "db", "base.sql")), "^\s*GO\s*$", RegexOptions.Multiline).First(Function(b) b.Contains("[dbo].[" & sTable & "]"))))
            Next
            ' User 1 gets the operating-system login as its name, passed as a parameter, with
            ' GlobalRights 2.
            Assert.True(oApp.bExecSQL("INSERT INTO SYS_Users (UserID, LoginName, GlobalRights) VALUES (1, @Login, 2)", {New SqlParameter("@Login", Environment.UserName)}, Nothing))
            Assert.True(oApp.bExecSQL("INSERT INTO SYS_Sprachen (CultureKey, Culture) VALUES ('EN', 'en-US')"))
            Assert.True(oApp.bExecSQL("INSERT INTO SYS_SprachenControls (Form, Property, CultureKey, Value, Aktiv) VALUES ('renralin.console.shared.frmDokumentNeu', '$this.Text', 'EN', 'Add document', -1)"))
            ' A registry row for user 1 at every station (*) sets the user's culture key to EN, so
            ' the signed-in user gets English texts.
            Assert.True(oApp.bExecSQL("INSERT INTO APP_Registry (Token, Property, UserID, Station, RootKey, Section, Class, [Key], Value) VALUES ('1\*\System\UserGrundlagen', 'Sprache\CultureKey', 1, '*', 'System', 'UserGrundlagen', 'Sprache', 'CultureKey', 'EN')"))
            oApp.Close()
            ' The saved configuration is named "Start"; the configuration test later changes this
            ' name through the dialog.
            Assert.True(New clsSettings With {.oDatabaseSettings = oSettings, .gsConfigName = "Start"}.SaveFile(msConfig))

            ' The start's questions are answered as a user would: Yes to the schema update, then OK.
            Dim oAnswer As New Timer With {.Interval = 300}
            ' The timer ticks on the UI thread while Program.Start waits in modal dialogs, and it
            ' answers each one with Yes. ToArray takes a copy first, because setting DialogResult
            ' closes forms and changes OpenForms.
            AddHandler oAnswer.Tick, Sub()
                                         For Each oBox As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
                                             oBox.DialogResult = DialogResult.Yes
                                         Next
                                     End Sub
            ' The console's globals are put back afterwards for the other tests.
            Dim asArgs As String() = Environment.GetCommandLineArgs()
            ' The start begins with empty settings and reads its own from the cfg given as its
            ' argument.
            goSettings = New clsSettings
            ' The process's first argument becomes the console's executable in its bin folder, so
            ' Application.ExecutablePath points at the console's folder during the start.
            mono_runtime_set_main_args(1, {Path.Combine(sBin, "renralin.console.exe")})
            Try
                oAnswer.Start()
                moMain = renralin.console.Program.Start({msConfig})
            Finally
                ' The timer is stopped and the real arguments restored even if the start throws.
                oAnswer.Stop()
                mono_runtime_set_main_args(asArgs.Length, asArgs)
            End Try
        End Sub

        ''' <summary>
        ''' Dispose closes the windows, restores the German culture and the default resource manager
        ''' type, empties the plugin registry, and puts the snapshot globals back. The database
        ''' dictionary is refilled pair by pair from the saved array.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            moMain?.Close()
            CloseAll()
            clsResourceManagerProvider.ResourceManagerType = GetType(System.ComponentModel.ComponentResourceManager)
            clsResourceReader.GetInstance().gSetCulture("de-DE")
            goApplicationMainForm = Nothing
            clsPluginServices.GetInstance().Clear()
            goSettings = moGlobals(0) : goData.oAppData = moGlobals(1) : goData.oOLData = moGlobals(2) : goUserData = moGlobals(4)
            goData.oDatabases.Clear()
            For Each oPair As KeyValuePair(Of String, clsDatabaseConnection) In moGlobals(3)
                goData.oDatabases.Add(oPair.Key, oPair.Value)
            Next
        End Sub

        Private Function oEntry(sSection As String, sText As String) As clsMenuItem
            ' Single throws if the section or the entry is missing or appears twice, so a changed
            ' menu fails the test at once.
            Return goMenu.Sections.Single(Function(s) s.Key = sSection).MenuItems.Single(Function(i) i.Text = sText)
        End Function

        <Fact>
        Public Sub Start_OnFreshDatabase_ShowsMainWindowWithPluginMenu_AndOpensEntryInIt()
            Dim oMain As MainView = moMain
            Assert.NotNull(oMain)
            Assert.Same(oMain, goApplicationMainForm)
            ' Only the console's own plugins: the tests' plugin is not in its folder.
            Assert.Equal({"Administration", "Basis"}, goMenu.Sections.Select(Function(s) s.Key).OrderBy(Function(k) k))
            Assert.True(goData.oAppData.bExistsTable("APP_Favorites"))
            ' The running console counts as one login of its own name.
            Assert.Equal(1, New LoginHandler().GetNumberOfLogins("renralin.console"))
            ' Forms are translated into the signed-in user's language.
            Assert.Same(GetType(clsResourceManager), clsResourceManagerProvider.ResourceManagerType)
            Assert.Equal({"EN", "en-US"}, {clsResourceReader.GetInstance().sCultureKey, Threading.Thread.CurrentThread.CurrentUICulture.Name})
            ' The translation comes from the SYS_SprachenControls row inserted in the constructor,
            ' not from the form's built-in resources.
            Assert.Equal("Add document", New clsResourceManager(GetType(frmDokumentNeu)).GetString("$this.Text"))
            Assert.Equal({"Auswahllisten", "Dokumente", "Zeiten", "Freifelder Adressen", "Freifelder Artikel", "Startseite", "Browser"},
                         goMenu.Sections.Single(Function(s) s.Key = "Basis").MenuItems.Select(Function(i) i.Text))
            Assert.Equal(4, goMenu.Sections.Single(Function(s) s.Key = "Administration").MenuItems.Count)

            oMain.Show()
            ' Verwaltung opens AdminMenuView as the main window's only hosted form, and opening it
            ' counts a login for the administration plugin.
            oMain.RunMenuItem(oEntry("Administration", "Verwaltung"))
            Dim oForm As Form = oMain.Forms.Single()
            Assert.Equal("AdminMenuView", oForm.Name)
            Assert.True(oMain.Contains(oForm) AndAlso oForm.Visible)
            Assert.Equal(1, New LoginHandler().GetNumberOfLogins("renralin.plugins.console.administration"))

            oMain.Close()
            Assert.Empty(oMain.Forms)
            ' Closing the main window closes its forms and releases both logins, so their sum is
            ' 0.
            Assert.Equal(0, New LoginHandler().GetNumberOfLogins("renralin.console") + New LoginHandler().GetNumberOfLogins("renralin.plugins.console.administration"))
        End Sub

        ''' <summary>The configuration entries open their windows as dialogs, which save and close.</summary>
        <Fact>
        Public Sub ConfigurationEntry_SavesTheCfg_AndItsDialogCloses()
            OnDialog("frmAppKonfiguration", Function(f)
                                                f.Controls.Find("txtKonfiguration", True).Single().Text = "Geändert"
                                                CType(f.Controls.Find("cmdSave", True).Single(), Button).PerformClick()
                                                Return True
                                            End Function)
            moMain.RunMenuItem(oEntry("Administration", "Konfiguration bearbeiten"))
            ' Reading the cfg back shows that the dialog saved the changed configuration name.
            Assert.Equal("Geändert", New clsSettings With {.gsConfigFile = msConfig}.gsConfigName)
            Assert.Empty(Application.OpenForms.OfType(Of frmAppKonfiguration))
            Assert.Empty(moMain.Forms)
        End Sub

        ''' <summary>A form tab closes by its DialogResult and by the middle button, and frees its plugin's seat.</summary>
        <Fact>
        Public Sub FormTabs_CloseByDialogResultAndByTheUser_AndFreeTheSeat()
            moMain.Show()
            moMain.RunMenuItem(oEntry("Administration", "Verwaltung"))
            moMain.Forms.Single().DialogResult = DialogResult.OK
            ' Setting the hosted form's DialogResult alone does not close it; after the Idle event
            ' is raised, the main window has removed the form.
            Application.RaiseIdle(EventArgs.Empty)
            Assert.Empty(moMain.Forms)
            moMain.RunMenuItem(oEntry("Administration", "Verwaltung"))
            ' The hosted form sits in a tab page inside the TabControl, which is therefore its
            ' grandparent.
            Dim oTabs As TabControl = CType(moMain.Forms.Single().Parent.Parent, TabControl)
            Dim oTab As System.Drawing.Rectangle = oTabs.GetTabRect(0)
            ' OnMouseUp is protected, so it is called by reflection with the middle button at a
            ' point 2 pixels inside the first tab, as a user's middle click would be.
            GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oTabs, {New MouseEventArgs(MouseButtons.Middle, 1, oTab.X + 2, oTab.Y + 2, 0)})
            Assert.Empty(moMain.Forms)
            ' Closing by the user also frees the administration plugin's login.
            Assert.Equal(0, New LoginHandler().GetNumberOfLogins("renralin.plugins.console.administration"))
        End Sub

        ''' <summary>An entry refused for want of a licence is no favourite; a right-click favourite is listed first and runs.</summary>
        <Fact>
        Public Sub Favourites_NotARefusedEntry_ButARightClickedOne()
            moMain.Show()
            ' The test plugin is loaded on its own, because it is not in the console's folder.
            Dim oTest As clsAvailablePlugin = clsPluginServices.GetInstance().LoadPlugin(PluginServicesTests.TestPluginFile, "", Nothing)
            ' The entry is refused with a message that is answered with OK, and no favourite row
            ' is written for it.
            AnswerMessage("OK")
            moMain.RunMenuItem(clsNavigationMenu.GetFromPlugin(oTest).Sections.Single().MenuItems.Single().MenuItems.Single())
            Assert.Equal(0, goData.oAppData.oExecScalar("SELECT COUNT(*) FROM SYS_FavoritesPlugins", -1))

            ' As frmPluginMenu's "zu Favoriten hinzufügen" writes it.
            Assert.True(goData.oAppData.bExecSQL("INSERT INTO APP_Favorites (SectionKey, Path, UserID, Rang) VALUES ('Administration', 'Verwaltung', 1, 1)"))
            ' Refreshing the favourites lists the row inserted above; the list is recognised by
            ' its DisplayMember "Value".
            moMain.ResetPluginFavoritsVisibility()
            Dim oList As ListBox = AllControls(moMain).OfType(Of ListBox).Single(Function(l) l.DisplayMember = "Value")
            Assert.Equal("Verwaltung", oList.GetItemText(oList.Items(0)))
            oList.SelectedIndex = 0
            ' OnDoubleClick is protected, so it is called by reflection on the selected first
            ' item, which runs the favourite and opens its form.
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oList, {EventArgs.Empty})
            Assert.Equal("AdminMenuView", moMain.Forms.Single().Name)
        End Sub

        ''' <summary>A registration at another workstation while the console runs brings the update notice.</summary>
        <Fact>
        Public Sub UpdateNotice_ForARegistrationWhileTheConsoleRuns()
            moMain.Show()
            ' More than a second passes after the start before a new update time is written.
            Threading.Thread.Sleep(1100)
            Call New PluginUpdateTimeManager().SetUpdateTime()
            Dim lsTexts As New List(Of String)
            AnswerMessage("OK", lsTexts)
            ' The private refresh timer is set to 100 ms so its check runs soon; bWaitFor then
            ' polls until the notice's text has been captured.
            CType(GetType(MainView).GetField("tmrRefresh", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(moMain), Timer).Interval = 100
            Assert.True(bWaitFor(Function() lsTexts.Any()))
            ' The notice's text begins with the expected German phrase.
            Assert.StartsWith("Es sind neue Updates", lsTexts.Single())
        End Sub

    End Class

End Namespace
