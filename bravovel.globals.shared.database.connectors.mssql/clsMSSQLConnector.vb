Imports System.Data.Common
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc

''' <summary>
''' Connector für das Datenbanksystem "MSSQL" (Microsoft SQL Server über System.Data.SqlClient).
''' </summary>
Public Class clsMSSQLConnector
    Implements IDatabaseConnector

    ''' <summary>
    ''' Name of the database system; clsDatabaseEngine looks up connectors by such names ignoring
    ''' case.
    ''' </summary>
    Public ReadOnly Property sDatabaseSystem As String Implements IDatabaseConnector.sDatabaseSystem
        Get
            Return "MSSQL"
        End Get
    End Property

    ''' <summary>
    ''' Constant True for this connector.
    ''' </summary>
    Public ReadOnly Property bIsRenraLinCompatible As Boolean Implements IDatabaseConnector.bIsRenraLinCompatible
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Baut aus dem Parameterstring (Server:=...;Database:=...;User:=...;Password:=...) den
    ''' ConnectionString; ohne Benutzer gilt die Windows-Anmeldung.
    ''' </summary>
    Default Public ReadOnly Property sGetConnectionString(ByVal sParams As String) As String Implements IDatabaseConnector.sGetConnectionString
        Get
            ' clsDatabaseConnection reaches this default property via
            ' oConnector(sConnectionString) whenever its string contains ":=".
            Dim oBuilder As New SqlConnectionStringBuilder
            oBuilder.DataSource = gsParamStr("Server", sParams)
            oBuilder.InitialCatalog = gsParamStr("Database", sParams)
            ' When User yields an empty value, integrated Windows login is used and Password is
            ' not read. Example: "Server:=srv;Database:=db" gives a Data Source srv, Initial
            ' Catalog db and Integrated Security string.
            If gsParamStr("User", sParams) = "" Then
                oBuilder.IntegratedSecurity = True
            Else
                oBuilder.UserID = gsParamStr("User", sParams)
                oBuilder.Password = gsParamStr("Password", sParams)
            End If
            Return oBuilder.ConnectionString
        End Get
    End Property

    Public Function oCreateConnection(ByVal sConnectionString As String, ByVal bOpenConnection As Boolean) As DbConnection Implements IDatabaseConnector.oCreateConnection
        Dim oConnection As New SqlConnection(sConnectionString)
        ' Opens only on request; clsDatabaseConnection passes False and opens later through
        ' bCheckConnection.
        If bOpenConnection Then oConnection.Open()
        Return oConnection
    End Function

    Public Function oCreateParamter() As DbParameter Implements IDatabaseConnector.oCreateParamter
        Return New SqlParameter
    End Function

    Public Function oCreateCommand(ByVal sQuery As String, ByVal oConnection As DbConnection) As DbCommand Implements IDatabaseConnector.oCreateCommand
        ' The cast requires a connection created by this connector; any other DbConnection type
        ' throws InvalidCastException.
        Return New SqlCommand(sQuery, CType(oConnection, SqlConnection))
    End Function

    Public Function oCreateCommand(ByVal sQuery As String, ByVal oConnection As DbConnection, ByVal oTransaction As DbTransaction) As DbCommand Implements IDatabaseConnector.oCreateCommand
        ' The transaction must likewise be a SqlTransaction, or the cast throws.
        Return New SqlCommand(sQuery, CType(oConnection, SqlConnection), CType(oTransaction, SqlTransaction))
    End Function

    Public Function oCreateDataAdapter(ByVal sQuery As String, ByVal oConnection As DbConnection) As DbDataAdapter Implements IDatabaseConnector.oCreateDataAdapter
        Return New SqlDataAdapter(sQuery, CType(oConnection, SqlConnection))
    End Function

    Public Function oCreateDataReader(ByVal oCommand As DbCommand) As DbDataReader Implements IDatabaseConnector.oCreateDataReader
        ' ExecuteReader needs the command's connection to be open.
        Return oCommand.ExecuteReader()
    End Function

    ''' <summary>
    ''' Die SQL-Server, die sich im Netzwerk melden (Server bzw. Server\Instanz); leer, wenn die
    ''' Suche nicht möglich ist.
    ''' </summary>
    Public Function oGetAllSQLServerInNetwork() As ArrayList Implements IDatabaseConnector.oGetAllSQLServerInNetwork
        Dim oServers As New ArrayList
        ' Any failure of the enumeration is swallowed; servers added before it stay in the list.
        Try
            For Each oRow As DataRow In SqlDataSourceEnumerator.Instance.GetDataSources().Rows
                ' Example: ServerName "SRV1" with InstanceName "SQLEXPRESS" gives
                ' "SRV1\SQLEXPRESS". A default instance (NULL or empty InstanceName) gives just
                ' "SRV1".
                oServers.Add(oRow("ServerName").ToString & If(IsDBNull(oRow("InstanceName")) OrElse oRow("InstanceName").ToString = "", "", "\" & oRow("InstanceName").ToString))
            Next
        Catch ex As Exception
        End Try
        Return oServers
    End Function

    Public Function sGetQueryExistsTable(ByVal sTableName As String) As String Implements IDatabaseConnector.sGetQueryExistsTable
        ' xtype 'U' restricts the match to user tables; bExistsTable is true when this returns any
        ' row.
        Return "SELECT * FROM dbo.sysobjects WHERE Id = OBJECT_ID(N'[" & msName(sTableName) & "]') AND xtype = 'U'"
    End Function

    Public Function sGetQueryExistsField(ByVal sTableName As String, ByVal sFieldName As String) As String Implements IDatabaseConnector.sGetQueryExistsField
        ' The column name is compared as an N'' string literal against syscolumns rows of the
        ' table found by OBJECT_ID.
        Return "SELECT * FROM dbo.syscolumns WHERE Id = OBJECT_ID(N'[" & msName(sTableName) & "]') AND Name = N'" & msName(sFieldName) & "'"
    End Function

    Private Shared Function msName(ByVal sName As String) As String
        ' Doubles quotes for the string literal and closing brackets for the bracketed name.
        ' Example: "a]b'c" becomes "a]]b''c".
        Return sName.Replace("'", "''").Replace("]", "]]")
    End Function

End Class
