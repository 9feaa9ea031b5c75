Imports bravovel.globals.shared.Database
Imports bravovel.globals.win.database
Imports bravovel.globals.win.database.dialogs

''' <summary>
''' Die Dialoge des Datenbanksystems "MSSQL": Serverdaten und neue Datenbank.
''' </summary>
Public Class clsMSSQLConnectorForms
    Implements IDatabaseConnectorForms

    ''' <summary>
    ''' Same name as clsMSSQLConnector.sDatabaseSystem, the system these forms belong to.
    ''' </summary>
    Public ReadOnly Property DatabaseSystem As String Implements IDatabaseConnectorForms.DatabaseSystem
        Get
            Return "MSSQL"
        End Get
    End Property

    Public Function GetFormSQLServerdaten(ByVal DatabaseEngine As clsDatabaseEngine, ByVal DatabaseConnector As IDatabaseConnector) As frmSQLServerdatenBase Implements IDatabaseConnectorForms.GetFormSQLServerdaten
        ' Creates a new dialog on each call, typed as frmSQLServerdatenBase.
        Return New frmSQLServerdaten(DatabaseEngine, DatabaseConnector)
    End Function

    Public Function GetFormNewDatabase() As Form Implements IDatabaseConnectorForms.GetFormNewDatabase
        ' Empty proof query and script mean frmNewDatabase skips both steps.
        Return New frmNewDatabase("", "")
    End Function

    Public Function GetFormNewDatabase(ByVal sProofQuery As String) As Form Implements IDatabaseConnectorForms.GetFormNewDatabase
        ' Only the script step is skipped.
        Return New frmNewDatabase(sProofQuery, "")
    End Function

    Public Function GetFormNewDatabase(ByVal sProofQuery As String, ByVal sInitSQLScript As String) As Form Implements IDatabaseConnectorForms.GetFormNewDatabase
        Return New frmNewDatabase(sProofQuery, sInitSQLScript)
    End Function

End Class
