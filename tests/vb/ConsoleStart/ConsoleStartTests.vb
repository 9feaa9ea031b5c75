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
Imports Xunit

Namespace ConsoleStart

    ''' <summary>
    ''' The console's start as its Sub Main runs it from its folder bin/, on a fresh database of the
    ''' SQL Server stand-in (or the server that MSSQL_STANDIN names).
    ''' </summary>
    Public Class ConsoleStartTests

        ''' <summary>Mono's Application.ExecutablePath is the process's first argument.</summary>
        <DllImport("__Internal")>
        Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
        End Function

        <Fact>
        Public Sub Start_OnFreshDatabase_ShowsMainWindowWithPluginMenu_AndOpensEntryInIt()
            Dim sBin As String = Path.GetDirectoryName(GetType(MainView).Assembly.Location)
            Dim sServer As String = If(Environment.GetEnvironmentVariable("MSSQL_STANDIN"), "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!")
            Dim oMaster As New clsDatabaseConnection(New clsMSSQLConnector, sServer & ";Database:=master", True)
            oMaster.bExecSQL("IF DB_ID('renralin_console_start') IS NOT NULL DROP DATABASE renralin_console_start")
            oMaster.bExecSQL("CREATE DATABASE renralin_console_start")
            oMaster.Close()
            ' Only the user, registry and language tables, with the operating-system login as user
            ' and English as its language: the console makes the rest.
            Dim oSettings As New clsDatabaseSettings(sServer & ";ServerSystem:=MSSQL;Database:=renralin_console_start;")
            Dim oApp As New clsDatabaseConnection(New clsMSSQLConnector, oSettings.ToString(), True)
            For Each sTable In {"SYS_Users", "APP_Registry", "SYS_Sprachen", "SYS_SprachenControls"}
                Assert.True(oApp.bExecSQL(Regex.Split(File.ReadAllText(Path.Combine(sBin, "db", "base.sql")), "^\s*GO\s*$", RegexOptions.Multiline).First(Function(b) b.Contains("[dbo].[" & sTable & "]"))))
            Next
            Assert.True(oApp.bExecSQL("INSERT INTO SYS_Users (UserID, LoginName, GlobalRights) VALUES (1, @Login, 2)", {New SqlParameter("@Login", Environment.UserName)}, Nothing))
            Assert.True(oApp.bExecSQL("INSERT INTO SYS_Sprachen (CultureKey, Culture) VALUES ('EN', 'en-US')"))
            Assert.True(oApp.bExecSQL("INSERT INTO SYS_SprachenControls (Form, Property, CultureKey, Value, Aktiv) VALUES ('renralin.console.shared.frmDokumentNeu', '$this.Text', 'EN', 'Add document', -1)"))
            Assert.True(oApp.bExecSQL("INSERT INTO APP_Registry (Token, Property, UserID, Station, RootKey, Section, Class, [Key], Value) VALUES ('1\*\System\UserGrundlagen', 'Sprache\CultureKey', 1, '*', 'System', 'UserGrundlagen', 'Sprache', 'CultureKey', 'EN')"))
            oApp.Close()
            Dim sConfig As String = Path.Combine(Path.GetTempPath(), "renralin_console_start.cfg")
            Assert.True(New clsSettings With {.oDatabaseSettings = oSettings, .gsConfigName = "Start"}.SaveFile(sConfig))

            ' The start's questions are answered as a user would: Yes to the schema update, then OK.
            Dim oAnswer As New Timer With {.Interval = 300}
            AddHandler oAnswer.Tick, Sub()
                                         For Each oBox As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
                                             oBox.DialogResult = DialogResult.Yes
                                         Next
                                     End Sub
            ' The console's globals are put back afterwards for the other tests.
            Dim asArgs As String() = Environment.GetCommandLineArgs()
            Dim oGlobals As Object() = {goSettings, goData.oAppData, goData.oOLData, goData.oDatabases.ToArray(), goUserData}
            Dim oMain As MainView
            goSettings = New clsSettings
            mono_runtime_set_main_args(1, {Path.Combine(sBin, "renralin.console.exe")})
            Try
                oAnswer.Start()
                oMain = renralin.console.Program.Start({sConfig})
            Finally
                oAnswer.Stop()
                mono_runtime_set_main_args(asArgs.Length, asArgs)
            End Try
            Try
                StartedConsole_OpensEntryInWindow_AndCloses(oMain)
            Finally
                clsResourceManagerProvider.ResourceManagerType = GetType(System.ComponentModel.ComponentResourceManager)
                clsResourceReader.GetInstance().gSetCulture("de-DE")
                goApplicationMainForm = Nothing
                clsPluginServices.GetInstance().Clear()
                goSettings = oGlobals(0) : goData.oAppData = oGlobals(1) : goData.oOLData = oGlobals(2) : goUserData = oGlobals(4)
                goData.oDatabases.Clear()
                For Each oPair As KeyValuePair(Of String, clsDatabaseConnection) In oGlobals(3)
                    goData.oDatabases.Add(oPair.Key, oPair.Value)
                Next
            End Try
        End Sub

        Private Sub StartedConsole_OpensEntryInWindow_AndCloses(oMain As MainView)
            Assert.NotNull(oMain)
            Assert.Same(oMain, goApplicationMainForm)
            Assert.True(goData.oAppData.bExistsTable("APP_Favorites"))
            Assert.Equal(1, New LoginHandler().GetNumberOfLogins("renralin.console"))
            ' Forms are translated into the signed-in user's language.
            Assert.Same(GetType(clsResourceManager), clsResourceManagerProvider.ResourceManagerType)
            Assert.Equal({"EN", "en-US"}, {clsResourceReader.GetInstance().sCultureKey, Threading.Thread.CurrentThread.CurrentUICulture.Name})
            Assert.Equal("Add document", New clsResourceManager(GetType(frmDokumentNeu)).GetString("$this.Text"))
            Assert.Equal({"Auswahllisten", "Dokumente", "Zeiten", "Freifelder Adressen", "Freifelder Artikel", "Startseite", "Browser"},
                         goMenu.Sections.Single(Function(s) s.Key = "Basis").MenuItems.Select(Function(i) i.Text))
            Dim oAdministration = goMenu.Sections.Single(Function(s) s.Key = "Administration")
            Assert.Equal(4, oAdministration.MenuItems.Count)

            oMain.Show()
            oMain.RunMenuItem(oAdministration.MenuItems(0))
            Dim oForm As Form = oMain.Forms.Single()
            Assert.Equal("AdminMenuView", oForm.Name)
            Assert.True(oMain.Contains(oForm) AndAlso oForm.Visible)
            Assert.Equal(1, New LoginHandler().GetNumberOfLogins("renralin.plugins.console.administration"))

            oMain.Close()
            Assert.Empty(oMain.Forms)
            Assert.Equal(0, New LoginHandler().GetNumberOfLogins("renralin.console") + New LoginHandler().GetNumberOfLogins("renralin.plugins.console.administration"))
        End Sub

    End Class

End Namespace
