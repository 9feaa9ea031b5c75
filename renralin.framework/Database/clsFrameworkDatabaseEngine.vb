Imports bravovel.globals.[shared].Cryptography
Imports bravovel.globals.[shared].Database

Namespace Database

    ''' <summary>
    ''' The database engine of the running console: the registered database systems and the open
    ''' databases, the app.box database (oAppData) and the Office Line database (oOLData).
    ''' </summary>
    Public Class clsFrameworkDatabaseEngine
        Inherits clsDatabaseEngine

        Public Property oAppData As clsDatabaseConnection
        Public Property oOLData As clsDatabaseConnection
        ''' <summary>All open databases: "AppData", and "OLData" when the Office Line database is connected.</summary>
        Public ReadOnly Property oDatabases As New Dictionary(Of String, clsDatabaseConnection)

        ''' <summary>
        ''' Connects the app.box database of the settings and then the Office Line database that
        ''' the setup assistant stored in its registry (OLDB: Server, Database, User, Password).
        ''' </summary>
        ''' <returns>True when the app.box database is open.</returns>
        Public Function gbConnect(oSettings As clsDatabaseSettings) As Boolean
            Dim oConnector As IDatabaseConnector = goGetDatabaseConnector(oSettings.sServerSystem)

            oDatabases.Clear()
            oAppData = Nothing
            oOLData = Nothing
            If oConnector Is Nothing Then Return False

            Dim oApp As New clsDatabaseConnection(oConnector, oSettings.ToString(), True)
            If Not oApp.bConnectionOpen Then Return False
            oAppData = oApp
            oDatabases.Add("AppData", oApp)

            ' A new database has no registry yet; gbCheckBasicDatabase creates it after connecting.
            Dim sServer As String = If(oApp.bExistsTable("APP_Registry"), gsGetRegistry("OLDB", "Server", ""), "")
            If sServer <> "" Then
                Dim oCrypto As New clsTripleDES("ApplicationFramework#001", "$crypt#2")
                Dim oOL As New clsDatabaseConnection(oConnector, New clsDatabaseSettings(oSettings.sServerSystem, sServer, oCrypto.Decrypt(gsGetRegistry("OLDB", "User", "")),
                                                                                        oCrypto.Decrypt(gsGetRegistry("OLDB", "Password", "")), gsGetRegistry("OLDB", "Database", "")).ToString(), True)
                If oOL.bConnectionOpen Then
                    oOLData = oOL
                    oDatabases.Add("OLData", oOL)
                End If
            End If

            Return True
        End Function

    End Class

End Namespace
