Imports System.Data.Common
Imports renralin.framework.Database
Imports renralin.framework.users

''' <summary>
''' The state of the running console: its database engine and the signed-in user.
''' </summary>
Public Module mdlGlobalFramework

    Public goData As New clsFrameworkDatabaseEngine
    ''' <summary>The signed-in user; set by the console's sign-in.</summary>
    Public goUserData As clsUser

    ''' <summary>
    ''' The next running number of a key (such as a table name), counted in SYS_Tan from 1.
    ''' </summary>
    Public Function glGetTAN(sKey As String) As Long
        Dim oParams As New Dictionary(Of String, Object) From {{"@Tabelle", sKey}}

        If goQuery("SET XACT_ABORT ON; BEGIN TRAN; SELECT Tan FROM SYS_Tan WITH (UPDLOCK, HOLDLOCK) WHERE Tabelle = @Tabelle", oParams).Rows.Count = 0 Then
            gbExec("INSERT INTO SYS_Tan (Tabelle, Tan) VALUES (@Tabelle, 1)", oParams)
        Else
            gbExec("UPDATE SYS_Tan SET Tan = Tan + 1 WHERE Tabelle = @Tabelle", oParams)
        End If
        Return CLng(goQuery("SELECT Tan FROM SYS_Tan WHERE Tabelle = @Tabelle; COMMIT TRAN;", oParams).Rows(0)("Tan"))
    End Function

    Private Function goParameters(oValues As IDictionary(Of String, Object)) As DbParameter()
        Return oValues.Select(Function(oValue)
                                  Dim oParam As DbParameter = goData.oAppData.oDatabaseInterface.oCreateParamter()
                                  oParam.ParameterName = oValue.Key
                                  oParam.Value = If(oValue.Value, DBNull.Value)
                                  Return oParam
                              End Function).ToArray()
    End Function

    ''' <summary>Runs a statement with parameters on the app.box database.</summary>
    Friend Function gbExec(sSQL As String, oValues As IDictionary(Of String, Object)) As Boolean
        Dim oError As Exception = Nothing
        Return goData.oAppData.bExecSQL(sSQL, goParameters(oValues), oError)
    End Function

    ''' <summary>Runs a query with parameters on the app.box database.</summary>
    Friend Function goQuery(sSQL As String, oValues As IDictionary(Of String, Object)) As DataTable
        Dim oTable As New DataTable

        With goData.oAppData
            .bCheckConnection()
            Using oAdapter As DbDataAdapter = .oDatabaseInterface.oCreateDataAdapter(sSQL, .oConnection)
                oAdapter.SelectCommand.Parameters.AddRange(goParameters(oValues))
                oAdapter.Fill(oTable)
            End Using
        End With
        Return oTable
    End Function

End Module
