Imports System.Data.Common

Namespace Database
#Region "Interfaces"

    ''' <summary>
    ''' Factory für System Daten
    ''' </summary>
    Public Interface IDatabaseConnector

        ''' <summary>
        ''' definiert die von der Factory abzubildende Datenbank
        ''' </summary>
        ReadOnly Property sDatabaseSystem() As String

        ''' <summary>
        ''' Wenn wahr so sind alle Möglichkeiten der Factory mit einer RenraLin nutzbar.
        ''' </summary>
        ReadOnly Property bIsRenraLinCompatible() As Boolean

        ''' <summary>
        ''' Liefert einen DB-ConnectionString 
        ''' </summary>
        ''' <param name="sParams">ConnectionString Parameters</param>
        Default ReadOnly Property sGetConnectionString(ByVal sParams As String) As String

        ''' <summary>
        ''' Erstellt ein neues Connection-Objekt
        ''' </summary>
        ''' <param name="sConnectionString">ConnectionString-Parameters</param>
        ''' <param name="bOpenConnection">Connection direkt öffnen?</param>
        Function oCreateConnection(ByVal sConnectionString As String, ByVal bOpenConnection As Boolean) As DbConnection

        ''' <summary>
        ''' Erstellt einen neuen Parameter
        ''' </summary>
        Function oCreateParamter() As DbParameter

        ''' <summary>
        ''' Erstellt ein neues Command-Objekt
        ''' </summary>
        ''' <param name="sQuery">Statement</param>
        ''' <param name="oConnection">Connection</param>
        Function oCreateCommand(ByVal sQuery As String, ByVal oConnection As DbConnection) As DbCommand

        ''' <summary>
        ''' Erstellt ein neues Command-Objekt
        ''' </summary>
        ''' <param name="sQuery">Statement</param>
        ''' <param name="oConnection">Connection</param>
        ''' <param name="oTransaction">Transaction</param>
        Function oCreateCommand(ByVal sQuery As String, ByVal oConnection As DbConnection, ByVal oTransaction As DbTransaction) As DbCommand

        ''' <summary>
        ''' Erstellt ein neues DataAdapter-Objekt
        ''' </summary>
        ''' <param name="sQuery">Statement</param>
        ''' <param name="oConnection">Connection</param>
        Function oCreateDataAdapter(ByVal sQuery As String, ByVal oConnection As DbConnection) As DbDataAdapter

        ''' <summary>
        ''' Erstellt ein neues DataReader-Objekt
        ''' </summary>
        ''' <param name="oCommand">Command-Objekt</param>
        Function oCreateDataReader(ByVal oCommand As DbCommand) As DbDataReader

        ''' <summary>
        ''' Gibt alle SQL-Server im Netzwerk zurück.
        ''' </summary>
        Function oGetAllSQLServerInNetwork() As ArrayList


        ''' <summary>
        ''' Erstellt ein neues Query um eine Tabelle in der DB zu prüfen
        ''' </summary>
        ''' <param name="sTableName">Name der Tabelle</param>
        ''' <returns>Query</returns>
        Function sGetQueryExistsTable(ByVal sTableName As String) As String

        ''' <summary>
        ''' Erstellt ein neues Query um ein Feld in einer Tabelle der DB zu prüfen
        ''' </summary>
        ''' <param name="sTableName">Name der Tabelle</param>
        ''' <param name="sFieldName">Name des Feldes</param>
        ''' <returns>Query</returns>
        Function sGetQueryExistsField(ByVal sTableName As String, ByVal sFieldName As String) As String

    End Interface

#End Region

End Namespace
