Imports System.IO
Imports System.Windows.Forms
Imports bravovel.globals.shared.Database
Imports renralin.console.shared
Imports renralin.console.shared.database
Imports renralin.framework
Imports Infragistics.Win.UltraWinTabControl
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
        ''' Connects with the connectors of bin, drops the database that the test is to create (if
        ''' any) and names a new .cfg.
        ''' </summary>
        Private Shared Function sPrepare(Optional sNewDatabase As String = Nothing) As String
            Connect()
            clsDatabaseSystems.GetInstance.RegisterDatabaseConnectors(goData, Path.Combine(sRoot, "bin"))
            If sNewDatabase IsNot Nothing Then
                Dim oMaster As New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), moServer.ToString())
                oMaster.bExecSQL("DROP DATABASE IF EXISTS " & sNewDatabase)
                oMaster.Close()
            End If
            Return Path.Combine(Path.GetTempPath(), "forms-" & Guid.NewGuid.ToString("N") & ".cfg")
        End Function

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
        ''' A configuration edited: a database without SYS_Users is refused by Speichern and by the
        ''' test, a new one is created from db\base.sql and validated, and the .cfg is written with it.
        ''' </summary>
        <Fact>
        Public Sub AppKonfiguration_CreatesAndChecksTheDatabase_AndWritesTheCfg()
            Dim sCfg As String = sPrepare("forms001_neu")
            Dim bDb As Boolean = bInstallBaseSql()
            Try
                Dim lsMessages As New List(Of String)
                OnDialog("frmAppKonfiguration",
                    Function(f)
                        Dim oPanel = oFind(Of Panel)(f, "pnlAppServer")
                        EnterDatabase(oPanel, "forms001_ol")
                        ' Speichern is refused; the connection test still reports afterwards.
                        AnswerMessage("OK", lsMessages)
                        oFind(Of Button)(f, "cmdSave").PerformClick()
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
                Assert.Equal({"Die angegebene Datenverbindung ist nicht gültig!", "Die angegebene Datenbank ist keine app.box 3.0 Datenbank!", "Die angegebene Datenbankverbindung wurde erfolgreich getestet!"}, lsMessages)
                Dim oSaved As New clsSettings With {.gsConfigFile = sCfg}
                Assert.True(oSaved.gbValid)
                Assert.Equal("Testkonfiguration", oSaved.gsConfigName)
                Assert.Equal("forms001_neu", oSaved.oDatabaseSettings.sDatabase)
            Finally
                If bDb Then Directory.Delete(Path.Combine(Application.StartupPath, "db"), True)
                File.Delete(sCfg)
            End Try
        End Sub

        ''' <summary>Saves a .cfg named "Import" for forms001 as sCfg; returns where the assistant imports it to.</summary>
        Private Shared Function sSaveImport(sCfg As String) As String
            Dim sCopy As String = Path.Combine(Application.StartupPath, "cfg", Path.GetFileName(sCfg))
            Directory.CreateDirectory(Path.GetDirectoryName(sCopy))
            Assert.True(New clsSettings With {.oDatabaseSettings = oSettings("forms001"), .gsConfigName = "Import"}.SaveFile(sCfg))
            Return sCopy
        End Function

        ''' <summary>From the start of the setup assistant, for an existing database, to the tab of the source sSource; returns the Next button.</summary>
        Private Shared Function oChooseSource(f As Form, sSource As String) As Button
            Dim oNext = oFind(Of Button)(f, "cmdNext")
            oNext.PerformClick()
            oFind(Of RadioButton)(f, "rbBestehendeDB").PerformClick()
            oNext.PerformClick()
            oFind(Of RadioButton)(f, sSource).PerformClick()
            oNext.PerformClick()
            Return oNext
        End Function

        ''' <summary>From the start of the setup assistant to its file tab, with sCfg entered there.</summary>
        Private Shared Sub ChooseConfigFile(f As Form, sCfg As String)
            oChooseSource(f, "rbKonfigDatei")
            oFind(Of Control)(f, "txtKonfigFile").Text = sCfg
        End Sub

        Private Shared Sub Answer(sFile As String)
            OnDialog("DialogForm", Function(d)
                                       AllControls(d).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFile
                                       d.AcceptButton.PerformClick()
                                       Return True
                                   End Function)
        End Sub

        ''' <summary>
        ''' The configuration assistant on a new database: created from db\base.sql, the .cfg
        ''' written where the user saves it, the Office Line database linked in the registry of
        ''' the new database, no package or licence; Filename names the written file.
        ''' </summary>
        <Fact>
        Public Sub ConfigurationAssistant_NewDatabase_WritesTheCfgAndLinksOfficeLine()
            Dim sCfg As String = sPrepare("forms001_wiz")
            Dim bDb As Boolean = bInstallBaseSql()
            Dim lsMessages As New List(Of String)
            Try
                OnDialog("frmConfigurationAssistant",
                    Function(f)
                        Dim oNext = oFind(Of Button)(f, "cmdNext")
                        oNext.PerformClick()
                        oFind(Of RadioButton)(f, "rbNeueDB").PerformClick()
                        oNext.PerformClick()
                        OnDialog("frmNewDatabase", Function(d)
                                                       Dim aoTexts = AllControls(d).OfType(Of TextBox).ToArray()
                                                       aoTexts(0).Text = moServer.sServer
                                                       aoTexts(1).Text = moServer.sUser
                                                       aoTexts(2).Text = moServer.sPassword
                                                       aoTexts(3).Text = "forms001_wiz"
                                                       d.AcceptButton.PerformClick()
                                                       Return True
                                                   End Function)
                        oFind(Of Button)(f, "cmdNewDatabaseWizard").PerformClick()
                        oNext.PerformClick()
                        oFind(Of Control)(f, "txtBezeichnung").Text = "Neue Konfiguration"
                        Answer(sCfg)
                        oNext.PerformClick()
                        ' The Office Line type, as an installed package registers it
                        gbWriteRegistry(0, "*", "System", "Fremddatenbanken\Type", "Administration", "OfficeLine 8.1", "Sage Office Line 8.1")
                        Dim oOL = oFind(Of Panel)(f, "pnlOLServer")
                        EnterDatabase(oOL, "forms001_ol")
                        AnswerMessage("OK", lsMessages)
                        AllControls(oOL).OfType(Of Button).Single().PerformClick()
                        oFind(Of Control)(f, "txtBezeichnungOL").Text = "Office Line"
                        oNext.PerformClick()
                        oNext.PerformClick()
                        oNext.PerformClick()
                        oFind(Of Button)(f, "cmdClose").PerformClick()
                        Return True
                    End Function)
                Using oWizard As New frmConfigurationAssistant
                    oWizard.ShowDialog()
                    Assert.Equal(sCfg, oWizard.Filename)
                End Using
                Assert.Equal({"Die angegebene Datenbankverbindung wurde erfolgreich getestet!"}, lsMessages)
                Assert.Equal("forms001_wiz", New clsSettings With {.gsConfigFile = sCfg}.oDatabaseSettings.sDatabase)
                Assert.Equal("forms001_wiz", goData.oAppData.oExecScalar("SELECT DB_NAME()", "").ToString())
                Assert.Equal("forms001_ol", gsGetRegistry("OLDB", "Database", ""))
                ' The console opens the linked Office Line database with the login written.
                Assert.True(goData.gbConnect(oSettings("forms001_wiz")))
                Assert.NotNull(goData.oOLData)
                Assert.Equal("OfficeLine 8.1", gsGetRegistry("System", "Fremddatenbanken\Connection", "Administration", "Office Line", ""))
            Finally
                If bDb Then Directory.Delete(Path.Combine(Application.StartupPath, "db"), True)
                File.Delete(sCfg)
                Assert.True(goData.gbConnect(oSettings("forms001")))
            End Try
        End Sub

        ''' <summary>
        ''' The setup assistant on an existing database entered by hand: a database without
        ''' SYS_Auth refused, the right one checked, the .cfg written, and on to the end.
        ''' </summary>
        <Fact>
        Public Sub SetupAssistant_ExistingDatabase_WritesTheCfgAndFinishes()
            Dim sCfg As String = sPrepare()
            Dim lsMessages As New List(Of String)
            Try
                OnDialog("frmSetupConfigurationAssistant",
                    Function(f)
                        Dim oNext = oChooseSource(f, "rbVerbindungsdaten")
                        Dim oApp = oFind(Of Panel)(f, "pnlAppServer")
                        EnterDatabase(oApp, "forms001_ol")
                        AnswerMessage("OK", lsMessages)
                        AllControls(oApp).OfType(Of Button).Single().PerformClick()
                        EnterDatabase(oApp, "forms001")
                        AnswerMessage("OK", lsMessages)
                        AllControls(oApp).OfType(Of Button).Single().PerformClick()
                        oFind(Of Control)(f, "txtBezeichnung").Text = "Bestand"
                        Answer(sCfg)
                        oNext.PerformClick()
                        Assert.Equal("finish", oFind(Of UltraTabControl)(f, "utcWizard").SelectedTab.Key)
                        oFind(Of Button)(f, "cmdClose").PerformClick()
                        Return True
                    End Function)
                Using oWizard As New frmSetupConfigurationAssistant
                    Assert.Equal(DialogResult.OK, oWizard.ShowDialog())
                    Assert.Equal(sCfg, oWizard.Filename)
                End Using
                Assert.Equal({"Die angegebene Datenbank ist keine app.box 3.0 Datenbank!", "Die angegebene Datenbankverbindung wurde erfolgreich getestet!"}, lsMessages)
                Assert.Equal("Bestand", New clsSettings With {.gsConfigFile = sCfg}.gsConfigName)
            Finally
                File.Delete(sCfg)
                Assert.True(goData.gbConnect(oSettings("forms001")))
            End Try
        End Sub

        ''' <summary>
        ''' The setup assistant imports a .cfg into the cfg folder beside the program, also when
        ''' the user goes back and on again.
        ''' </summary>
        <Fact>
        Public Sub SetupAssistant_ImportsACfg_AlsoAfterGoingBack()
            Dim sCfg As String = sPrepare()
            Dim sCopy As String = sSaveImport(sCfg)
            Try
                OnDialog("frmSetupConfigurationAssistant",
                    Function(f)
                        ChooseConfigFile(f, sCfg)
                        Dim oNext = oFind(Of Button)(f, "cmdNext")
                        oFind(Of Button)(f, "cmdPrev").PerformClick()
                        oNext.PerformClick()
                        oNext.PerformClick()
                        Assert.Equal("dbconnectionol", oFind(Of UltraTabControl)(f, "utcWizard").SelectedTab.Key)
                        AnswerMessage("Yes")
                        oFind(Of Button)(f, "cmdCancel").PerformClick()
                        Return True
                    End Function)
                Using oWizard As New frmSetupConfigurationAssistant
                    oWizard.ShowDialog()
                End Using
                Assert.Equal("Import", New clsSettings With {.gsConfigFile = sCopy}.gsConfigName)
            Finally
                File.Delete(sCfg)
                File.Delete(sCopy)
            End Try
        End Sub

        ''' <summary>
        ''' At the console's first start, with no database connected: the imported .cfg is checked
        ''' on Next, the Office Line database is linked in its database, and the imported file is
        ''' the result, also after a cancel that the user takes back.
        ''' </summary>
        <Fact>
        Public Sub SetupAssistant_ImportedCfg_CheckedLinkedAndKept()
            Dim sCfg As String = sPrepare()
            Dim sCopy As String = sSaveImport(sCfg)
            gbWriteRegistry(0, "*", "System", "Fremddatenbanken\Type", "Administration", "OfficeLine 8.1", "Sage Office Line 8.1")
            Try
                For Each bCancel In {False, True}
                    Assert.False(goData.gbConnect(oSettings("forms001_fehlt")))
                    OnDialog("frmSetupConfigurationAssistant",
                        Function(f)
                            ChooseConfigFile(f, sCfg)
                            oFind(Of Button)(f, "cmdNext").PerformClick()
                            Assert.Equal("dbconnectionol", oFind(Of UltraTabControl)(f, "utcWizard").SelectedTab.Key)
                            If bCancel Then
                                ' Under Mono the dialog closes after the No all the same.
                                AnswerMessage("No")
                                oFind(Of Button)(f, "cmdCancel").PerformClick()
                                Return True
                            End If
                            Dim oOL = oFind(Of Panel)(f, "pnlOLServer")
                            EnterDatabase(oOL, "forms001_ol")
                            AnswerMessage("OK")
                            AllControls(oOL).OfType(Of Button).Single().PerformClick()
                            oFind(Of Control)(f, "txtBezeichnungOL").Text = "Office Line"
                            oFind(Of Button)(f, "cmdNext").PerformClick()
                            oFind(Of Button)(f, "cmdClose").PerformClick()
                            Return True
                        End Function)
                    Using oWizard As New frmSetupConfigurationAssistant
                        oWizard.ShowDialog()
                        Assert.Equal(sCopy, oWizard.Filename)
                    End Using
                    If Not bCancel Then Assert.Equal("OfficeLine 8.1", gsGetRegistry("System", "Fremddatenbanken\Connection", "Administration", "Office Line", ""))
                Next
            Finally
                File.Delete(sCfg)
                File.Delete(sCopy)
                Assert.True(goData.gbConnect(oSettings("forms001")))
                goData.oAppData.bExecSQL("DELETE FROM APP_Registry WHERE Section LIKE 'Fremddat%'")
            End Try
        End Sub

    End Class

End Namespace
