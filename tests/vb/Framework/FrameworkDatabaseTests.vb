Imports System.IO
Imports bravovel.globals.shared.Cryptography
Imports bravovel.globals.shared.database.connectors.mssql
Imports bravovel.globals.shared.Database
Imports renralin.framework
Imports renralin.framework.navigation
Imports renralin.framework.users
Imports Xunit

''' <summary>renralin.framework on the app.box database, through the SQL Server stand-in.</summary>
Public Class FrameworkDatabaseTests
    ''' <summary>The SQL Server stand-in, or the server that MSSQL_STANDIN names (Server:=...;User:=...;Password:=...).</summary>
    Private Shared ReadOnly msServer As String = If(Environment.GetEnvironmentVariable("MSSQL_STANDIN"), "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!")
    ''' <summary>
    ''' The test database is created on the master connection if it does not exist yet, then filled
    ''' by the constructor.
    ''' </summary>
    Private Const msDatabase As String = "renralin_framework_tests"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this setup runs before every test and each one
    ''' starts from emptied tables.
    ''' </summary>
    Public Sub New()
        ' The connector must be registered under "MSSQL" before the next line looks it up and
        ' before any settings with ServerSystem:=MSSQL are used.
        goData.RegisterDatabaseSystem("MSSQL", New clsMSSQLConnector())
        Dim oMaster As New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), mSettings("master").ToString())
        ' Runs on master because the test database may not exist yet; the DB_ID check lets the
        ' statement succeed again on later runs.
        Assert.True(oMaster.bExecSQL("IF DB_ID('" & msDatabase & "') IS NULL CREATE DATABASE " & msDatabase))
        oMaster.Close()

        ' Connecting sets goData.oAppData, which every statement and lookup below uses.
        Assert.True(goData.gbConnect(mSettings(msDatabase)))
        ' Two levels up from the folder of the test assembly; base.sql is found below this root.
        Dim sRoot As String = Path.GetDirectoryName(Path.GetDirectoryName(GetType(FrameworkDatabaseTests).Assembly.Location))
        ' Runs base.sql from the project's db folder to create the schema before the tables are
        ' emptied.
        Assert.True(goData.oAppData.bExecSQLScript("base.sql", Path.Combine(sRoot, "001_renralinconsoleshared", "src", "db")))
        ' Empties the six tables the tests write to, so TAN counters start again at 1 and
        ' registry, menu and user lookups see only what the current test writes.
        For Each sTable As String In {"APP_Registry", "SYS_Tan", "APP_Menu", "SYS_Users", "SYS_UserGroups", "SYS_UserGroupsUsers"}
            Assert.True(goData.oAppData.bExecSQL("DELETE FROM " & sTable))
        Next
    End Sub

    ''' <summary>
    ''' Appends the system and database name to the server string, using the same key:=value pairs
    ''' separated by ";".
    ''' </summary>
    Private Shared Function mSettings(sDatabase As String) As clsDatabaseSettings
        Return New clsDatabaseSettings(msServer & ";ServerSystem:=MSSQL;Database:=" & sDatabase & ";")
    End Function

    <Fact>
    Public Sub Registry_ForAllUsers_InEachCallShape()
        Assert.True(gbWriteRegistry("System", "SMTP", "Administration", "Server", "mail.local"))
        ' The second write replaces the first value instead of adding a row, so the read returns
        ' only the newer value.
        Assert.True(gbWriteRegistry("System", "SMTP", "Administration", "Server", "smtp.local"))
        Assert.Equal("smtp.local", gsGetRegistry("System", "SMTP", "Administration", "Server", ""))
        ' A property that was never written returns the default that was passed in.
        Assert.Equal("25", gsGetRegistry("System", "SMTP", "Administration", "Port", "25"))
        ' The row as the mail settings of part 001 query it.
        Assert.Equal("smtp.local", goData.oAppData.oLookup("Value", "APP_Registry", "Token = '0\*\System\SMTP' AND Property = 'Administration\Server'"))

        ' The five-part write stores the token as 0\*\RootKey\Section and the property as
        ' Class\Key, as the row lookup above shows.
        Assert.True(gbWriteRegistry("System", "Support", "DarfSMCEintragungenÄndern", "5", "1"))
        ' The two-part read with the full token and Class\Key finds the same row, even with a
        ' trailing backslash on the token.
        Assert.Equal("1", gsGetRegistry("0\*\System\Support\", "DarfSMCEintragungenÄndern\5", "0"))
        ' The three-part form writes and reads on its own, without any of the five parts.
        Assert.True(gbWriteRegistry("OLDB", "Server", "sage"))
        Assert.Equal("sage", gsGetRegistry("OLDB", "Server", ""))
        ' Written through the token form and read through the five-part form: both forms address
        ' the same rows.
        Assert.True(gbWriteRegistry("0\*\System\Update", "System\LatestModuleInstalled", "01.02.2024"))
        Assert.Equal("01.02.2024", gsGetRegistry("System", "Update", "System", "LatestModuleInstalled", ""))
    End Sub

    <Fact>
    Public Sub Registry_ForOneUser_InEachCallShape()
        ' gsGetRegistry fills this variable with the row's memo, so it must be passed by
        ' reference; "old" shows that it is overwritten.
        Dim sMemo As String = "old"

        ' A value for user 5 on station PC1; the read for user 6 below gets the default, so rows
        ' are kept apart per user.
        Assert.True(gbWriteRegistry(5, "PC1", "UsrMachine", "System", "Login", "ForceShutdown", "0"))
        Assert.Equal("0", gsGetRegistry(5, "PC1", "UsrMachine", "System", "Login", "ForceShutdown", "x"))
        Assert.Equal("x", gsGetRegistry(6, "PC1", "UsrMachine", "System", "Login", "ForceShutdown", "x"))

        Assert.True(gbWriteRegistry(5, "*", "System", "UserGrundlagen", "Sprache", "CultureKey", "de-DE"))
        ' With the station left out, the read finds the row written for station "*".
        Assert.Equal("de-DE", gsGetRegistry(5, , "System", "UserGrundlagen", "Sprache", "CultureKey"))

        ' The argument after the value is the memo, stored next to it in the same row.
        Assert.True(gbWriteRegistry(5, "*", "User", "OLViewer\Berechtigungen", "Administration", "Filter", "Kunden", "Ort = 'Bonn'"))
        Assert.Equal("Kunden", gsGetRegistry(5, "*", "User", "OLViewer\Berechtigungen", "Administration", "Filter", "", sMemo))
        Assert.Equal("Ort = 'Bonn'", sMemo)
        ' A write without a memo keeps the memo; the columns are those that part 001 queries.
        Assert.True(gbWriteRegistry(5, "*", "User", "OLViewer\Berechtigungen", "Administration", "Filter", "Lieferanten"))
        Assert.Equal("Ort = 'Bonn'", goData.oAppData.oLookup("Memo", "APP_Registry", "UserID = 5 AND Station = '*' AND RootKey = 'User' AND Section = 'OLViewer\Berechtigungen' AND Class = 'Administration' AND [Key] = 'Filter'"))
    End Sub

    <Fact>
    Public Sub Connect_OpensTheOfficeLineDatabaseOfTheRegistry()
        ' The OLDB user and password are stored encrypted, as the connect step reads them.
        Dim oCrypto As New clsTripleDES("ApplicationFramework#001", "$crypt#2")
        Assert.Null(goData.oOLData)

        ' The second database points at master on the same server, with the same credentials as
        ' the test connection.
        Dim oStandIn As clsDatabaseSettings = mSettings("master")
        gbWriteRegistry("OLDB", "Server", oStandIn.sServer)
        gbWriteRegistry("OLDB", "Database", "master")
        gbWriteRegistry("OLDB", "User", oCrypto.Encrypt(oStandIn.sUser))
        gbWriteRegistry("OLDB", "Password", oCrypto.Encrypt(oStandIn.sPassword))
        ' This connect reads the OLDB entries written above and opens a second connection next to
        ' the application database.
        Assert.True(goData.gbConnect(mSettings(msDatabase)))

        Assert.True(goData.oOLData.bConnectionOpen)
        Assert.Equal({"AppData", "OLData"}, goData.oDatabases.Keys)
        ' A failing connect returns False and leaves no connection, not even those opened before.
        Assert.False(goData.gbConnect(New clsDatabaseSettings("Access", "", "", "", msDatabase)))
        Assert.Empty(goData.oDatabases)
    End Sub

    <Fact>
    Public Sub GetTAN_CountsEachKeyOnItsOwn()
        ' Each key counts on its own from 1; SYS_Tan is emptied by the constructor, so the numbers
        ' are exact.
        Assert.Equal(1L, glGetTAN("DAT_Dokumente"))
        Assert.Equal(2L, glGetTAN("DAT_Dokumente"))
        Assert.Equal(1L, glGetTAN("APP_Gruppen.Farben"))
        Assert.Equal(3L, glGetTAN("DAT_Dokumente"))
    End Sub

    <Fact>
    Public Sub Menu_LoadedFromAppMenu()
        Dim sInsert As String = "INSERT INTO APP_Menu (SectionKey, MenuKey, PluginClass, SectionText, MenuText, Path, Image, Command, Form, Priority) VALUES "
        goData.oAppData.bExecSQL(sInsert & "('Stamm', 'Liste', 'p.A', 'Stammdaten', 'Kundenliste', 'Kunden\Liste', 'liste', '', 'frmListe', 2)")
        goData.oAppData.bExecSQL(sInsert & "('Stamm', 'Neu', 'p.A', 'Stammdaten', NULL, 'Kunden\Neu', NULL, 'Neu', '', 1)")
        ' This row belongs to another plugin class, so the filter passed to Load must leave it
        ' out.
        goData.oAppData.bExecSQL(sInsert & "('Stamm', 'Fremd', 'p.B', 'Stammdaten', 'Fremd', 'Fremd', NULL, 'X', NULL, 0)")
        Dim oMenu As New clsMenu()

        oMenu.Load("PluginClass = 'p.A'")

        ' Both loaded rows share the section key "Stamm", so there is one section, and its text
        ' comes from SectionText.
        Dim oSection As clsMenuSection = Assert.Single(oMenu.Sections)
        Assert.Equal("Stammdaten", oSection.Text)
        ' The paths Kunden\Liste and Kunden\Neu share their first segment, so both hang under one
        ' item for Kunden.
        Dim oKunden As clsMenuItem = Assert.Single(oSection.MenuItems)
        ' Neu comes before Liste because of Priority 1 before 2, not because of the order in which
        ' the rows were inserted.
        Assert.Equal({"Neu", "Liste"}, oKunden.MenuItems.Select(Function(i) i.Key))
        Dim oListe As clsMenuItem = oKunden.MenuItems(1)
        Assert.Equal({"Kundenliste", "liste", "", "frmListe"}, {oListe.Text, oListe.Image, oListe.Command.CommandKey, oListe.Command.FormKey})
        ' The row with NULL MenuText takes its key as text, and its empty Form column gives an
        ' empty FormKey.
        Assert.Equal({"Neu", "Neu", ""}, {oKunden.MenuItems(0).Text, oKunden.MenuItems(0).Command.CommandKey, oKunden.MenuItems(0).Command.FormKey})
        ' The Kunden item only groups its children and has no command of its own.
        Assert.Null(oKunden.Command)
    End Sub

    <Fact>
    Public Sub Menu_BuiltByPath()
        Dim oMenu As New clsMenu()

        Dim oListe As clsMenuItem = oMenu.AddMenuItemByPath("Stamm", "Stammdaten", "Kunden\Liste")
        ' The same section and path return the same item instead of a second one, even with an
        ' empty section text.
        Assert.Same(oListe, oMenu.AddMenuItemByPath("Stamm", "", "Kunden\Liste"))
        oMenu.AddMenuItemByPath("Stamm", "", "Kunden\Neu")
        oMenu.AddMenuItemByPath("Extras", "", "Optionen")

        ' The Stamm section keeps the text of its first call; the Extras section, created with an
        ' empty text, shows its key.
        Assert.Equal({"Stammdaten", "Extras"}, oMenu.Sections.Select(Function(s) s.Text))
        Dim oKunden As clsMenuItem = Assert.Single(oMenu.Sections(0).MenuItems)
        Assert.Equal({"Kunden\Liste", "Kunden\Neu"}, oKunden.MenuItems.Select(Function(i) i.Path))
        ' An item's key is the last segment of its path, and it keeps a link back to its section.
        Assert.Equal({"Liste", "Stamm"}, {oListe.Key, oListe.Section.Key})
    End Sub

    <Fact>
    Public Sub Users_AndGroups_WithTheirRights()
        ' User 1 has global rights 3 and only the Chef flag set.
        goData.oAppData.bExecSQL("INSERT INTO SYS_Users (UserID, LoginName, UserName, GlobalRights, SuperUser, Chef, Verwalter) VALUES (1, 'mm', 'Max Muster', 3, 0, 1, 0)")
        goData.oAppData.bExecSQL("INSERT INTO SYS_UserGroups (UserGroupID, Name, GlobalRights) VALUES (10, 'Vertrieb', 1), (11, 'Einkauf', 2), (12, 'Lager', 0)")
        goData.oAppData.bExecSQL("INSERT INTO SYS_UserGroupsUsers (UserGroupID, UserID) VALUES (10, 1), (11, 1)")

        Dim oUser As New clsUser(1)
        Assert.True(oUser.Valid)
        Assert.Equal({"mm", "Max Muster"}, {oUser.LoginName, oUser.FullName})
        Assert.Equal(3, oUser.GlobalRights)
        Assert.Equal({False, True, False}, {oUser.IstSuperUser, oUser.IstChef, oUser.IstVerwalter})
        ' Einkauf comes before Vertrieb although its group ID is higher; ItemData carries the
        ' group ID.
        Assert.Equal({"Einkauf", "Vertrieb"}, oUser.Groups.Select(Function(g) g.ItemText))
        Assert.Equal({11, 10}, oUser.Groups.Select(Function(g) CInt(g.ItemData)))
        ' An ID with no row gives an object whose Valid is False rather than an exception.
        Assert.False(New clsUser(2).Valid)

        Assert.Equal(2, New clsUserGroup(11).GlobalRights)
        ' A group with no members is still valid; only a missing row makes it invalid.
        Assert.True(New clsUserGroup(12).Valid)
        Assert.False(New clsUserGroup(13).Valid)
    End Sub
End Class
