Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.database.connectors.mssql

Namespace dblayer

    ''' <summary>
    ''' The test database "dblayer" on the SQL Server stand-in; MSSQL_STANDIN may name another
    ''' server as a parameter string (Server:=...;User:=...;Password:=...).
    ''' </summary>
    Friend Module TestDatabase

        Friend Function oConnect() As clsDatabaseConnection
            Dim sServer As String = If(Environment.GetEnvironmentVariable("MSSQL_STANDIN"), "Server:=127.0.0.1,14330;User:=sa;Password:=Stand1n!")
            Dim oMaster As New clsDatabaseConnection(New clsMSSQLConnector, sServer & ";Database:=master")
            oMaster.bExecSQL("IF DB_ID('dblayer') IS NULL CREATE DATABASE dblayer")
            oMaster.Close()
            Return New clsDatabaseConnection(New clsMSSQLConnector, sServer & ";Database:=dblayer")
        End Function

        ''' <summary>
        ''' A table name of its own for each test run.
        ''' </summary>
        Friend Function sNewTable() As String
            Return "DBL_" & Guid.NewGuid.ToString("N").Substring(0, 12)
        End Function

    End Module

End Namespace
