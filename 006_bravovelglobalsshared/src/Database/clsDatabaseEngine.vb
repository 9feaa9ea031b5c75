Namespace Database

    ''' <summary>
    ''' Hält die registrierten Datenbanksysteme (z.B. "MSSQL") mit ihren Connectoren.
    ''' </summary>
    Public Class clsDatabaseEngine

        Private ReadOnly moDatabaseSystems As New Dictionary(Of String, IDatabaseConnector)(StringComparer.OrdinalIgnoreCase)

        Public Sub RegisterDatabaseSystem(ByVal sDatabaseSystem As String, ByVal oConnector As IDatabaseConnector)
            moDatabaseSystems(sDatabaseSystem) = oConnector
        End Sub

        ''' <summary>
        ''' Liefert den Connector des Datenbanksystems, Nothing wenn keiner registriert ist.
        ''' </summary>
        Public Function goGetDatabaseConnector(ByVal sDatabaseSystem As String) As IDatabaseConnector
            Dim oConnector As IDatabaseConnector = Nothing
            moDatabaseSystems.TryGetValue(If(sDatabaseSystem, ""), oConnector)
            Return oConnector
        End Function

    End Class

End Namespace
