Imports System.IO
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.database.connectors.mssql
Imports Infragistics.Win.UltraWinEditors
Imports bravovel.globals.win.BRAVOVELInfragistics
Imports Xunit

Namespace dblayer

    ''' <summary>
    ''' Integration tests of the database layer against SQL Server. Each test uses a newly named
    ''' table and drops it at the end. The first test only registers a connector and looks it up by
    ''' name. The others connect through oConnect, build a table, and check script execution,
    ''' lookups, parameters, transactions, BLOB export, and filling a combo box from a parameter
    ''' string in its Tag. Many of these methods report failure by returning False, Nothing or a
    ''' default instead of throwing, and the asserts rely on that.
    ''' </summary>
    Public Class DatabaseConnectionTests

        <Fact>
        Public Sub EnginePicksTheConnectorBySystemName()
            Dim oEngine As New clsDatabaseEngine
            Dim oConnector As New clsMSSQLConnector
            oEngine.RegisterDatabaseSystem(oConnector.sDatabaseSystem, oConnector)
            ' The lookup ignores case, so "mssql" finds the connector registered under its own
            ' system name; an unknown system gives Nothing.
            Assert.Same(oConnector, oEngine.goGetDatabaseConnector("mssql"))
            Assert.Null(oEngine.goGetDatabaseConnector("Oracle"))
        End Sub

        <Fact>
        Public Sub ScriptBatchesBuildATableThatTheConnectionReads()
            Dim oData As clsDatabaseConnection = oConnect()
            Dim sTable As String = sNewTable()
            Dim sDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), sTable)).FullName
            ' GO lines split the script into batches, and the upper- and lower-case forms show the
            ' separator is matched regardless of case; the second batch holds two inserts.
            File.WriteAllText(Path.Combine(sDir, "init.sql"),
                "CREATE TABLE " & sTable & " (ID int NOT NULL PRIMARY KEY, Name nvarchar(50) NULL)" & vbCrLf & "GO" & vbCrLf &
                "INSERT INTO " & sTable & " (ID, Name) VALUES (1, N'eins')" & vbCrLf &
                "INSERT INTO " & sTable & " (ID, Name) VALUES (2, NULL)" & vbCrLf & "go" & vbCrLf)
            ' Uses bare LF line ends; the middle batch is invalid SQL, so only ID 3 gets inserted
            ' and the batch with ID 4 never runs.
            File.WriteAllText(Path.Combine(sDir, "bad.sql"), "INSERT INTO " & sTable & " (ID) VALUES (3)" & vbLf & "GO" & vbLf & "SELECT FROM" & vbLf & "GO" & vbLf & "INSERT INTO " & sTable & " (ID) VALUES (4)")

            ' The script name is resolved against the folder passed as the second argument.
            Assert.True(oData.bExecSQLScript("init.sql", sDir))
            Assert.True(oData.bExistsTable(sTable))
            Assert.False(oData.bExistsTable(sTable & "X"))
            Assert.True(oData.bExistsField(sTable, "Name"))
            Assert.False(oData.bExistsField(sTable, "Datei"))
            Assert.Equal(2, oData.oGetQueryData("SELECT * FROM " & sTable).Rows.Count)
            ' A failing query returns Nothing rather than throwing.
            Assert.Null(oData.oGetQueryData("SELECT * FROM " & sTable & "X"))
            Assert.Equal("eins", oData.oLookup("Name", sTable, "ID = 1"))
            ' The default is returned both for a NULL field and, below, for a missing row.
            Assert.Equal("-", oData.oLookup("Name", sTable, "ID = 2", "-"))
            Assert.Equal("-", oData.oLookup("Name", sTable, "ID = 9", "-"))
            ' The row is indexed by column name; ID 2 is the row whose Name is NULL.
            Assert.Equal(2, oData.oLookupRow(sTable, "Name IS NULL")("ID"))

            ' a failing batch stops the script
            Assert.False(oData.bExecSQLScript("bad.sql", sDir))
            ' A maximum of 3 proves that the batch before the failure ran and the batch after it
            ' did not.
            Assert.Equal(3, CInt(oData.oExecScalar("SELECT MAX(ID) FROM " & sTable, 0)))
            oData.bExecSQL("DROP TABLE " & sTable)
        End Sub

        <Fact>
        Public Sub ParametersTransactionsAndBlobs()
            Dim oData As clsDatabaseConnection = oConnect()
            Dim sTable As String = sNewTable()
            Dim oError As Exception = Nothing
            Assert.True(oData.bExecSQL("CREATE TABLE " & sTable & " (ID int NOT NULL PRIMARY KEY, Datei varbinary(max) NULL)"))
            ' Values run from 0 to 250 and then repeat; comparing all 70000 bytes catches
            ' truncated or reordered data.
            Dim abData As Byte() = Enumerable.Range(0, 70000).Select(Function(i) CByte(i Mod 251)).ToArray
            Dim oParameter = oData.oDatabaseInterface.oCreateParamter
            oParameter.ParameterName = "@Datei"
            oParameter.DbType = DbType.Binary
            oParameter.Value = abData
            ' The parameter goes in as an array; oError receives the exception when the call
            ' fails, as checked at the end.
            Assert.True(oData.bExecSQL("INSERT INTO " & sTable & " (ID, Datei) VALUES (1, @Datei)", {oParameter}, oError))
            Assert.True(oData.bExecSQL("INSERT INTO " & sTable & " (ID) VALUES (2)", oError))

            Dim sFile As String = Path.GetTempFileName()
            Assert.True(oData.bWriteBLOB(sTable, "Datei", "ID = 1", sFile))
            Assert.Equal(abData, File.ReadAllBytes(sFile))
            ' Row 2 has a NULL Datei, so nothing is exported and the result is False.
            Assert.False(oData.bWriteBLOB(sTable, "Datei", "ID = 2", sFile))

            ' The transaction is begun on the underlying connection and passed to bExecSQL; after
            ' Rollback both rows remain, so the count is 2.
            Dim oTrans = oData.oConnection.BeginTransaction()
            Assert.True(oData.bExecSQL("DELETE FROM " & sTable & " WHERE ID = 1", Nothing, oTrans))
            oTrans.Rollback()
            Assert.Equal(2, CInt(oData.oExecScalar("SELECT COUNT(*) FROM " & sTable, 0)))

            ' Inserting ID 2 again violates the primary key, so the call returns False and hands
            ' back the exception.
            Assert.False(oData.bExecSQL("INSERT INTO " & sTable & " (ID) VALUES (2)", oError))
            Assert.NotNull(oError)
            oData.bExecSQL("DROP TABLE " & sTable)
        End Sub

        <Fact>
        Public Sub ComboListIsReadFromTheTableInItsTag()
            Dim oData As clsDatabaseConnection = oConnect()
            Dim sTable As String = sNewTable()
            oData.bExecSQL("CREATE TABLE " & sTable & " (Code nvarchar(10) NOT NULL, Bezeichnung nvarchar(50) NOT NULL, Typ int NOT NULL)")
            oData.bExecSQL("INSERT INTO " & sTable & " VALUES (N'B', N'Zweiter', 1), (N'A', N'Erster', 1), (N'C', N'Anderer', 2)")
            ' The Tag is a parameter string naming the table, WHERE clause, sort column, value and
            ' text columns; AddAllItem:=1 adds a leading entry.
            Dim oCombo As New UltraComboEditor With {.Tag = "Table:=" & sTable & ";Clause:=Typ = 1;OrderBy:=Code;DataValue:=Code;DataText:=Bezeichnung;AddAllItem:=1"}

            gReadComboList(oCombo, oData)
            ' Typ = 1 keeps rows A and B, and sorting by Code puts "Erster" before "Zweiter",
            ' after the added "--Alle--" entry.
            Assert.Equal({"--Alle--", "Erster", "Zweiter"}, oCombo.Items.Cast(Of Infragistics.Win.ValueListItem).Select(Function(o) o.DisplayText))
            ' Item 1 is the first data row, and its DataValue comes from the Code column.
            Assert.Equal("A", oCombo.Items(1).DataValue)
            oData.bExecSQL("DROP TABLE " & sTable)
        End Sub

    End Class

End Namespace
