Imports System.IO
Imports System.Windows.Forms
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.database.connectors.mssql
Imports renralin.console.shared
Imports renralin.framework
Imports renralin.framework.users

Namespace ConsoleShared

    ''' <summary>
    ''' The console's database on the SQL Server stand-in (or the server that MSSQL_STANDIN names),
    ''' connected as goData.oAppData with its schema from db\base.sql, and user 1 signed in.
    ''' </summary>
    Friend Module ConsoleDatabase

        Friend ReadOnly msServer As String = If(Environment.GetEnvironmentVariable("MSSQL_STANDIN"), "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!")

        ''' <summary>The test database, one for each checkout, so that checkouts sharing the server don't meet.</summary>
        Friend ReadOnly msDatabase As String = "renralin_console_" & AppDomain.CurrentDomain.BaseDirectory.Aggregate(0, Function(n, c) (n * 31 + AscW(c)) And &HFFFFF)

        Friend Function oSettings(sDatabase As String) As clsDatabaseSettings
            Return New clsDatabaseSettings(msServer & ";ServerSystem:=MSSQL;Database:=" & sDatabase & ";")
        End Function

        ''' <summary>The folder of the running program, where the console keeps db\ and cfg\.</summary>
        Friend Function sExeDir() As String
            Return Path.GetDirectoryName(Application.ExecutablePath)
        End Function

        ''' <summary>A new empty database, connected as the app.box database; base.sql beside the program.</summary>
        Friend Sub ConnectNew(sDatabase As String)
            goData.RegisterDatabaseSystem("MSSQL", New clsMSSQLConnector())
            Dim oMaster As New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), oSettings("master").ToString())
            oMaster.bExecSQL("IF DB_ID('" & sDatabase & "') IS NOT NULL DROP DATABASE " & sDatabase)
            oMaster.bExecSQL("CREATE DATABASE " & sDatabase)
            oMaster.Close()
            Directory.CreateDirectory(Path.Combine(sExeDir, "db"))
            File.Copy(Path.Combine(Path.GetDirectoryName(GetType(ConsoleDatabase).Assembly.Location), "db", "base.sql"), Path.Combine(sExeDir, "db", "base.sql"), True)
            goData.gbConnect(oSettings(sDatabase))
        End Sub

        Private mbCreated As Boolean

        ''' <summary>The console database with its schema, emptied, and user 1 (mm, group 10) signed in.</summary>
        Friend Sub Prepare()
            If Not mbCreated Then
                ConnectNew(msDatabase)
                mdlGlobalConsole.gbCheckBasicDatabase(True)
                mbCreated = True
            Else
                goData.gbConnect(oSettings(msDatabase))
            End If
            For Each sTable As String In goData.oAppData.oGetQueryData("SELECT name FROM sys.tables").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)))
                goData.oAppData.bExecSQL("DELETE FROM " & sTable)
            Next
            goData.oAppData.bExecSQL("INSERT INTO SYS_Users (UserID, LoginName, UserName, GlobalRights) VALUES (1, 'mm', 'Max Muster', 3)")
            goData.oAppData.bExecSQL("INSERT INTO SYS_UserGroups (UserGroupID, Name, GlobalRights) VALUES (10, 'Vertrieb', 3)")
            goData.oAppData.bExecSQL("INSERT INTO SYS_UserGroupsUsers (UserGroupID, UserID) VALUES (10, 1)")
            goUserData = New clsUser(1)
        End Sub

    End Module

End Namespace
