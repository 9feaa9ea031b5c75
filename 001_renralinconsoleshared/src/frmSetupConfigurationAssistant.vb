' Runs a tabbed setup wizard that produces a configuration file for the primary database and can
' also link a second database by writing registry entries. Two embedded server forms, one per
' panel, raise events that this form handles. BeforeReadDatabases trims the offered database list
' to those containing a marker table, and ValidateDatabaseConnection checks the chosen database
' and stores the result in a validity flag. mTabChanged recomputes the Next button from those
' flags and from the text fields whenever the tab, a name or the file path changes. cmdNext_Click
' and cmdPrev_Click move between tabs by key and branch on the radio-button flags, while
' SelectedTabChanging imports a chosen file or links the second database as a tab is left. The
' Filename property hands the written or imported configuration file back to the caller.
Imports bravovel.globals.shared.Database
Imports bravovel.globals.shared.Misc
Imports bravovel.globals.win.Misc
Imports bravovel.globals.win.database
Imports bravovel.globals.win.database.dialogs
Imports System.IO
Imports bravovel.globals.shared.Cryptography
Imports renralin.framework
Imports renralin.console.shared.database

Public Class frmSetupConfigurationAssistant

    ''' <summary>
    ''' Set by rbNeueDB. It picks createdatabase or configexistingdb after configmode, and on
    ''' dbconnectionabx it decides whether dbconnectionol or finish comes next.
    ''' </summary>
    Dim mbNewDatabase As Boolean
    ''' <summary>
    ''' Set by rbVerbindungsdaten. On configexistingdb it chooses entering connection data
    ''' (dbconnectionabx) over importing a file (openconfigfile).
    ''' </summary>
    Dim mbSelectDatabase As Boolean
    ''' <summary>
    ''' True only while cmdNewDatabaseWizard_Click validates the newly created database, so both
    ''' validation handlers skip their message boxes during that call.
    ''' </summary>
    Dim mbSilent As Boolean

    ''' <summary>
    ''' Created fresh on each Load. It holds the configuration name, database settings and file path
    ''' that are written or imported, and it supplies the settings passed to goData.gbConnect.
    ''' </summary>
    Private moSettings As clsSettings

    ''' <summary>
    ''' Written only by the two ValidateDatabaseConnection handlers and read by mTabChanged. Both
    ''' start False on Load, so Next stays disabled on the database tabs until a validation
    ''' succeeds.
    ''' </summary>
    Dim mbNewDatabaseValid As Boolean
    Dim mbNewOLDatabaseValid As Boolean

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to the form's BeforeReadDatabases and
    ''' ValidateDatabaseConnection events. moFormServer edits the primary connection in
    ''' pnlAppServer, and moFormServerOL edits the second one in pnlOLServer.
    ''' </summary>
    Private WithEvents moFormServer As frmSQLServerdatenBase
    Private WithEvents moFormServerOL As frmSQLServerdatenBase
    ''' <summary>
    ''' Backs Filename. It is cleared on Load, at the start of the dbconnectionabx step and on a
    ''' confirmed cancel, and it is set once a configuration is written or imported.
    ''' </summary>
    Private msFileName As String

    ''' <summary>
    ''' Section and class names used for the registry lookups and writes in mbCheckOLDB.
    ''' </summary>
    Private Const msSectionFremddaten As String = "Fremddatenbanken"
    Private Const msClassAdministration As String = "Administration"

#Region "Property"
    ''' <summary>
    ''' Liefert den Namen der erstellten Konfigurationsdatei zurück bzw. einen
    ''' leeren String, wenn die Konfiguration abgebrochen wurde.
    ''' </summary>
    Public ReadOnly Property Filename() As String
        Get
            Return msFileName
        End Get
    End Property
#End Region

#Region "Create"
    ''' <summary>
    ''' Resets all wizard state and builds both embedded server forms from the MSSQL connector-forms
    ''' provider, each with its own goData connector. If no provider is registered, an exception is
    ''' thrown and the form cannot load.
    ''' </summary>
    Private Sub frmSetupConfigurationAssistant_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Dim SystemDBControl As IDatabaseConnectorForms

        mbNewDatabase = False
        mbSelectDatabase = False

        moSettings = New clsSettings
        mbNewDatabaseValid = False
        mbNewOLDatabaseValid = False

        msFileName = ""

        SystemDBControl = clsDatabaseSystems.GetInstance.GetConnectorForms("MSSQL")

        If SystemDBControl IsNot Nothing Then
            moFormServer = SystemDBControl.GetFormSQLServerdaten(goData, goData.goGetDatabaseConnector("MSSQL"))
            InsertFormInControl(moFormServer, pnlAppServer)

            moFormServer.SelectDatabase()

            moFormServerOL = SystemDBControl.GetFormSQLServerdaten(goData, goData.goGetDatabaseConnector("MSSQL"))
            InsertFormInControl(moFormServerOL, pnlOLServer)

            moFormServerOL.SelectDatabase()
        Else
            Throw New Exception("Die Formulare zur Bearbeitung der Datenbankverbindung können nicht geladen werden!")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Prüft, ob der Assistent die Arbeit abgeschlossen hat.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub frmSetupConfigurationAssistant_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Reached through cmdCancel, whose DialogResult is Cancel; cmdClose sets OK and closes
        ' without asking. Filename reads empty once the user confirms the cancel; answering No
        ' keeps it.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            e.Cancel = MessageBox.Show("Sind Sie sicher, dass sie den Konfigurations-Assistenten beenden wollen, ohne die Konfiguration abzuschließen?", _
                                       Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No
            If Not e.Cancel Then msFileName = ""
        End If
    End Sub

    ''' <summary>
    ''' Fires on every tab change, including those that cmdNext_Click and cmdPrev_Click set in code.
    ''' SelectedTab is still the tab being left. Setting e.Cancel keeps the user on that tab, and
    ''' only two keys have any action.
    ''' </summary>
    Private Sub utcWizard_SelectedTabChanging(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangingEventArgs) Handles utcWizard.SelectedTabChanging
        If utcWizard.SelectedTab IsNot Nothing Then
            Select Case utcWizard.SelectedTab.Key
                Case "start"

                Case "configmode"

                Case "createdatabase"

                Case "dbconnectionabx"

                Case "configexistingdb"

                Case "openconfigfile"
                    If File.Exists(txtKonfigFile.Text) Then
                        ' Leaving this tab in either direction (Next or Prev) copies the chosen
                        ' file into the cfg folder beside the executable. The copy, not the source
                        ' file, becomes the active configuration, and gbConnect then uses the
                        ' settings read through it.
                        moSettings.gsConfigFile = RenraLinGlobals.ImportConfigFile(txtKonfigFile.Text)
                        goData.gbConnect(moSettings.oDatabaseSettings)
                    End If

                Case "dbconnectionol"
                    ' Runs whether dbconnectionol is left towards finish or back to
                    ' dbconnectionabx, so the second database is linked in both directions. The
                    ' change is cancelled when mbCheckOLDB returns False.
                    e.Cancel = Not mbCheckOLDB()
            End Select
        End If

    End Sub
#Region "Aktiviert/Deaktiviert Buttons und Text"
    ''' <summary>
    ''' Sets the caption and the Next/Prev buttons from the current tab key. Prev stays enabled on
    ''' every tab, and cmdPrev_Click does nothing for keys it has no case for, such as start.
    ''' </summary>
    Private Sub mTabChanged()
        Dim bEnableNext As Boolean = True
        Dim bEnablePrev As Boolean = True

        lblCaption.Text = utcWizard.SelectedTab.Text

        Select Case utcWizard.SelectedTab.Key
            Case "start"

            Case "configmode"

            Case "createdatabase"
                bEnableNext = mbNewDatabaseValid

            Case "dbconnectionabx"
                ' Both parts must hold. For example, a validated database with the name "   "
                ' trims to "" and keeps Next disabled.
                bEnableNext = mbNewDatabaseValid And txtBezeichnung.Text.Trim <> ""

            Case "configexistingdb"

            Case "openconfigfile"
                ' Re-evaluated on each path edit through txtKonfigFile_ValueChanged, so Next
                ' follows whether the typed path exists.
                bEnableNext = File.Exists(txtKonfigFile.Text)

            Case "dbconnectionol"
                bEnableNext = mbNewOLDatabaseValid And txtBezeichnungOL.Text.Trim <> ""

        End Select

        'Next
        cmdNext.Enabled = bEnableNext

        'Prev
        cmdPrev.Enabled = bEnablePrev

    End Sub
#End Region

#Region "Next"
    ''' <summary>
    ''' Moves forward by tab key. A new database runs start, configmode, createdatabase,
    ''' dbconnectionabx, dbconnectionol, finish. Existing connection data runs configmode,
    ''' configexistingdb, dbconnectionabx, finish. A configuration file runs configexistingdb,
    ''' openconfigfile, dbconnectionol, finish.
    ''' </summary>
    Private Sub cmdNext_Click(sender As System.Object, e As System.EventArgs) Handles cmdNext.Click
        Select Case utcWizard.SelectedTab.Key
            Case "start"
                utcWizard.SelectedTab = utcWizard.Tabs("configmode")

            Case "configmode"
                If mbNewDatabase Then
                    utcWizard.SelectedTab = utcWizard.Tabs("createdatabase")
                Else
                    utcWizard.SelectedTab = utcWizard.Tabs("configexistingdb")
                End If

            Case "createdatabase"
                utcWizard.SelectedTab = utcWizard.Tabs("dbconnectionabx")

            Case "dbconnectionabx"
                ' Cleared first, so a failed write leaves Filename empty instead of pointing at an
                ' older file.
                msFileName = ""

                moSettings.gsConfigName = txtBezeichnung.Text
                ' The connection entered in the embedded primary form becomes the one that is
                ' saved.
                moSettings.oDatabaseSettings = moFormServer.oDatabaseSettings

                ' When the write fails, only a warning is shown and the wizard stays on this tab.
                If Not moSettings.gbWriteSettings Then
                    MessageBox.Show("Beim Speichern der Konfiguration ist ein Fehler aufgetreten!", Me.Text, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    msFileName = moSettings.gsConfigFile

                    ' The connection is made with the just-saved settings before
                    ' gbCheckBasicDatabase, so that check runs on the chosen database. If the
                    ' check fails, the wizard stays here but msFileName already names the written
                    ' file.
                    goData.gbConnect(moSettings.oDatabaseSettings)

                    If gbCheckBasicDatabase(True) Then
                        ' The new-database path links the Office Line database next; an
                        ' existing database is done.
                        If mbNewDatabase Then
                            utcWizard.SelectedTab = utcWizard.Tabs("dbconnectionol")
                        Else
                            utcWizard.SelectedTab = utcWizard.Tabs("finish")
                        End If
                    Else
                        MessageBox.Show("Die gewählte app.box Datenbank konnte nicht auf die aktuelle Version aktualisiert werden.", "Datenbank aktualisieren", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If

            Case "configexistingdb"
                If mbSelectDatabase Then
                    utcWizard.SelectedTab = utcWizard.Tabs("dbconnectionabx")
                Else
                    utcWizard.SelectedTab = utcWizard.Tabs("openconfigfile")
                End If

            Case "openconfigfile"
                ' The chosen file is imported and connected first, so the check runs on its
                ' database, and the imported file is the result.
                moSettings.gsConfigFile = RenraLinGlobals.ImportConfigFile(txtKonfigFile.Text)
                goData.gbConnect(moSettings.oDatabaseSettings)
                msFileName = moSettings.gsConfigFile

                'Kontrollieren, ob Datenbankverbindung neu
                If gbCheckBasicDatabase(True) Then
                    utcWizard.SelectedTab = utcWizard.Tabs("dbconnectionol")
                Else
                    MessageBox.Show("Die gewählte app.box Datenbank konnte nicht auf die aktuelle Version aktualisiert werden.", "Datenbank aktualisieren", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Case "dbconnectionol"
                ' Leaving dbconnectionol here triggers mbCheckOLDB through SelectedTabChanging
                ' before finish is shown.
                utcWizard.SelectedTab = utcWizard.Tabs("finish")

        End Select
    End Sub
#End Region

#Region "Zurück"
    ''' <summary>
    ''' Mirrors the forward routes. dbconnectionol always steps back to dbconnectionabx, even when
    ''' it was reached from openconfigfile.
    ''' </summary>
    Private Sub cmdPrev_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrev.Click
        Select Case utcWizard.SelectedTab.Key
            Case "createdatabase"
                utcWizard.SelectedTab = utcWizard.Tabs("configmode")

            Case "dbconnectionabx"
                If mbNewDatabase Then
                    utcWizard.SelectedTab = utcWizard.Tabs("createdatabase")
                Else
                    utcWizard.SelectedTab = utcWizard.Tabs("configexistingdb")
                End If

            Case "configexistingdb"
                utcWizard.SelectedTab = utcWizard.Tabs("configmode")

            Case "openconfigfile"
                utcWizard.SelectedTab = utcWizard.Tabs("configexistingdb")

            Case "dbconnectionol"
                utcWizard.SelectedTab = utcWizard.Tabs("dbconnectionabx")

        End Select
    End Sub
#End Region

#Region "OfficeLine Datenverbindung"

    ''' <summary>
    ''' Links the second database to the configuration. It reads the version from the second
    ''' database's USysSetup table, finds a matching key in APP_Registry through goData.oAppData,
    ''' and writes the connection under that key. Every path through the code shown returns True.
    ''' </summary>
    Private Function mbCheckOLDB() As Boolean
        Dim oConnector As IDatabaseConnector
        Dim oConn As clsDatabaseConnection

        Dim oAppSettings As clsDatabaseSettings
        ' Used to encrypt the user name and password before they are written to the registry.
        Dim oCrypto As New clsTripleDES("ApplicationFramework#001", "$crypt#2")

        Dim sVersion As String
        Dim sOLInstK As String
        Dim sOLInst As String

        ' The settings of the configuration, whether entered on the app.box tab or imported.
        oAppSettings = moSettings.oDatabaseSettings

        ' The connector is chosen by the second form's server system, and the connection uses that
        ' form's settings.
        oConnector = goData.goGetDatabaseConnector(moFormServerOL.oDatabaseSettings.sServerSystem)
        oConn = New clsDatabaseConnection(oConnector, moFormServerOL.oDatabaseSettings.ToString)

        'Standard OfficeLine Db schreiben
        goData.gbConnect(oAppSettings)

        ' If the second database cannot be opened, nothing is written.
        If oConn.bConnectionOpen Then

            'Aktive Version abholen
            sVersion = Nz(oConn.oLookup("Value", "USysSetup", "Tree = 'Admin' AND Token = 'Info' AND Property = 'Version'", Nothing), "")

            'Instanz prüfen
            sOLInstK = Nz(goData.oAppData.oLookup("Key", "APP_Registry", "UserID = 0 AND Station = '*' AND RootKey = " & gsSQLString("System") _
                    & " AND Section = " & gsSQLString("Fremddatenbanken\Type") & " AND Class = " & gsSQLString(msClassAdministration) _
                    & " AND [Key] LIKE " & gsSQLString("OfficeLine%" & sVersion & "%"), Nothing), "")

            ' Fallback when no key contains the version: any key with the prefix is accepted.
            If sOLInstK = "" Then
                sOLInstK = Nz(goData.oAppData.oLookup("Key", "APP_Registry", "UserID = 0 AND Station = '*' AND RootKey = " & gsSQLString("System") _
                    & " AND Section = " & gsSQLString("Fremddatenbanken\Type") & " AND Class = " & gsSQLString(msClassAdministration) _
                    & " AND [Key] LIKE 'OfficeLine%'", Nothing), "")
            End If

            ' Only a found key leads to writes. The value has the form
            ' Aktiv:=-1;Server:=srv;Database:=db;User:=enc;Password:=enc;, with server and
            ' database as entered and the credentials encrypted.
            If sOLInstK <> "" Then
                With moFormServerOL.oDatabaseSettings
                    sOLInst = String.Format("Aktiv:=-1;Server:={0};Database:={1};User:={2};Password:={3};", .sServer, .sDatabase, oCrypto.Encrypt(.sUser), oCrypto.Encrypt(.sPassword))
                    ' Written for UserID 0 and station "*" under RootKey System, like the lookup.
                    ' The section is the Connection branch, not the Type branch that was searched.
                    gbWriteRegistry(0, "*", "System", "Fremddatenbanken\Connection", msClassAdministration, "Office Line", sOLInstK, sOLInst)

                    ' A second copy of the same connection goes under the OLDB section through the
                    ' three-argument overload, again with encrypted credentials.
                    gbWriteRegistry("OLDB", "Server", .sServer)
                    gbWriteRegistry("OLDB", "Database", .sDatabase)
                    gbWriteRegistry("OLDB", "User", oCrypto.Encrypt(.sUser))
                    gbWriteRegistry("OLDB", "Password", oCrypto.Encrypt(.sPassword))

                    ' Records the same name used as the Connection entry's value name as the
                    ' Standard_OLDB value.
                    gbWriteRegistry("System", msSectionFremddaten, msClassAdministration, "Standard_OLDB", "Office Line")

                End With
            End If

            oConn.Close()

        End If

        oConn = Nothing
        Return True

    End Function

#End Region
    ''' <summary>
    ''' Runs after the new tab is selected, so mTabChanged reads the tab that is now current.
    ''' </summary>
    Private Sub utcWizard_SelectedTabChanged(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles utcWizard.SelectedTabChanged
        'Button Next sperren/freigeben
        mTabChanged()
    End Sub

#Region "Optionen"
    Private Sub rbVerbindungsdaten_CheckedChanged(sender As Object, e As System.EventArgs) Handles rbVerbindungsdaten.CheckedChanged
        mbSelectDatabase = rbVerbindungsdaten.Checked
    End Sub

    Private Sub rbNeueDB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbNeueDB.CheckedChanged
        mbNewDatabase = rbNeueDB.Checked
    End Sub

    ''' <summary>
    ''' Opens the new-database dialog with a check query and the base.sql script from the db folder
    ''' beside the executable. For example, C:\App\x.exe gives C:\App\db\base.sql. On OK, the new
    ''' connection data is copied into the primary form, validated silently, the button is disabled
    ''' and the buttons are refreshed.
    ''' </summary>
    Private Sub cmdNewDatabaseWizard_Click(sender As System.Object, e As System.EventArgs) Handles cmdNewDatabaseWizard.Click
        Dim oForm As Form
        Dim oFormConnect As IDatabaseConnectorForms

        oFormConnect = clsDatabaseSystems.GetInstance.GetConnectorForms("MSSQL")
        If oFormConnect IsNot Nothing Then
            oForm = oFormConnect.GetFormNewDatabase("SELECT * FROM SYS_Users", Path.Combine(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "db"), "base.sql"))
            If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Set before ValidateDatabase and reset at the end, so
                ' moFormServer_ValidateDatabaseConnection shows no message boxes for this check.
                mbSilent = True

                moFormServer.ReloadAvailableSevers()

                moFormServer.oDatabaseSettings.sServer = CType(oForm, INewDatabaseForm).Server
                moFormServer.oDatabaseSettings.sUser = CType(oForm, INewDatabaseForm).User
                moFormServer.oDatabaseSettings.sPassword = CType(oForm, INewDatabaseForm).Password

                moFormServer.oDatabaseSettings.sDatabase = CType(oForm, INewDatabaseForm).Database

                moFormServer.ValidateDatabase()

                CType(sender, Infragistics.Win.Misc.UltraButton).Enabled = False

                ' mbNewDatabaseValid is set by moFormServer_ValidateDatabaseConnection, and this
                ' call re-reads it for the Next button.
                mTabChanged()

                mbSilent = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the checkbox is ticked, each listed database is opened and dropped if it lacks the
    ''' SYS_Auth table. The loop runs backwards so RemoveAt never shifts an index still to be
    ''' visited. For [a,b,c] where b lacks the table, i=2 keeps c, i=1 removes b and i=0 keeps a. A
    ''' database that cannot be opened stays in the list.
    ''' </summary>
    Private Sub moFormServer_BeforeReadDatabases(Sender As Object, Settings As bravovel.globals.shared.Database.clsDatabaseSettings, Databases As System.Collections.Generic.List(Of String)) Handles moFormServer.BeforeReadDatabases
        If chkRenraLinDBOnly.Checked Then
            Dim oConnector As bravovel.globals.shared.Database.IDatabaseConnector
            Dim oConnection As bravovel.globals.shared.Database.clsDatabaseConnection
            Dim sConnectionString As String

            oConnector = goData.goGetDatabaseConnector(Settings.sServerSystem)

            For i = Databases.Count - 1 To 0 Step -1
                sConnectionString = gsGetServerParameterString(Settings.sServerSystem, Settings.sServer, Settings.sUser, Settings.sPassword, Databases(i))

                oConnection = New clsDatabaseConnection(oConnector, oConnector.sGetConnectionString(sConnectionString))
                If oConnection.bConnectionOpen Then

                    If Not oConnection.bExistsTable("SYS_Auth") Then
                        Databases.RemoveAt(i)
                    End If
                    oConnection.Close()
                End If
                oConnection = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same filter for the second database list, keyed on chkOLDBOnly and the KHKMandanten table.
    ''' </summary>
    Private Sub moFormServerOL_BeforeReadDatabases(Sender As Object, Settings As bravovel.globals.shared.Database.clsDatabaseSettings, Databases As System.Collections.Generic.List(Of String)) Handles moFormServerOL.BeforeReadDatabases
        If chkOLDBOnly.Checked Then
            Dim oConnector As bravovel.globals.shared.Database.IDatabaseConnector
            Dim oConnection As bravovel.globals.shared.Database.clsDatabaseConnection
            Dim sConnectionString As String

            oConnector = goData.goGetDatabaseConnector(Settings.sServerSystem)

            For i = Databases.Count - 1 To 0 Step -1
                sConnectionString = gsGetServerParameterString(Settings.sServerSystem, Settings.sServer, Settings.sUser, Settings.sPassword, Databases(i))

                oConnection = New clsDatabaseConnection(oConnector, oConnector.sGetConnectionString(sConnectionString))
                If oConnection.bConnectionOpen Then

                    If Not oConnection.bExistsTable("KHKMandanten") Then
                        Databases.RemoveAt(i)
                    End If
                    oConnection.Close()
                End If
                oConnection = Nothing
            Next
        End If
    End Sub

    ''' <summary>
    ''' Prüft, ob die Datenbankverbindung gültig ist
    ''' </summary>
    ''' <param name="Sender">Das auslösende Objekt</param>
    ''' <param name="ValidationResult">Gibt das Ergebnis der Prüfung zurück</param>
    Private Sub moFormServer_ValidateDatabaseConnection(Sender As Object, Settings As clsDatabaseSettings, ByRef ValidationResult As Boolean) Handles moFormServer.ValidateDatabaseConnection
        ' Queries sysobjects for a user table named SYS_Auth on an MSSQL connection built from the
        ' given settings. A failed connection, zero rows or no result table leave ValidationResult
        ' False, and a found row sets it True. The ByRef result returns to the raising form and is
        ' also stored in mbNewDatabaseValid before the buttons are refreshed.
        Dim sSQL As String
        Dim oConnector As IDatabaseConnector
        Dim oConn As clsDatabaseConnection
        Dim oDatatable As DataTable
        Dim sConnectionString As String

        ValidationResult = False

        sSQL = "SELECT * FROM dbo.sysobjects "
        sSQL &= "WHERE Id = OBJECT_ID(N'[SYS_Auth]') AND OBJECTPROPERTY(Id, N'IsUserTable') = 1"

        If sSQL <> "" Then
            sConnectionString = gsGetServerParameterString("MSSQL", Settings.sServer, Settings.sUser, Settings.sPassword, Settings.sDatabase)
            oConnector = goData.goGetDatabaseConnector("MSSQL")
            oConn = New clsDatabaseConnection(oConnector, sConnectionString)
            If oConn.bCheckConnection Then
                oDatatable = oConn.oGetQueryData(sSQL)
                If oDatatable IsNot Nothing Then
                    If oDatatable.Rows.Count = 0 Then
                        'wrong tables
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine app.box 3.0 Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbankverbindung wurde erfolgreich getestet!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ValidationResult = True
                    End If
                Else
                    'wrong tables
                    If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine app.box 3.0 Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                If Not mbSilent Then MessageBox.Show("Es konnte keine Verbindung zu der angegebenen Datenbank hergestellt werden!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        mbNewDatabaseValid = ValidationResult
        'Button Next sperren/freigeben
        mTabChanged()
    End Sub

    ''' <summary>
    ''' Prüft, ob die Datenbankverbindung gültig ist
    ''' </summary>
    ''' <param name="Sender">Das auslösende Objekt</param>
    ''' <param name="ValidationResult">Gibt das Ergebnis der Prüfung zurück</param>
    Private Sub moFormServerOL_ValidateDatabaseConnection(Sender As Object, Settings As clsDatabaseSettings, ByRef ValidationResult As Boolean) Handles moFormServerOL.ValidateDatabaseConnection
        ' Same check for the second database against the KHKMandanten table. The outcome goes to
        ' mbNewOLDatabaseValid, which gates Next on dbconnectionol.
        Dim sSQL As String
        Dim oConnector As IDatabaseConnector
        Dim oConn As clsDatabaseConnection
        Dim oDatatable As DataTable
        Dim sConnectionString As String

        ValidationResult = False

        sSQL = "SELECT * FROM dbo.sysobjects "
        sSQL &= "WHERE Id = OBJECT_ID(N'[KHKMandanten]') AND OBJECTPROPERTY(Id, N'IsUserTable') = 1"

        If sSQL <> "" Then
            sConnectionString = gsGetServerParameterString("MSSQL", Settings.sServer, Settings.sUser, Settings.sPassword, Settings.sDatabase)
            oConnector = goData.goGetDatabaseConnector("MSSQL")
            oConn = New clsDatabaseConnection(oConnector, sConnectionString)
            If oConn.bCheckConnection Then
                oDatatable = oConn.oGetQueryData(sSQL)
                If oDatatable IsNot Nothing Then
                    If oDatatable.Rows.Count = 0 Then
                        'wrong tables
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine OfficeLine Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        If Not mbSilent Then MessageBox.Show("Die angegebene Datenbankverbindung wurde erfolgreich getestet!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ValidationResult = True
                    End If
                Else
                    'wrong tables
                    If Not mbSilent Then MessageBox.Show("Die angegebene Datenbank ist keine OfficeLine Datenbank!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                If Not mbSilent Then MessageBox.Show("Es konnte keine Verbindung zu der angegebenen Datenbank hergestellt werden!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If

        mbNewOLDatabaseValid = ValidationResult
        'Button Next sperren/freigeben
        mTabChanged()
    End Sub

    ''' <summary>
    ''' Handles both name fields. mTabChanged checks only the field that belongs to the current tab.
    ''' </summary>
    Private Sub txtBezeichnung_ValueChanged(sender As Object, e As System.EventArgs) Handles txtBezeichnung.ValueChanged, txtBezeichnungOL.ValueChanged
        mTabChanged()
    End Sub

    ''' <summary>
    ''' The dialog opens at the current path, and Cancel leaves the text unchanged.
    ''' </summary>
    Private Sub txtKonfigFile_EditorButtonClick(sender As Object, e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtKonfigFile.EditorButtonClick
        OpenFileDialogCFG.FileName = txtKonfigFile.Text
        If OpenFileDialogCFG.ShowDialog() = Windows.Forms.DialogResult.OK Then
            txtKonfigFile.Text = OpenFileDialogCFG.FileName
        End If
    End Sub

    Private Sub txtKonfigFile_ValueChanged(sender As Object, e As System.EventArgs) Handles txtKonfigFile.ValueChanged
        mTabChanged()
    End Sub

    Private Sub txtPlugins_ValueChanged(sender As Object, e As System.EventArgs)
        mTabChanged()
    End Sub

    Private Sub txtLicense_ValueChanged(sender As Object, e As System.EventArgs)
        mTabChanged()
    End Sub

    ''' <summary>
    ''' The list is rebuilt so moFormServer_BeforeReadDatabases applies the new checkbox state.
    ''' </summary>
    Private Sub chkRenraLinDBOnly_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkRenraLinDBOnly.CheckedChanged
        moFormServer.ReloadDatabases()
    End Sub
#End Region

    ''' <summary>
    ''' Close with the Cancel result routes through the confirmation in
    ''' frmSetupConfigurationAssistant_FormClosing.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Filename then keeps whatever was last written or imported.
    ''' </summary>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
End Class
