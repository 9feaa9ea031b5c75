Imports System.IO
Imports System.Windows.Forms
Imports bravovel.globals.shared.Database
Imports renralin.console.shared
Imports renralin.console.shared.database
Imports renralin.framework
Imports Xunit

Namespace Forms

    ''' <summary>The console's configuration dialogs, on the SQL Server stand-in.</summary>
    Public Class KonfigurationTests
        Inherits FormsTest

        Private Shared ReadOnly moServer As clsDatabaseSettings = oSettings("master")

        ''' <summary>Types server, login and database into the connector's embedded form.</summary>
        Private Shared Sub EnterDatabase(oPanel As Control, sDatabase As String)
            Dim aoCombos = AllControls(oPanel).OfType(Of ComboBox).ToArray()
            Dim aoTexts = AllControls(oPanel).OfType(Of TextBox).ToArray()
            aoCombos(0).Text = moServer.sServer
            aoTexts(0).Text = moServer.sUser
            aoTexts(1).Text = moServer.sPassword
            aoCombos(1).Text = sDatabase
        End Sub

        ''' <summary>
        ''' The copy of db\base.sql beside the running program (here the test runner), as the
        ''' console installs it.
        ''' </summary>
        Friend Shared Function bInstallBaseSql() As Boolean
            Dim sDb As String = Path.Combine(Application.StartupPath, "db")
            Dim bNew As Boolean = Not Directory.Exists(sDb)
            Directory.CreateDirectory(sDb)
            File.Copy(Path.Combine(sRoot, "bin", "db", "base.sql"), Path.Combine(sDb, "base.sql"), True)
            Return bNew
        End Function

        ''' <summary>
        ''' A configuration edited: a database without SYS_Users is refused, a new one is created
        ''' from db\base.sql and validated, and the .cfg is written with it.
        ''' </summary>
        <Fact>
        Public Sub AppKonfiguration_CreatesAndChecksTheDatabase_AndWritesTheCfg()
            Connect()
            clsDatabaseSystems.GetInstance.RegisterDatabaseConnectors(goData, Path.Combine(sRoot, "bin"))
            Dim oMaster As New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), moServer.ToString())
            oMaster.bExecSQL("DROP DATABASE IF EXISTS forms001_neu")
            oMaster.Close()
            Dim sCfg As String = Path.Combine(Path.GetTempPath(), "forms-" & Guid.NewGuid.ToString("N") & ".cfg")
            Dim bDb As Boolean = bInstallBaseSql()
            Try
                Dim lsMessages As New List(Of String)
                OnDialog("frmAppKonfiguration",
                    Function(f)
                        Dim oPanel = oFind(Of Panel)(f, "pnlAppServer")
                        EnterDatabase(oPanel, "forms001_ol")
                        AnswerMessage("OK", lsMessages)
                        AllControls(oPanel).OfType(Of Button).Single().PerformClick()
                        OnDialog("frmNewDatabase", Function(d)
                                                       Dim aoTexts = AllControls(d).OfType(Of TextBox).ToArray()
                                                       aoTexts(0).Text = moServer.sServer
                                                       aoTexts(1).Text = moServer.sUser
                                                       aoTexts(2).Text = moServer.sPassword
                                                       aoTexts(3).Text = "forms001_neu"
                                                       AnswerMessage("OK", lsMessages)
                                                       d.AcceptButton.PerformClick()
                                                       Return True
                                                   End Function)
                        oFind(Of Button)(f, "cmdNewDatabase").PerformClick()
                        oFind(Of Control)(f, "txtKonfiguration").Text = "Testkonfiguration"
                        oFind(Of Button)(f, "cmdSave").PerformClick()
                        Return True
                    End Function)
                Using oForm As New frmAppKonfiguration(sCfg)
                    Assert.Equal(DialogResult.OK, oForm.ShowDialog())
                End Using
                Assert.Equal({"Die angegebene Datenbank ist keine app.box 3.0 Datenbank!", "Die angegebene Datenbankverbindung wurde erfolgreich getestet!"}, lsMessages)
                Dim oSaved As New clsSettings With {.gsConfigFile = sCfg}
                Assert.True(oSaved.gbValid)
                Assert.Equal("Testkonfiguration", oSaved.gsConfigName)
                Assert.Equal("forms001_neu", oSaved.oDatabaseSettings.sDatabase)
            Finally
                If bDb Then Directory.Delete(Path.Combine(Application.StartupPath, "db"), True)
                File.Delete(sCfg)
            End Try
        End Sub

    End Class

End Namespace
