Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc
Imports bravovel.globals.win.database.dialogs

''' <summary>
''' Serverdaten-Dialog für SQL Server: liest die Datenbanken des Servers aus sys.databases.
''' </summary>
Public Class frmSQLServerdaten

    Public Sub New(ByVal oDatabaseEngine As clsDatabaseEngine, ByVal oDatabaseConnector As IDatabaseConnector)
        MyBase.New(oDatabaseEngine, oDatabaseConnector)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the server's database names in name order, or an empty list while no server is
    ''' entered.
    ''' </summary>
    Protected Overrides Function oReadDatabases() As List(Of String)
        Dim oDatabases As New List(Of String)
        With oDatabaseSettings
            If .sServer = "" Then Return oDatabases
            ' Connects to master, which every SQL Server instance has, so the list can be read
            ' before a database of the settings is chosen.
            Dim oConnection As New clsDatabaseConnection(moDatabaseConnector, gsGetServerParameterString(.sServerSystem, .sServer, .sUser, .sPassword, "master"))
            Dim oTable As DataTable = oConnection.oGetQueryData("SELECT name FROM sys.databases ORDER BY name")
            ' Closing here is enough: the DataTable already holds the rows.
            oConnection.Close()
            ' When no table comes back, the list stays empty.
            If oTable IsNot Nothing Then oDatabases.AddRange(oTable.Rows.Cast(Of DataRow).Select(Function(oRow) oRow("name").ToString))
        End With
        Return oDatabases
    End Function

End Class
