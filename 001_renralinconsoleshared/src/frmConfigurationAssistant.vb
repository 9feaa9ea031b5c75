Imports bravovel.globals.shared.Cryptography
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc
Imports bravovel.globals.win.Database
Imports bravovel.globals.win.database.dialogs
Imports renralin.framework
Imports bravovel.globals.win

''' <summary>
''' Wizard that produces a configuration file by moving through tabs identified by string keys.
''' cmdNext_Click and cmdPrev_Click pick the target tab from the current key and the mode flags.
''' utcWizard_SelectedTabChanging does the work tied to leaving a tab and can veto the move.
''' mTabChanged recomputes the caption and button states after every change. The caller reads the
''' resulting path through Filename.
''' </summary>
Public Class frmConfigurationAssistant
#Region "Member"
    ''' <summary>
    ''' Mirrors rbNeueDB. It sends configmode to createdatabase instead of configexistingdb, and it
    ''' sends dbconnectionabx on to dbconnectionol instead of straight to pluginpackage.
    ''' </summary>
    Private mbNewDatabase As Boolean
    ''' <summary>
    ''' Mirrors rbVerbindungsdaten and matters only on the existing-database path. True means the
    ''' connection is entered on dbconnectionabx; False means a config file is imported on
    ''' openconfigfile.
    ''' </summary>
    Private mbSelectDatabase As Boolean
    ''' <summary>
    ''' While True, both validation handlers stay quiet. cmdNewDatabaseWizard_Click sets it around
    ''' its own settings changes so no message boxes appear.
    ''' </summary>
    Private mbSilent As Boolean
    ''' <summary>
    ''' Gathers the config name, the database settings and the config file path before they are
    ''' written. Load creates a new instance each time.
    ''' </summary>
    Private moSettings As clsSettings
    ''' <summary>
    ''' Written only by moFormServer_ValidateDatabaseConnection. It gates Next on createdatabase and
    ''' dbconnectionabx.
    ''' </summary>
    Private mbNewDatabaseValid As Boolean
    ''' <summary>
    ''' Written only by moFormServerOL_ValidateDatabaseConnection. It gates Next on dbconnectionol.
    ''' </summary>
    Private mbNewOLDatabaseValid As Boolean
    ''' <summary>
    ''' Declared WithEvents so the BeforeReadDatabases and ValidateDatabaseConnection handlers below
    ''' receive its events. It edits the app database connection.
    ''' </summary>
    Private WithEvents moFormServer As frmSQLServerdatenBase
    ''' <summary>
    ''' A second, independent instance of the same form type that edits the OL database connection.
    ''' </summary>
    Private WithEvents moFormServerOL As frmSQLServerdatenBase
    ''' <summary>
    ''' Backing field for Filename. It is emptied before a write is attempted, set after a
    ''' successful write or an import, and emptied again by a confirmed cancel.
    ''' </summary>
    Private msFileName As String
    ''' <summary>
    ''' Registry section name passed to gbWriteRegistry in mbCheckOLDB.
    ''' </summary>
    Private Const msSectionFremddaten As String = "Fremddatenbanken"
    ''' <summary>
    ''' Registry class used both in the APP_Registry lookups and in the writes in mbCheckOLDB.
    ''' </summary>
    Private Const msClassAdministration As String = "Administration"
#End Region

    ''' <summary>
    ''' Read by the caller after the dialog closes. An empty string means nothing was written or
    ''' imported, or the user confirmed the cancel.
    ''' </summary>
    Public ReadOnly Property Filename() As String
        Get
            Return msFileName
        End Get
    End Property

    ''' <summary>
    ''' Resets every flag and the result on each load. It then builds both embedded server forms
    ''' from the MSSQL connector-form factory and hosts them in their panels.
    ''' </summary>
    Private Sub frmConfigurationAssistant_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mbNewDatabase = False
        mbSelectDatabase = False
        moSettings = New clsSettings
        mbNewDatabaseValid = False
        mbNewOLDatabaseValid = False
        msFileName = ""

        Dim oDBParent As IDatabaseConnectorForms
        oDBParent = renralin.console.shared.database.clsDatabaseSystems.GetInstance().GetConnectorForms("MSSQL")

        If Not oDBParent Is Nothing Then
            moFormServer = oDBParent.GetFormSQLServerdaten(goData, goData.goGetDatabaseConnector("MSSQL"))
            bravovel.globals.win.Misc.GlobalMisc.InsertFormInControl(moFormServer, Me.pnlAppServer)
            moFormServer.SelectDatabase()

            ' Uses the same factory and connector as the app form, but a separate instance, so
            ' each panel keeps its own settings and events.
            moFormServerOL = oDBParent.GetFormSQLServerdaten(goData, goData.goGetDatabaseConnector("MSSQL"))
            bravovel.globals.win.Misc.GlobalMisc.InsertFormInControl(moFormServerOL, Me.pnlOLServer)
            moFormServerOL.SelectDatabase()
        Else
            ' Without connector forms there is nothing to host in the panels, so the load fails
            ' instead of showing an empty wizard.
            Throw New Exception("Die Formulare zur Bearbeitung der Datenbankverbindung können nicht geladen werden!")
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when DialogResult is Cancel, which is the value a modal form gets
    ''' from cmdCancel's Close or from the title-bar close. Any other result closes the form without
    ''' asking and keeps msFileName.
    ''' </summary>
    Private Sub frmConfigurationAssistant_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            ' Answering No sets e.Cancel, so the form stays open on the current tab.
            e.Cancel = MessageBox.Show("Sind Sie sicher, dass sie den Konfigurations-Assistenten beenden wollen, ohne die Konfiguration abzuschließen?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No
            ' Only a confirmed cancel clears the result; answering No keeps it.
            If Not e.Cancel Then msFileName = ""
        End If
    End Sub

    Private Sub utcWizard_SelectedTabChanging(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangingEventArgs) Handles utcWizard.SelectedTabChanging
        'Wenn der aktuelle Tab gewechselt werden soll, muss das gekapselt werden, damit ein Abbruch stattfinden kann, falls die Verbindungsdaten für die Datenbank nicht OK sind.
        If Me.utcWizard.SelectedTab Is Nothing Then
        Else
            ' The key is that of the tab being left, whatever the direction. For example, Prev
            ' from pluginpackage also installs the package named in txtPlugins.
            Select Case Me.utcWizard.SelectedTab.Key
                Case "start"
                Case "configmode"
                Case "createdatabase"
                Case "dbconnectionabx"
                Case "configexistingdb"
                Case "openconfigfile"
                    ' A path that does not exist lets the tab be left with no import and no
                    ' reconnect.
                    If System.IO.File.Exists(txtKonfigFile.Text) Then
                        ' Each leave (Prev too) copies the file again.
                        moSettings.gsConfigFile = RenraLinGlobals.ImportConfigFile(txtKonfigFile.Text)
                        ' Points goData at moSettings.oDatabaseSettings as they stand after the
                        ' import.
                        goData.gbConnect(moSettings.oDatabaseSettings)
                    End If
                Case "dbconnectionol"
                    ' mbCheckOLDB returns True on every path, so leaving this tab always goes
                    ' ahead. What leaving the tab actually triggers is its registry writes.
                    e.Cancel = Not mbCheckOLDB()
                Case "pluginpackage"
                    ' An empty field skips the step. A failed install shows a warning and keeps
                    ' the user on the tab.
                    If txtPlugins.Text.Trim <> "" Then
                        If Not clsInstallPackage.GetInstance.InstallPackage(txtPlugins.Text) Then
                            MessageBox.Show("Beim Installieren des Plugin-Packages ist ein Fehler aufgetreten!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            e.Cancel = True 'beim Installieren der Plugins ist es scheinbar aufgetreten!
                        End If
                    End If
                Case "licenses"
                    ' Works like the plugin case: an empty field skips the step, and a failed
                    ' license install keeps the tab.
                    If txtLicense.Text.Trim <> "" Then
                        If Not clsInstallLicense.GetInstance.InstallLicense(txtLicense.Text) Then
                            MessageBox.Show("Beim Installieren der Lizenz-Datei ist ein Fehler aufgetreten!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            e.Cancel = True
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Called after tab changes, text edits and validation results. Prev is always enabled. Next
    ''' starts as True and is narrowed only for the keys listed below.
    ''' </summary>
    Private Sub mTabChanged()
        Dim bEnableNext, bEnablePrev As Boolean

        bEnableNext = True
        bEnablePrev = True

        lblCaption.Text = Me.utcWizard.SelectedTab.Text

        Select Case Me.utcWizard.SelectedTab.Key
            Case "start"
            Case "configmode"
            Case "createdatabase"
                bEnableNext = mbNewDatabaseValid
            Case "dbconnectionabx"
                ' Both a validated connection and a non-blank name are needed. A name of "  "
                ' trims to "" and disables Next.
                bEnableNext = mbNewDatabaseValid And txtBezeichnung.Text.Trim <> ""
            Case "configexistingdb"
            Case "openconfigfile"
                ' Enabled only for an existing file, which matches the import done on Next.
                bEnableNext = System.IO.File.Exists(txtKonfigFile.Text)
            Case "dbconnectionol"
                bEnableNext = mbNewOLDatabaseValid And txtBezeichnungOL.Text.Trim <> ""
            Case "pluginpackage"
                ' A blank field allows skipping the step. A non-blank path must exist. "  " counts
                ' as blank, even though File.Exists would be False for it.
                bEnableNext = txtPlugins.Text.Trim = "" OrElse System.IO.File.Exists(txtPlugins.Text)
            Case "licenses"
                bEnableNext = txtLicense.Text.Trim = "" OrElse System.IO.File.Exists(txtLicense.Text)
        End Select

        cmdNext.Enabled = bEnableNext
        cmdPrev.Enabled = bEnablePrev

    End Sub

    ''' <summary>
    ''' Changing SelectedTab raises SelectedTabChanging for the tab being left, which can cancel the
    ''' move. Keys without a case here, such as finish, make Next do nothing.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        'finde aktuellen Tab
        Select Case Me.utcWizard.SelectedTab.Key
            Case "start"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("configmode")

            Case "configmode"
                If mbNewDatabase Then
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("createdatabase")
                Else
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("configexistingdb")
                End If
            Case "createdatabase"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("dbconnectionabx")
            Case "dbconnectionabx"
                ' The result is cleared first so that a failed write leaves Filename empty.
                msFileName = ""
                moSettings.gsConfigName = txtBezeichnung.Text
                ' Takes the connection exactly as edited in the embedded app server form.
                moSettings.oDatabaseSettings = moFormServer.oDatabaseSettings
                ' On failure the wizard shows a warning and stays on this tab with no further
                ' steps.
                If Not moSettings.gbWriteSettings() Then
                    MessageBox.Show("Beim Speichern der Konfiguration ist ein Fehler aufgetreten!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Exit Sub
                End If
                ' After a successful write, gsConfigFile holds the path the caller will receive.
                msFileName = moSettings.gsConfigFile
                ' goData is connected to the new database before the check, so the check runs
                ' against it.
                goData.gbConnect(moSettings.oDatabaseSettings)

                ' A False result keeps the user on this tab with an error. On success, a new
                ' database goes on to the OL connection and an existing one goes straight to
                ' plugins.
                If gbCheckBasicDatabase(True) Then
                    If mbNewDatabase Then
                        Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("dbconnectionol")
                    Else
                        Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("pluginpackage")
                    End If
                Else
                    MessageBox.Show("Die gewählte app.box Datenbank konnte nicht auf die aktuelle Version aktualisiert werden.", "Datenbank aktualisieren", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Case "configexistingdb"
                If mbSelectDatabase Then
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("dbconnectionabx")
                Else
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("openconfigfile")
                End If
            Case "openconfigfile"
                ' The chosen file is imported and connected first, so the check runs on its
                ' database, and the imported file is the result.
                moSettings.gsConfigFile = RenraLinGlobals.ImportConfigFile(txtKonfigFile.Text)
                goData.gbConnect(moSettings.oDatabaseSettings)
                ' The path is set before the check, so Filename already holds the imported file
                ' even when the check fails and the wizard stays here.
                msFileName = moSettings.gsConfigFile

                If gbCheckBasicDatabase(True) Then
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("pluginpackage")

                Else
                    MessageBox.Show("Die gewählte app.box Datenbank konnte nicht auf die aktuelle Version aktualisiert werden.", "Datenbank aktualisieren", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

            Case "dbconnectionol"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("pluginpackage")
            Case "pluginpackage"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("licenses")
            Case "licenses"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("finish")
        End Select

    End Sub

    ''' <summary>
    ''' Mirrors the branches of cmdNext_Click so Back returns to the tab that led here. On start,
    ''' configmode and finish there is no case, so Prev does nothing there even though it is
    ''' enabled.
    ''' </summary>
    Private Sub cmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrev.Click
        Select Case Me.utcWizard.SelectedTab.Key
            Case "configexistingdb"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("configmode")
            Case "createdatabase"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("configmode")
            Case "dbconnectionabx"
                If mbNewDatabase Then
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("createdatabase")
                Else
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("configexistingdb")
                End If
            Case "openconfigfile"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("configexistingdb")
            Case "dbconnectionol"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("dbconnectionabx")
            Case "pluginpackage"
                ' Checks both flags in the same order as the forward path. For example, existing
                ' database with entered connection gives dbconnectionabx; existing database with
                ' imported file gives openconfigfile.
                If mbNewDatabase Then
                    Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("dbconnectionol")
                Else
                    If mbSelectDatabase Then
                        Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("dbconnectionabx")
                    Else
                        Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("openconfigfile")
                    End If
                End If
            Case "licenses"
                Me.utcWizard.SelectedTab = Me.utcWizard.Tabs("pluginpackage")
        End Select
    End Sub

#Region "Datenbankverbindung"

    ''' <summary>
    ''' Opens the OL database, reads its version from USysSetup, and searches APP_Registry in the
    ''' app database for a matching type key. If a key is found, it stores the OL connection data,
    ''' with encrypted user and password, in several registry entries. The function returns True in
    ''' every case.
    ''' </summary>
    Private Function mbCheckOLDB() As Boolean
        Dim oDB As IDatabaseConnector
        Dim oConnect As clsDatabaseConnection
        ' Used only to encrypt the user and password before they are stored in the registry.
        Dim oTripleDES As New clsTripleDES("ApplicationFramework#001", "$crypt#2")
        Dim oSettings As clsDatabaseSettings

        Dim sVersion As String
        Dim sOLDB, sDBKey As String

        ' App settings come from the app server form. The OL settings are read directly from
        ' moFormServerOL further down.
        oSettings = moFormServer.oDatabaseSettings

        oDB = goData.goGetDatabaseConnector(moFormServerOL.oDatabaseSettings.sServerSystem)

        'Verbindung zur OL-DB herstellen
        oConnect = New clsDatabaseConnection(oDB, moFormServerOL.oDatabaseSettings.ToString, True)

        ' goData is reconnected to the app database, so the oAppData lookups below read that
        ' database.
        goData.gbConnect(oSettings)

        If oConnect.bConnectionOpen Then
            ' Nz turns a missing row into "". With an empty version the first pattern ends in %%,
            ' so it matches the same keys as the fallback.
            sVersion = Nz(oConnect.oLookup("Value", "USysSetup", "Tree = 'Admin' AND Token = 'Info' AND Property = 'Version'"), "")

            sDBKey = Nz(goData.oAppData.oLookup("Key", "APP_Registry", "UserID = 0 AND Station = '*' AND RootKey = " & gsSQLString("System") & " AND Section = " & _
                                                                        gsSQLString("Fremddatenbanken\Type") & " AND Class = " & gsSQLString(msClassAdministration) & " AND [Key] LIKE " & gsSQLString("OfficeLine%" & sVersion & "%")), "")
            'Alternative versuchen, like E4 oder Office2003AddIn zu prüfen
            If sDBKey = "" Then
                ' The fallback drops the version and takes whatever key oLookup returns for the
                ' bare prefix pattern.
                sDBKey = Nz(goData.oAppData.oLookup("Key", "APP_Registry", "UserID = 0 AND Station = '*' AND RootKey = " & gsSQLString("System") & " AND Section = " & _
                                                                        gsSQLString("Fremddatenbanken\Type") & " AND Class = " & gsSQLString(msClassAdministration) & " AND [Key] LIKE " & gsSQLString("OfficeLine%")), "")
            End If

            ' When no key is found, nothing is written, but the function still returns True.
            If sDBKey <> "" Then
                Dim oDBSettings As clsDatabaseSettings = moFormServerOL.oDatabaseSettings
                ' For example, server SQL1 and database OL give
                ' "Aktiv:=-1;Server:=SQL1;Database:=OL;User:=…;Password:=…;", where the
                ' credentials are TripleDES output.
                sOLDB = String.Format("Aktiv:=-1;Server:={0};Database:={1};User:={2};Password:={3};", oDBSettings.sServer, oDBSettings.sDatabase, oTripleDES.Encrypt(oDBSettings.sUser), oTripleDES.Encrypt(oDBSettings.sPassword))
                ' Stored under the key found above, in the Fremddatenbanken\Connection section for
                ' user 0 and station "*".
                gbWriteRegistry(0, "*", "System", "Fremddatenbanken\Connection", msClassAdministration, "Office Line", sDBKey, sOLDB)
                ' The three-argument overload also stores server and database in plain text and
                ' the credentials encrypted, in section OLDB.
                gbWriteRegistry("OLDB", "Server", oDBSettings.sServer)
                gbWriteRegistry("OLDB", "Database", oDBSettings.sDatabase)
                gbWriteRegistry("OLDB", "User", oTripleDES.Encrypt(oDBSettings.sUser))
                gbWriteRegistry("OLDB", "Password", oTripleDES.Encrypt(oDBSettings.sPassword))
                ' Records "Office Line" as the standard external database under the administration
                ' class.
                gbWriteRegistry("System", msSectionFremddaten, msClassAdministration, "Standard_OLDB", "Office Line")
                oDBSettings = Nothing
            End If

            ' Only a connection that opened is closed. One that failed to open is just released
            ' below.
            oConnect.Close()
        End If
        oConnect = Nothing

        Return True
    End Function

#End Region

    Private Sub utcWizard_SelectedTabChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles utcWizard.SelectedTabChanged
        Call mTabChanged()
    End Sub

    Private Sub rbVerbindungsdaten_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbVerbindungsdaten.CheckedChanged
        ' The flag is read only when Next or Prev is clicked, so changing the option has no effect
        ' until then.
        mbSelectDatabase = rbVerbindungsdaten.Checked
    End Sub

    Private Sub rbNeueDB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbNeueDB.CheckedChanged
        mbNewDatabase = rbNeueDB.Checked
    End Sub

    ''' <summary>
    ''' Shows the new-database dialog, using the script db\base.sql next to the executable. On OK,
    ''' it copies the new server, user, password and database into the app server form and validates
    ''' them without message boxes.
    ''' </summary>
    Private Sub cmdNewDatabaseWizard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewDatabaseWizard.Click
        Dim oDBParent As IDatabaseConnectorForms
        Dim oNewDatabaseForm As Form

        oDBParent = renralin.console.shared.database.clsDatabaseSystems.GetInstance().GetConnectorForms("MSSQL")
        If Not oDBParent Is Nothing Then
            oNewDatabaseForm = oDBParent.GetFormNewDatabase("SELECT * FROM SYS_Users", System.IO.Path.Combine(System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "db"), "base.sql"))
            If oNewDatabaseForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Suppresses the validation messages while the settings are filled in by code. It
                ' is reset after mTabChanged.
                mbSilent = True
                ' Reloads the server list first so the newly used server is available before it is
                ' assigned.
                moFormServer.ReloadAvailableSevers()
                moFormServer.oDatabaseSettings.sServer = CType(oNewDatabaseForm, INewDatabaseForm).Server
                moFormServer.oDatabaseSettings.sUser = CType(oNewDatabaseForm, INewDatabaseForm).User
                moFormServer.oDatabaseSettings.sPassword = CType(oNewDatabaseForm, INewDatabaseForm).Password
                moFormServer.oDatabaseSettings.sDatabase = CType(oNewDatabaseForm, INewDatabaseForm).Database
                moFormServer.ValidateDatabase()
                ' Refreshes Next from whatever mbNewDatabaseValid holds after the validation.
                Call mTabChanged()
                mbSilent = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' With chkRenraLinDBOnly checked, this drops every database that opens but has no SYS_Auth
    ''' table. Databases that cannot be opened stay in the list.
    ''' </summary>
    Private Sub moFormServer_BeforeReadDatabases(ByVal Sender As Object, ByVal Settings As bravovel.globals.shared.Database.clsDatabaseSettings, ByVal Databases As System.Collections.Generic.List(Of String)) Handles moFormServer.BeforeReadDatabases
        Dim oDB As IDatabaseConnector
        Dim oConnect As clsDatabaseConnection
        Dim sConnectionString As String

        If chkRenraLinDBOnly.Checked Then
            oDB = goData.goGetDatabaseConnector(Settings.sServerSystem)

            ' Iterates backwards so RemoveAt(i) only shifts entries already visited. For example,
            ' with [A,B,C] and B lacking the table: i=2 keeps C, i=1 removes B, and i=0 sees A.
            For i As Integer = Databases.Count - 1 To 0 Step -1
                sConnectionString = gsGetServerParameterString(Settings.sServerSystem, Settings.sServer, Settings.sUser, Settings.sPassword, Databases(i))

                'Verbindung zur Datenbank aufbauen
                oConnect = New clsDatabaseConnection(oDB, oDB.sGetConnectionString(sConnectionString), True)

                If oConnect.bConnectionOpen Then
                    If Not oConnect.bExistsTable("SYS_Auth") Then Databases.RemoveAt(i)
                    oConnect.Close()
                End If
                oConnect = Nothing
            Next i

        End If
    End Sub

    ''' <summary>
    ''' Same filter for the OL form, controlled by chkOLDBOnly. Databases that open without a
    ''' KHKMandanten table are removed.
    ''' </summary>
    Private Sub moFormServerOL_BeforeReadDatabases(ByVal Sender As Object, ByVal Settings As bravovel.globals.shared.Database.clsDatabaseSettings, ByVal Databases As System.Collections.Generic.List(Of String)) Handles moFormServerOL.BeforeReadDatabases
        Dim oDB As IDatabaseConnector
        Dim oConnect As clsDatabaseConnection
        Dim sConnectionString As String

        If chkOLDBOnly.Checked Then
            oDB = goData.goGetDatabaseConnector(Settings.sServerSystem)

            For i As Integer = Databases.Count - 1 To 0 Step -1
                sConnectionString = gsGetServerParameterString(Settings.sServerSystem, Settings.sServer, Settings.sUser, Settings.sPassword, Databases.Item(i))

                'Verbindung zur Datenbank aufbauen
                oConnect = New clsDatabaseConnection(oDB, oDB.sGetConnectionString(sConnectionString), True)

                If oConnect.bConnectionOpen Then
                    If Not oConnect.bExistsTable("KHKMandanten") Then
                        Databases.RemoveAt(i)
                    End If
                    oConnect.Close()
                End If
                oConnect = Nothing
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Validates the app connection by asking sysobjects whether SYS_Auth exists as a user table.
    ''' At least one row means valid. Every other path leaves the result False.
    ''' </summary>
    Private Sub moFormServer_ValidateDatabaseConnection(ByVal Sender As Object, ByVal Settings As bravovel.globals.shared.Database.clsDatabaseSettings, ByRef ValidationResult As Boolean) Handles moFormServer.ValidateDatabaseConnection
        Dim sSQL As String
        Dim oData As System.Data.DataTable
        Dim sConnectionString As String
        Dim oConnect As clsDatabaseConnection

        ValidationResult = False
        sSQL = "SELECT * FROM dbo.sysobjects "
        sSQL &= "WHERE Id = OBJECT_ID(N'[SYS_Auth]') AND OBJECTPROPERTY(Id, N'IsUserTable') = 1"


        If sSQL <> "" Then
            sConnectionString = gsGetServerParameterString("MSSQL", Settings.sServer, Settings.sUser, Settings.sPassword, Settings.sDatabase)

            oConnect = New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), sConnectionString, True)

            If oConnect.bCheckConnection Then
                oData = oConnect.oGetQueryData(sSQL)

                ' A Nothing result is treated like zero rows: the database is reported as not
                ' being an app database.
                If Not oData Is Nothing Then
                    If oData.Rows.Count = 0 Then
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine app.box 3.0 Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbankverbindung wurde erfolgreich getestet!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ValidationResult = True
                    End If
                Else
                    If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine app.box 3.0 Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                'Mitteilung, dass die Verbindung zur angegebenen Datenbank nicht hergestellt werden kann
                If Not mbSilent Then MessageBox.Show("Es konnte keine Verbindung zu der angegebenen Datenbank hergestellt werden!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        ' Stores the outcome and refreshes the buttons so Next follows the latest test.
        mbNewDatabaseValid = ValidationResult
        Call mTabChanged()
    End Sub

    ''' <summary>
    ''' Same check for the OL connection, looking for KHKMandanten. The outcome feeds
    ''' mbNewOLDatabaseValid.
    ''' </summary>
    Private Sub moFormServerOL_ValidateDatabaseConnection(ByVal Sender As Object, ByVal Settings As bravovel.globals.shared.Database.clsDatabaseSettings, ByRef ValidationResult As Boolean) Handles moFormServerOL.ValidateDatabaseConnection
        Dim sSQL As String
        Dim oData As System.Data.DataTable
        Dim sConnectionString As String
        Dim oConnect As clsDatabaseConnection

        ValidationResult = False
        sSQL = "SELECT * FROM dbo.sysobjects "
        sSQL &= "WHERE Id = OBJECT_ID(N'[KHKMandanten]') AND OBJECTPROPERTY(Id, N'IsUserTable') = 1"


        If sSQL <> "" Then
            sConnectionString = gsGetServerParameterString("MSSQL", Settings.sServer, Settings.sUser, Settings.sPassword, Settings.sDatabase)

            oConnect = New clsDatabaseConnection(goData.goGetDatabaseConnector("MSSQL"), sConnectionString, True)

            If oConnect.bCheckConnection Then
                oData = oConnect.oGetQueryData(sSQL)

                If Not oData Is Nothing Then
                    If oData.Rows.Count = 0 Then
                        'Mitteilung, dass die eingestellte Datenbank keine OL-Datenbank ist!
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine OfficeLine Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbankverbindung wurde erfolgreich getestet!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ValidationResult = True
                    End If
                Else
                    'Mitteilung, dass die eingestellte Datenbank keine OL-Datenbank ist!
                    If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine OfficeLine Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                'Mitteilung, dass die Verbindung zur angegebenen Datenbank nicht hergestellt werden kann
                If Not mbSilent Then MessageBox.Show("Es konnte keine Verbindung zu der angegebenen Datenbank hergestellt werden!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        mbNewOLDatabaseValid = ValidationResult
        Call mTabChanged()
    End Sub

    ''' <summary>
    ''' Handles both name boxes, because each one gates Next on its own connection tab.
    ''' </summary>
    Private Sub txtBezeichnung_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBezeichnung.ValueChanged, txtBezeichnungOL.ValueChanged
        Call mTabChanged()
    End Sub


    ''' <summary>
    ''' The dialog opens at the current text. Cancelling it leaves the text unchanged.
    ''' </summary>
    Private Sub txtKonfigFile_EditorButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtKonfigFile.EditorButtonClick
        OpenFileDialogCFG.FileName = txtKonfigFile.Text
        If OpenFileDialogCFG.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtKonfigFile.Text = OpenFileDialogCFG.FileName
        End If
    End Sub

    Private Sub txtPlugins_EditorButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtPlugins.EditorButtonClick
        OpenFileDialogPlugins.FileName = txtPlugins.Text
        If OpenFileDialogPlugins.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtPlugins.Text = OpenFileDialogPlugins.FileName
        End If
    End Sub

    Private Sub txtLicense_EditorButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtLicense.EditorButtonClick
        OpenFileDialogLizenz.FileName = txtLicense.Text
        If OpenFileDialogLizenz.ShowDialog = Windows.Forms.DialogResult.OK Then
            txtLicense.Text = OpenFileDialogLizenz.FileName
        End If
    End Sub

    Private Sub txtKonfigFile_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtKonfigFile.ValueChanged
        Call mTabChanged()
    End Sub

    Private Sub txtPlugins_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPlugins.ValueChanged
        Call mTabChanged()
    End Sub

    Private Sub txtLicense_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLicense.ValueChanged
        Call mTabChanged()
    End Sub

    Private Sub chkRenraLinDBOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkRenraLinDBOnly.CheckedChanged
        ' Re-reads the app server form's database list so the changed filter setting takes effect.
        moFormServer.ReloadDatabases()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing goes through frmConfigurationAssistant_FormClosing and its confirmation prompt.
        Me.Close()
    End Sub
End Class
