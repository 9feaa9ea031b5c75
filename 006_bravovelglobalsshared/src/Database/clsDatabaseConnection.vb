Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace Database

    ''' <summary>
    ''' Eine Verbindung zu einer Datenbank über den Connector ihres Datenbanksystems.
    ''' </summary>
    Public Class clsDatabaseConnection

        Private ReadOnly moConnector As IDatabaseConnector
        Private ReadOnly msConnectionString As String
        Private ReadOnly moConnection As DbConnection

        ''' <param name="sConnectionString">Parameterstring (Server:=...;Database:=...) oder
        ''' fertiger ConnectionString des Connectors</param>
        Public Sub New(ByVal oConnector As IDatabaseConnector, ByVal sConnectionString As String, Optional ByVal bOpenConnection As Boolean = True)
            moConnector = oConnector
            msConnectionString = If(sConnectionString.Contains(":="), oConnector(sConnectionString), sConnectionString)
            moConnection = oConnector.oCreateConnection(msConnectionString, False)
            If bOpenConnection Then bCheckConnection()
        End Sub

        Public ReadOnly Property oConnection As DbConnection
            Get
                Return moConnection
            End Get
        End Property

        Public ReadOnly Property sConnectionString As String
            Get
                Return msConnectionString
            End Get
        End Property

        Public ReadOnly Property oDatabaseInterface As IDatabaseConnector
            Get
                Return moConnector
            End Get
        End Property

        Public ReadOnly Property bConnectionOpen As Boolean
            Get
                Return moConnection.State = ConnectionState.Open
            End Get
        End Property

        ''' <summary>
        ''' Öffnet die Verbindung, falls sie nicht offen ist.
        ''' </summary>
        ''' <returns>True, wenn die Verbindung offen ist</returns>
        Public Function bCheckConnection() As Boolean
            Try
                If moConnection.State <> ConnectionState.Open Then
                    moConnection.Close()
                    moConnection.Open()
                End If
            Catch ex As Exception
            End Try
            Return bConnectionOpen
        End Function

        Public Sub Close()
            moConnection.Close()
        End Sub

        ''' <returns>Ergebnis der Abfrage, Nothing bei einem Fehler</returns>
        Public Function oGetQueryData(ByVal sSQL As String) As DataTable
            Try
                bCheckConnection()
                Dim oTable As New DataTable
                Using oAdapter = moConnector.oCreateDataAdapter(sSQL, moConnection)
                    oAdapter.Fill(oTable)
                End Using
                Return oTable
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Liefert die erste Zeile der Tabelle zur Bedingung, Nothing wenn keine passt.
        ''' </summary>
        Public Function oLookupRow(ByVal sTable As String, ByVal sWhere As String) As DataRow
            Dim oTable As DataTable = oGetQueryData("SELECT TOP 1 * FROM " & sTable & msWhere(sWhere))
            If oTable Is Nothing OrElse oTable.Rows.Count = 0 Then Return Nothing
            Return oTable.Rows(0)
        End Function

        ''' <summary>
        ''' Liefert den Wert eines Feldes der ersten passenden Zeile, oDefault wenn keine Zeile
        ''' passt oder der Wert NULL ist.
        ''' </summary>
        Public Function oLookup(ByVal sField As String, ByVal sTable As String, ByVal sWhere As String, Optional ByVal oDefault As Object = Nothing) As Object
            If Regex.IsMatch(sField, "^\w+$") Then sField = "[" & sField & "]"
            Return oExecScalar("SELECT TOP 1 " & sField & " FROM " & sTable & msWhere(sWhere), oDefault)
        End Function

        ''' <summary>
        ''' Liefert den ersten Wert der Abfrage, oDefault bei NULL, ohne Ergebnis oder bei einem
        ''' Fehler.
        ''' </summary>
        Public Function oExecScalar(ByVal sSQL As String, ByVal oDefault As Object) As Object
            Try
                bCheckConnection()
                Using oCommand = moConnector.oCreateCommand(sSQL, moConnection)
                    Dim oValue As Object = oCommand.ExecuteScalar()
                    If oValue Is Nothing OrElse oValue Is DBNull.Value Then Return oDefault
                    Return oValue
                End Using
            Catch ex As Exception
                Return oDefault
            End Try
        End Function

        ''' <summary>
        ''' Führt ein Statement aus, wahlweise in einer Transaktion dieser Verbindung.
        ''' </summary>
        ''' <param name="oError">erhält den Fehler, wenn das Statement scheitert</param>
        Public Function bExecSQL(ByVal sSQL As String, Optional ByRef oError As Exception = Nothing, Optional ByVal oTransaction As DbTransaction = Nothing) As Boolean
            Return mbExecSQL(sSQL, Nothing, oError, oTransaction)
        End Function

        Public Function bExecSQL(ByVal sSQL As String, ByVal oParams As DbParameter(), ByRef oError As Exception) As Boolean
            Return mbExecSQL(sSQL, oParams, oError, Nothing)
        End Function

        Private Function mbExecSQL(ByVal sSQL As String, ByVal oParams As DbParameter(), ByRef oError As Exception, ByVal oTransaction As DbTransaction) As Boolean
            Try
                bCheckConnection()
                Using oCommand = If(oTransaction Is Nothing, moConnector.oCreateCommand(sSQL, moConnection), moConnector.oCreateCommand(sSQL, moConnection, oTransaction))
                    If oParams IsNot Nothing Then oCommand.Parameters.AddRange(oParams)
                    Try
                        oCommand.ExecuteNonQuery()
                    Finally
                        oCommand.Parameters.Clear()
                    End Try
                End Using
                Return True
            Catch ex As Exception
                oError = ex
                Return False
            End Try
        End Function

        Public Function bExistsTable(ByVal sTableName As String) As Boolean
            Dim oTable As DataTable = oGetQueryData(moConnector.sGetQueryExistsTable(sTableName))
            Return oTable IsNot Nothing AndAlso oTable.Rows.Count > 0
        End Function

        Public Function bExistsField(ByVal sTableName As String, ByVal sFieldName As String) As Boolean
            Dim oTable As DataTable = oGetQueryData(moConnector.sGetQueryExistsField(sTableName, sFieldName))
            Return oTable IsNot Nothing AndAlso oTable.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Führt eine SQL-Skriptdatei aus, deren Batches durch Zeilen mit "GO" getrennt sind. Das
        ''' Skript bricht beim ersten fehlerhaften Batch ab.
        ''' </summary>
        ''' <param name="sDirectory">Verzeichnis der Datei, leer für den Ordner "db" beim Programm</param>
        Public Function bExecSQLScript(ByVal sFileName As String, ByVal sDirectory As String) As Boolean
            If sDirectory = "" Then sDirectory = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "db")
            Dim sFile As String = Path.Combine(sDirectory, sFileName)
            If Not File.Exists(sFile) Then Return False

            For Each sBatch As String In Regex.Split(File.ReadAllText(sFile), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If sBatch.Trim <> "" AndAlso Not bExecSQL(sBatch) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Schreibt den Inhalt eines BLOB-Feldes in eine Datei.
        ''' </summary>
        ''' <returns>True, wenn ein Wert gefunden und geschrieben wurde</returns>
        Public Function bWriteBLOB(ByVal sTable As String, ByVal sField As String, ByVal sWhere As String, ByVal sFileName As String) As Boolean
            Dim abData = TryCast(oExecScalar("SELECT " & sField & " FROM " & sTable & msWhere(sWhere), Nothing), Byte())
            If abData Is Nothing Then Return False
            Try
                File.WriteAllBytes(sFileName, abData)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Shared Function msWhere(ByVal sWhere As String) As String
            Return If(String.IsNullOrWhiteSpace(sWhere), "", " WHERE " & sWhere)
        End Function

    End Class

End Namespace
