' Defines the forms that a database backend provides for server settings and for creating a new
' database, plus read-only access to the new connection's values.
Namespace database

    Public Interface IDatabaseConnectorForms
        ReadOnly Property DatabaseSystem As String

        Function GetFormSQLServerdaten(ByVal DatabaseEngine As [shared].Database.clsDatabaseEngine, ByVal DatabaseConnector As [shared].Database.IDatabaseConnector) As bravovel.globals.win.database.dialogs.frmSQLServerdatenBase

        Function GetFormNewDatabase() As Windows.Forms.Form
        Function GetFormNewDatabase(ByVal sProofQuery As String) As Windows.Forms.Form
        Function GetFormNewDatabase(ByVal sProofQuery As String, ByVal sInitSQLScript As String) As Windows.Forms.Form

    End Interface

    ''' <summary>
    ''' Read-only server, user, password and database values from a form that creates a new
    ''' database.
    ''' </summary>
    Public Interface INewDatabaseForm
        ReadOnly Property Server As String
        ReadOnly Property User As String
        ReadOnly Property Password As String
        ReadOnly Property Database As String
    End Interface

End Namespace
