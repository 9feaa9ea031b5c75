' Holds the console's shared globals and helper routines: permission lookups against the
' SYS_Rights tables and per-user or per-group global rights, opening and tracking plugin forms,
' plugin client licence and promotion-code checks, the base schema check, and a per-user filter
' expression. Forms are opened through goCreateForm, which asks the plugin through goMessage
' whether an existing form should be reused, fetches a new one otherwise and registers it with
' mAddForm; gReleaseForm undoes that registration. The two private dictionaries, both keyed by
' form name, are the shared state. They decide when a plugin login is recorded or released, and
' whether gbCheckLicense lets a plugin open another window. Rights resolution chains
' glGetUserRights to glGetGroupRights and glGetDetailRights, with -1 meaning access is refused.
Imports System.Windows.Forms
Imports renralin.framework
Imports bravovel.globals.shared
Imports bravovel.globals.shared.Misc
Imports bravovel.globals.shared.Database
Imports DevExpress.XtraEditors
Imports bravovel.globals.win
Imports renralin.framework.classes
Imports renralin.framework.users
Imports renralin.framework.navigation
Imports Infragistics.Win
Imports System.Collections.Generic
Imports renralin.console.plugins.interface

Public Module mdlGlobalConsole

#Region "Globals"
    Public goSettings As New clsSettings
    ''' <summary>
    ''' goGetFormWindow searches this form's OwnedForms, and goCreateForm casts it to IMainView, so
    ''' whatever is assigned here must implement that interface before any plugin form is created.
    ''' </summary>
    Public goApplicationMainForm As Form
    Public goMenu As clsNavigationMenu
    Public gbLocalized As Boolean
    Public gbDebugMode As Boolean
    Public gbUpdateMode As Boolean
    Public gbAutoLogin As Boolean
    Public gnKalender As Integer

    Public gsStartWithConfig As String = ""

    'dies dictionaries dienen dazu zu merken welche window key von welchem plugin aufgemacht wurden
    Private moOpenPluginWindows As New Dictionary(Of String, String)
    ''' <summary>
    ''' Instance count per form name. gReleaseForm removes the entry once the count drops below 1,
    ''' so a present key always means at least one registered, unreleased form with that name.
    ''' </summary>
    Private moCountOpenWindows As New Dictionary(Of String, Integer)
#End Region


    'Leerfunktion zur Abkapselung
    Public Sub BringFormToFront(from As Form)

    End Sub

    ''' <summary>
    ''' Reads the product name from the entry assembly's metadata through Application.ProductName.
    ''' </summary>
    Public ReadOnly Property gsApplicationName() As String
        Get
            Return Application.ProductName
        End Get
    End Property

    ''' <summary>
    ''' When sFormName was registered through mAddForm, the open forms are searched for a clsFormTag
    ''' whose FormKey and plugin name match; sFormName itself is used only for that registration
    ''' check. Otherwise the main form's owned forms are matched by Name. Any exception, for example
    ''' a main form that is Nothing, returns Nothing.
    ''' </summary>
    Public Function goGetFormWindow(sPlugin As String, sFormName As String, sFormKey As String) As Form
        Try
            If moOpenPluginWindows IsNot Nothing AndAlso moOpenPluginWindows.ContainsKey(sFormName) Then
                ' The tag test uses exact type equality, so a tag whose type derives from
                ' clsFormTag is not matched.
                Return RenraLinFormHandler.OpenForms _
                .Where(Function(mdiChild) mdiChild.Tag IsNot Nothing AndAlso mdiChild.Tag.GetType() Is GetType(clsFormTag)) _
                .[Select](Function(mdiChild) New With {Key .mdiChild = mdiChild, Key .formTag = CType(mdiChild.Tag, clsFormTag)}) _
                .Where(Function(a) (a.formTag.FormKey = sFormKey AndAlso a.formTag.Plugin.Name = sPlugin)) _
                .[Select](Function(a) a.mdiChild).FirstOrDefault()
            Else
                Return goApplicationMainForm.OwnedForms.FirstOrDefault(Function(f) f.Name = sFormName)
            End If
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' ORs together the Flags of every SYS_Rights row for this plugin and command index that
    ''' applies to the user directly or to one of the user's groups. For example, a user row with 1
    ''' and a group row with 4 give 5. It returns -1 when there is no connection or no row, which
    ''' keeps "no rule at all" apart from a rule whose flags are 0.
    ''' </summary>
    Public Function gnGetRights(sPlugin As String, nCmdIndex As Integer, nUserID As Integer) As Integer
        Dim sSQL As String
        Dim oTable As DataTable
        Dim oRow As DataRow
        Dim nRights As Integer = 0

        If goData.oAppData.bCheckConnection() = True Then
            sSQL = "SELECT R.*, U.UserID, G.UserGroupID "
            sSQL += "FROM SYS_Rights R "
            sSQL += "LEFT JOIN SYS_Users U ON U.UserID = R.ObjectID AND R.ObjectType = 0 "
            sSQL += "LEFT JOIN SYS_UserGroupsUsers G ON G.UserGroupID = R.ObjectID AND R.ObjectType = 1 "
            ' Putting the user condition into the join means the group columns are filled only for
            ' groups the user is actually a member of, and the WHERE clause below relies on this.
            sSQL = sSQL & "AND G.UserID = " & nUserID & " "
            sSQL = sSQL & "WHERE R.IndexID = " & nCmdIndex & " "
            sSQL = sSQL & "AND R.Plugin = " & mdlGlobalDatabase.gsSQLString(sPlugin) & " "
            ' This limits the result to the user's own rights rows and the rows of the
            ' groups the user belongs to.
            sSQL = sSQL & "AND ((R.ObjectType = 0 AND R.ObjectID = " & nUserID & ") OR G.UserID = " & nUserID & ")"
            oTable = goData.oAppData.oGetQueryData(sSQL)

            For Each oRow In oTable.Rows
                ' Nz turns a DBNull Flags value into 0, so such a row adds no bits but still
                ' counts as a row, and the result is then 0 rather than -1.
                nRights = nRights Or GlobalMisc.Nz(oRow("Flags"), 0)
            Next

            If oTable.Rows.Count = 0 Then
                Return -1
            Else
                Return nRights
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Passes an empty tag, so no ObjectTag condition is added to the query.
    ''' </summary>
    Public Function glGetDetailRights(iAuthID As Integer, iAuthType As Integer, sClass As String, sObject As String) As Long
        Return glGetDetailRights(iAuthID, iAuthType, sClass, sObject, "")
    End Function

    ''' <summary>
    ''' Returns 0 without a connection. Otherwise the default is the GlobalAccess value of the user
    ''' (AuthType 0) or group (any other AuthType) minus one; GlobalAccess 3 gives 2, and a missing
    ''' value gives 0 - 1 = -1. A matching SYS_Rights row replaces that default with its Flags.
    ''' </summary>
    Public Function glGetDetailRights(iAuthID As Integer, iAuthType As Integer, sClass As String, sObject As String, sObjectTag As String) As Long
        Dim sSQL As String
        Dim oDaten As DataTable
        Dim lMaxRights As Long

        glGetDetailRights = 0
        If goData.oAppData.bCheckConnection() = True Then
            If iAuthType = 0 Then
                lMaxRights = GlobalMisc.Nz(goData.oAppData.oLookup("GlobalAccess", "SYS_Users", "UserID = " & iAuthID, 0), 0)
            Else
                lMaxRights = GlobalMisc.Nz(goData.oAppData.oLookup("GlobalAccess", "SYS_UserGroups", "UserGroupID = " & iAuthID, 0), 0)
            End If
            glGetDetailRights = lMaxRights - 1
            sSQL = "SELECT Flags FROM SYS_Rights "
            sSQL = sSQL & "WHERE AuthID = " & iAuthID & " "
            sSQL = sSQL & "AND AuthType = " & iAuthType & " "
            sSQL = sSQL & "AND Class = " & mdlGlobalDatabase.gsSQLString(sClass) & " "
            sSQL = sSQL & "AND Object = " & mdlGlobalDatabase.gsSQLString(sObject) & " "
            ' The tag is only filtered on when it is not blank, and it is compared with LIKE, so
            ' wildcard characters inside sObjectTag act as a pattern.
            If Trim(sObjectTag) <> "" Then
                sSQL = sSQL & "AND ObjectTag LIKE " & mdlGlobalDatabase.gsSQLString(sObjectTag)
            End If

            oDaten = goData.oAppData.oGetQueryData(sSQL)
            If oDaten IsNot Nothing Then
                If oDaten.Rows.Count > 0 Then
                    ' Only the first returned row counts. A null Flags value falls back to the
                    ' same GlobalAccess-derived default.
                    glGetDetailRights = GlobalMisc.Nz(oDaten.Rows(0).Item("Flags"), lMaxRights - 1)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Maps the user's GlobalRights value: 0 gives -1 (denied), 1 gives 0, 2 gives 1, and 3 reads
    ''' detailed rights with AuthType 0. Any other value, or a user that is not Valid, leaves the
    ''' result at 0.
    ''' </summary>
    Public Function glGetUserRights(iUserID As Integer, sClass As String, sObject As String, sObjectTag As String, Optional bIncludeGroupRights As Boolean = False) As Long
        Dim oUser As renralin.framework.users.clsUser


        glGetUserRights = 0L

        ' Benutzer anfordern
        oUser = New renralin.framework.users.clsUser(iUserID)

        If oUser.Valid Then
            Select Case oUser.GlobalRights  ' Rechte für alle
                Case 0   ' Zugriff auf alles verwehren
                    glGetUserRights = -1
                Case 1   ' voller Zugriff bei lesender Berechtigung
                    glGetUserRights = 0
                Case 2   ' voller Zugriff auf alles gewähren
                    glGetUserRights = 1
                Case 3
                    glGetUserRights = glGetDetailRights(iUserID, 0, sClass, sObject, sObjectTag)
            End Select
        End If

        ' Group rights are merged only on request and only when the user is not already denied.
        ' Because -1 has every bit set, ORing a denied group result (-1) into any value gives -1.
        If bIncludeGroupRights And (glGetUserRights <> -1) Then
            glGetUserRights = glGetUserRights Or glGetUserGroupRights(iUserID, sClass, sObject, sObjectTag)
        End If

    End Function

    ''' <summary>
    ''' Same GlobalRights mapping as glGetUserRights, but for a group, and detailed rights are read
    ''' with AuthType 1.
    ''' </summary>
    Public Function glGetGroupRights(iGroupID As Integer, sClass As String, sObject As String, sObjectTag As String) As Long
        Dim oGroup As renralin.framework.users.clsUserGroup

        glGetGroupRights = 0L

        ' Gruppe anfordern
        oGroup = New renralin.framework.users.clsUserGroup(iGroupID)

        If oGroup.Valid Then
            Select Case oGroup.GlobalRights
                Case 0   ' Zugriff auf alles verwehren
                    glGetGroupRights = -1
                Case 1   ' volle Rechte bei lesender Berechtigung
                    glGetGroupRights = 0
                Case 2   ' volle Rechte bei schreibender Berechtigung
                    glGetGroupRights = 1
                Case 3
                    glGetGroupRights = glGetDetailRights(iGroupID, 1, sClass, sObject, sObjectTag)
            End Select
        End If
    End Function

    ''' <summary>
    ''' Evaluates every group the user belongs to and ORs their rights, so groups returning 1 and 4
    ''' give 5. If any group returns -1, the total becomes -1 after the loop. An invalid user, a
    ''' missing connection or no group membership returns 0.
    ''' </summary>
    Public Function glGetUserGroupRights(iUserID As Integer, sClass As String, sObject As String, sObjectTag As String) As Long
        Dim sSQL As String
        Dim oDaten As DataTable
        Dim oRows As DataRow
        Dim lRights As Long
        Dim lNewRights As Long
        Dim bIrgendGroupForbidden As Boolean = False
        Dim oUser As renralin.framework.users.clsUser

        ' Benutzer anfordern
        oUser = New renralin.framework.users.clsUser(iUserID)

        If oUser.Valid Then
            ' Gruppe anfordern
            If goData.oAppData.bCheckConnection() = True Then
                sSQL = "SELECT G.* FROM SYS_UserGroups G "
                sSQL = sSQL & "INNER JOIN SYS_UserGroupsUsers GU ON "
                sSQL = sSQL & "G.UserGroupID = GU.UserGroupID "
                sSQL = sSQL & "WHERE GU.UserID = " & iUserID
                oDaten = goData.oAppData.oGetQueryData(sSQL)
                If oDaten IsNot Nothing Then
                    For Each oRows In oDaten.Rows
                        lNewRights = glGetGroupRights(oRows("UserGroupID"), sClass, sObject, sObjectTag)
                        If lNewRights = -1 Then
                            bIrgendGroupForbidden = True
                        Else
                            lRights = lRights Or lNewRights
                        End If
                    Next
                    ' This is applied after the loop, so one forbidding group overrides whatever
                    ' the other groups granted, whatever order the rows come in.
                    If bIrgendGroupForbidden Then lRights = -1
                End If
            End If
        End If

        Return lRights
    End Function

    ''' <summary>
    ''' Returns True when there is no connection and for super users. Otherwise it asks
    ''' glGetUserRights with group rights included. The class is the clsMenuItem type name, the menu
    ''' index goes in as the object, and the plugin name goes in as the tag, where it becomes the
    ''' LIKE pattern in glGetDetailRights.
    ''' </summary>
    Public Function gbCheckMenuRights(lIndex As Long, sPlugin As String) As Boolean
        Dim lRights As Long

        gbCheckMenuRights = True

        If goData.oAppData.bCheckConnection() = True Then
            If Not goUserData.IstSuperUser Then
                lRights = glGetUserRights(goUserData.UserID, GetType(clsMenuItem).Name, lIndex, sPlugin, True)
                ' Access is refused when bit 1 is clear or the result is -1.
                If ((lRights And 1) = 0) Or (lRights = -1) Then
                    Return False
                End If
            End If
        End If
    End Function

    <Obsolete("Wird nicht mehr verwendet. Benutzen sie RenraLinGlobals.GetConfigFiles oder wenn es unbedingt clsListItem sein muss RenralinGlobals.GetConfigFilesListItems.")>
    Public Function goGetConfigFiles() As ArrayList
        ' Copies the list items into an ArrayList for callers that still expect that type.
        Return New ArrayList(RenraLinGlobals.GetConfigFilesListItems().ToArray())
    End Function

    ''' <summary>
    ''' Opens or focuses the form and runs the command; the form returned by goCreateForm is
    ''' discarded.
    ''' </summary>
    Public Sub gDoCommand(Plugin As clsAvailablePlugin, CommandKey As String, FormKey As String)
        goCreateForm(Plugin, CommandKey, FormKey, Nothing)
    End Sub

    Public Sub gDoCommand(Plugin As clsAvailablePlugin, CommandKey As String, FormKey As String, Parameter As Object)
        goCreateForm(Plugin, CommandKey, FormKey, Parameter)
    End Sub

    Public Function goCreateForm(Plugin As clsAvailablePlugin, CommandKey As String, FormKey As String) As Form
        Return goCreateForm(Plugin, CommandKey, FormKey, Nothing)
    End Function

    ''' <summary>
    ''' Shows the form if it is hidden and registers it for the plugin. Each call registers again,
    ''' so calling it twice for one form raises that form name's count by two and records another
    ''' login.
    ''' </summary>
    Public Sub gDisplayForm(Plugin As clsAvailablePlugin, oForm As System.Windows.Forms.Form)
        If oForm IsNot Nothing And Plugin IsNot Nothing Then
            If oForm.Visible = False Then
                oForm.Show()
            End If
            mAddForm(oForm, Plugin)
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when the plugin wrapper or its plugin object is missing. The licence check
    ''' is skipped while a debugger is attached. With a FormKey, the plugin's abx.OpenFormMultiple
    ''' answer decides reuse; Nz maps Nothing to True, so only an explicit False triggers a search
    ''' of the open forms. If nothing is reused, abx.GetForm supplies the form. After that,
    ''' abx.Entry is sent for the CommandKey, whether or not a form was found.
    ''' </summary>
    Public Function goCreateForm(Plugin As clsAvailablePlugin, CommandKey As String, FormKey As String, Parameter As Object) As Form
        Dim formTag As clsFormTag
        Dim bHandled As Boolean = False
        Dim ExistingForm As Form = Nothing

        If (Plugin Is Nothing) OrElse (Plugin.Plugin Is Nothing) Then
            Return Nothing
        End If

        If Not System.Diagnostics.Debugger.IsAttached Then
            If Not gbCheckLicense(Plugin) Then
                MessageBox.Show("Für diese Operation stehen nicht genügend Lizenzen zur Verfügung", "Lizenzfehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return Nothing
            End If
        End If

        If Not String.IsNullOrEmpty(FormKey) Then
            If Not GlobalMisc.Nz(Plugin.Plugin.goMessage(Nothing, "abx.OpenFormMultiple", FormKey, bHandled), True) Then
                For Each mdiChild As Form In RenraLinFormHandler.OpenForms
                    If (mdiChild.Tag Is Nothing) OrElse (mdiChild.Tag.GetType IsNot GetType(clsFormTag)) Then Continue For
                    'The Form Has a tag, and the tag is a FormTag
                    formTag = CType(mdiChild.Tag, clsFormTag)
                    ' The plugin is compared by reference here, while goGetFormWindow compares
                    ' plugin names.
                    If (formTag.FormKey = FormKey) And (formTag.Plugin Is Plugin) Then
                        ExistingForm = mdiChild
                        ' The loop does not stop at a match, so every matching form is focused in
                        ' turn and the last one becomes the result.
                        CType(goApplicationMainForm, IMainView).FocusSingleForm(ExistingForm)
                    End If
                Next
            End If


            If ExistingForm Is Nothing Then
                ExistingForm = CType(Plugin.Plugin.goMessage(Nothing, "abx.GetForm", FormKey, bHandled), Form)
                If ExistingForm IsNot Nothing Then
                    ' A form without controls is still returned, but it gets no tag, is not
                    ' registered with mAddForm, and is not added to the main view.
                    If ExistingForm.Controls.Count > 0 Then
                        formTag = New clsFormTag(FormKey, Plugin)
                        formTag.Parameter = Parameter
                        ExistingForm.Tag = formTag
                        mAddForm(ExistingForm, Plugin)
                        CType(goApplicationMainForm, IMainView).AddForm(ExistingForm)
                    End If
                End If
            End If
        End If
        ' In Visual Basic, Nothing compares equal to "", so a Nothing CommandKey is skipped the
        ' same way an empty one is.
        If CommandKey <> "" Then
            Plugin.Plugin.goMessage(Nothing, "abx.Entry", CommandKey, bHandled)
        End If

        Return ExistingForm
    End Function

    ''' <summary>
    ''' The first registration of a form name records the owning plugin and sets the count to 1,
    ''' replacing any count left over. Later registrations only increment the count. Because the key
    ''' is the form name, forms with the same Name share one entry, and the first plugin keeps
    ''' ownership. Login is called on every registration, not just the first.
    ''' </summary>
    Private Sub mAddForm(AddedForm As Form, Plugin As clsAvailablePlugin)
        Dim oLoginHandler As LoginHandler

        If Not moOpenPluginWindows.ContainsKey(AddedForm.Name) Then
            moOpenPluginWindows.Add(AddedForm.Name, Plugin.Name) 'add the window to the right plugin that started it
            If Not moCountOpenWindows.ContainsKey(AddedForm.Name) Then  'für die login logout sachen
                moCountOpenWindows.Add(AddedForm.Name, 1)
            Else
                moCountOpenWindows(AddedForm.Name) = 1
            End If
        Else
            If Not moCountOpenWindows.ContainsKey(AddedForm.Name) Then  'sollte nie so sein aber egal
                moCountOpenWindows.Add(AddedForm.Name, 1)
            Else
                moCountOpenWindows(AddedForm.Name) += 1
            End If
        End If
        'add login logout sachen
        oLoginHandler = New LoginHandler
        oLoginHandler.Login(Plugin.Name)
    End Sub

    ''' <summary>
    ''' Form names that were never registered are ignored. When a name's count falls below 1, both
    ''' entries are removed. Logout is called only if no other registered form name still belongs to
    ''' the same plugin. For example, if plugin P opened form A twice and form B once, releasing A
    ''' twice logs nothing out; releasing B then logs P out.
    ''' </summary>
    Public Sub gReleaseForm(oForm As System.Windows.Forms.Form)
        Dim sPluginName As String = ""
        If oForm Is Nothing Then Exit Sub
        If Not moCountOpenWindows.ContainsKey(oForm.Name) Then Exit Sub
        moCountOpenWindows(oForm.Name) -= 1
        If moCountOpenWindows(oForm.Name) < 1 Then
            moCountOpenWindows.Remove(oForm.Name)
            If moOpenPluginWindows.ContainsKey(oForm.Name) Then
                sPluginName = moOpenPluginWindows.Item(oForm.Name)
                moOpenPluginWindows.Remove(oForm.Name)
            End If
            If Not moOpenPluginWindows.ContainsValue(sPluginName) Then
                Dim oLoginHandler As New LoginHandler
                oLoginHandler.Logout(sPluginName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does the same reuse search as goCreateForm but has no side effects: no focusing, no licence
    ''' check and no form creation. It returns Nothing for an empty key, for a missing plugin, or
    ''' when the plugin does not explicitly answer False to abx.OpenFormMultiple.
    ''' </summary>
    Public Function goFindForm(Plugin As clsAvailablePlugin, FormKey As String) As Form
        Dim ExistingForm As Form = Nothing
        Dim formTag As clsFormTag
        Dim bHandled As Boolean

        If (Plugin IsNot Nothing) AndAlso (Plugin.Plugin IsNot Nothing) Then

            If (FormKey <> "") Then
                If Not GlobalMisc.Nz(Plugin.Plugin.goMessage(Nothing, "abx.OpenFormMultiple", FormKey, bHandled), True) Then

                    For Each mdiChild As Form In RenraLinFormHandler.OpenForms
                        If (mdiChild.Tag IsNot Nothing) AndAlso (mdiChild.Tag.GetType Is GetType(clsFormTag)) Then
                            'The Form Has a tag, and the tag is a FormTag
                            formTag = CType(mdiChild.Tag, clsFormTag)
                            If (formTag.FormKey = FormKey) And (formTag.Plugin Is Plugin) Then
                                ExistingForm = mdiChild
                            End If
                        End If
                    Next
                End If
            End If
        End If
        Return ExistingForm
    End Function

    ''' <summary>
    ''' True only when goFindForm finds an existing form for this plugin and key.
    ''' </summary>
    Public Function gbFindForm(Plugin As clsAvailablePlugin, FormKey As String) As Boolean
        Return goFindForm(Plugin, FormKey) IsNot Nothing
    End Function


    ''' <summary>
    ''' Looks up the DAT_Links row for the class, token, object and user; the ids default to 0. It
    ''' sets the label's Text from the caption column and its Tag from the Link column. When no row
    ''' is found, the label is left unchanged. Unlike the rights functions, it does not check the
    ''' connection first.
    ''' </summary>
    Public Sub gSetLink(oLinkLabel As LinkLabel, sClass As String, sToken As String, Optional lUserID As Long = 0, Optional lObjectID As Long = 0)
        Dim oTable As DataTable
        Dim sSQL As String

        sSQL = "SELECT * FROM DAT_Links "
        sSQL = sSQL & "WHERE ClassID = " & mdlGlobalDatabase.gsSQLString(sClass) & " "
        sSQL = sSQL & "AND Token = " & mdlGlobalDatabase.gsSQLString(sToken) & " "
        sSQL = sSQL & "AND ObjectID = " & lObjectID & " "
        sSQL = sSQL & "AND UserID = " & lUserID
        oTable = goData.oAppData.oGetQueryData(sSQL)
        If oTable IsNot Nothing Then
            If oTable.Rows.Count > 0 Then
                oLinkLabel.Text = oTable.Rows(0).Item("Linkbeschriftung").ToString
                oLinkLabel.Tag = oTable.Rows(0).Item("Link").ToString
            End If
        End If
    End Sub


    ''' <summary>
    ''' The checks run in order. No plugin object gives False. A plugin that explicitly answers
    ''' False to abx.LicenceRequired gives True. A missing or invalid licence gives False. A client
    ''' licence count of 0 gives True without counting logins. A plugin that already owns an open
    ''' window gives True, so further windows use no extra licence. Otherwise the current login
    ''' count must be below the limit; with a limit of 5, five logins give False.
    ''' </summary>
    Public Function gbCheckLicense(plugin As renralin.console.plugins.interface.clsAvailablePlugin) As Boolean
        If plugin.Plugin Is Nothing Then Return False

        Dim bExists As Boolean = False
        If Not GlobalMisc.Nz(plugin.Plugin.goMessage(Nothing, "abx.LicenceRequired", Nothing, bExists), True) Then Return True
        If (plugin.License Is Nothing) OrElse (Not plugin.License.bValid) Then Return False
        If plugin.License.lClientLizenzen = 0 Then Return True
        If moOpenPluginWindows.ContainsValue(plugin.Name) Then Return True 'einen offenen test erlauben
        Dim oLoginHandler As New LoginHandler
        Return oLoginHandler.GetNumberOfLogins(plugin.Name) < plugin.License.lClientLizenzen

    End Function

    <Obsolete("Benutzen Sie RenraLinGlobals.CheckAndRegisterBasicPlugins")>
    Sub CheckBasicPluginsRegistered()
        RenraLinGlobals.CheckAndRegisterBasicPlugins()
    End Sub

    ''' <summary>
    ''' Returns True as soon as any plugin with a promotion code has a valid licence of type "2",
    ''' whether or not a reminder is shown.
    ''' </summary>
    Public Function CheckPromotionCodes() As Boolean
        ' Only plugins with a valid licence of type "2" are looked at. If no readable installation
        ' date is stored, today's date is written encrypted, so the first run only records the
        ' date. Once a date exists, the dialog is due on exactly day ten after installation, or on
        ' any day from 14 days before expiry. It is shown at most once per calendar day, and the
        ' loop stops after the first display.
        Dim sInstallationDate As String
        Dim sLastShowedPromotionInfo As String

        'bevor irgendwas gecheckt wird: entschlüsseln
        Dim oTripleDES As New bravovel.globals.shared.Cryptography.clsTripleDES("ApplicationFramework#002", "$crypt#3")

        Dim bPromoCodeValid As Boolean = False
        Dim dicPromotionCodes As Dictionary(Of String, String) = GetPromotionCodes()

        If Not dicPromotionCodes Is Nothing Then
            For Each plugin_key As String In dicPromotionCodes.Keys
                Dim plugin As clsAvailablePlugin = clsPluginServices.GetInstance().Item(plugin_key)
                If plugin Is Nothing Then Continue For
                If (plugin.License Is Nothing) OrElse (Not plugin.License.bValid) Then Continue For
                If plugin.License.sLizenztyp = "2" Then
                    bPromoCodeValid = True

                    sInstallationDate = oTripleDES.Decrypt(gsGetRegistry("System", "Installation", plugin.Name, "Installation", ""))

                    If IsDate(sInstallationDate) Then
                        'wenn die Installation 10 Tage her ist oder die Lizenz in zwei Wochen abläuft -> Infos anzeigen
                        Dim bShowPromoInfoInstallation As Boolean = Today = CDate(sInstallationDate).AddDays(10)
                        Dim bShowPromoIdentity As Boolean = IsDate(plugin.License.dtAblaufdatum) AndAlso (Today >= CDate(plugin.License.dtAblaufdatum).AddDays(-14))

                        If bShowPromoInfoInstallation Or bShowPromoIdentity Then

                            'prüfen ob nicht schon in den letzten 24 Stunden angezeigt wurde
                            sLastShowedPromotionInfo = gsGetRegistry("System", "Installation", "Promotion", "LastPromotionInfo", Today.AddDays(-1).ToString("dd.MM.yyyy"))
                            If IsDate(sLastShowedPromotionInfo) AndAlso (Today > CDate(sLastShowedPromotionInfo)) Then
                                'anzeigen
                                ShowPromotionInfo(dicPromotionCodes)

                                'anzeigezeit in die registry
                                gbWriteRegistry("System", "Installation", "Promotion", "LastPromotionInfo", Today.ToString("dd.MM.yyyy"))
                                Exit For
                            End If

                        End If

                    Else
                        'Installation in Registry eintragen
                        gbWriteRegistry("System", "Installation", plugin.Name, "Installation", oTripleDES.Encrypt(Today.ToString("dd.MM.yyyy")))

                    End If
                End If
            Next
        End If

        Return bPromoCodeValid
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of distinct upper-cased codes; for example, "abc", "ABC" and
    ''' "x1" give "ABC,X1". The modal dialog is shown only when the list is not empty, and the
    ''' Finally block disposes it even if ShowDialog throws.
    ''' </summary>
    Public Sub ShowPromotionInfo(oPromotionCodes As Dictionary(Of String, String))
        Dim lstKeys As New List(Of String)
        Dim oForm As frmPromotion = Nothing
        Dim sShowCodes As String = ""

        For Each plugin_key As String In oPromotionCodes.Keys
            If lstKeys.Contains(oPromotionCodes(plugin_key).ToUpper) = False Then
                sShowCodes &= IIf(sShowCodes <> "", ",", "") & oPromotionCodes(plugin_key).ToUpper
                lstKeys.Add(oPromotionCodes(plugin_key).ToUpper)
            End If
        Next

        If sShowCodes <> "" Then
            oForm = New frmPromotion()
            If Not oForm Is Nothing Then
                Try
                    oForm.txtPromoCodes.Text = sShowCodes
                    oForm.ShowDialog()
                Finally
                    oForm.Dispose()
                    oForm = Nothing
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans every plugin known to clsPluginServices for licence items whose key equals
    ''' "promotioncode", ignoring case, and maps the plugin name to that item's value. Plugins
    ''' without a licence or item list are skipped, so the result may be empty but is never Nothing.
    ''' </summary>
    Public Function GetPromotionCodes() As Dictionary(Of String, String)
        Dim dicPromotionCodes As New Dictionary(Of String, String)

        For Each plugin As clsAvailablePlugin In clsPluginServices.GetInstance
            If Not plugin.License Is Nothing AndAlso Not plugin.License.oItemList Is Nothing Then
                For Each item_key As String In plugin.License.oItemList.Keys
                    If item_key.ToLower = "promotioncode" Then
                        dicPromotionCodes.Add(plugin.Name, plugin.License.oItemList(item_key))
                    End If
                Next
            End If
        Next

        Return dicPromotionCodes
    End Function
#Region "Datenbankupdate"
    Public Function gbCheckBasicDatabase() As Boolean
        ' Non-silent variant; the user is asked before the update script runs.
        Return gbCheckBasicDatabase(False)
    End Function
    ''' <summary>
    ''' The schema counts as current only if all four table and field checks pass. If not, silent
    ''' mode runs the script straight away; otherwise the user must answer Yes, and No leaves the
    ''' result False. The result is True after a successful script run. Any exception during the
    ''' checks or the script gives False.
    ''' </summary>
    Public Function gbCheckBasicDatabase(bSilent As Boolean) As Boolean
        Dim bDatabaseExists As Boolean

        ' Wir nehmen als Kriterium das Vorhandensein der SYS_Logins Tabelle
        bDatabaseExists = False
        Try
            If goData.oAppData.bExistsTable("SYS_Logins") AndAlso goData.oAppData.bExistsTable("SYS_Favorites") AndAlso goData.oAppData.bExistsField("SYS_Users", "Kuerzel") AndAlso goData.oAppData.bExistsTable("APP_Favorites") Then
                bDatabaseExists = True
            Else
                If bSilent OrElse MsgBox(String.Format(Translate("Die Datenbank muss aktualisiert werden!{0}Die Aktualisierungen werden jetzt vorgenommen."), vbNewLine), MsgBoxStyle.YesNo, Translate("Hinweis")) = MsgBoxResult.Yes Then
                    ' SQL-Datei "base.sql" ausführen

                    If Not goData.oAppData.bExecSQLScript("base.sql", "") Then
                        If Not bSilent Then MsgBox(String.Format(Translate("Bei der Aktualisierung der Datenbank sind Fehler aufgetreten.{0}Wenden Sie sich bitte an den Administrator."), vbNewLine), MsgBoxStyle.Critical, Translate("Datenbank aktualisieren"))
                    Else
                        If Not bSilent Then MsgBox((Translate("Die Datenbank wurde erfolgreich aktualisiert.")), MsgBoxStyle.Information, Translate("Datenbank aktualisieren"))
                        bDatabaseExists = True
                    End If
                End If
            End If
        Catch ex As Exception
            bDatabaseExists = False
        End Try

        Return bDatabaseExists
    End Function
#End Region

    Public Function gsGetUserFilter(iUserID As Integer) As String
        Dim sFilter As String = ""
        Dim oUser As renralin.framework.users.clsUser
        Dim sUserFilter As String
        Dim sGroupFilter As String
        Dim sKey As String
        ' The fallback value is built from True, so when no setting is stored, only the user's own
        ' filter is used and group filters are ignored.
        Dim bOnlyUserFilter As Boolean = GlobalMisc.gbIntToBool(gsGetRegistry("System", "OLViewer\Berechtigungen", "Administration", "Filter", CStr(GlobalMisc.gnBoolToInt(True))))

        oUser = New renralin.framework.users.clsUser(iUserID)

        ' Bei Supervisor oder der Gruppe „Managament“ ist kein Filter
        If oUser.Valid And (oUser.IstChef = False And oUser.IstSuperUser = False) Then
            ' Globaler Benutzerfilter is leer
            sUserFilter = ""
            sGroupFilter = ""

            sKey = ""
            ' The stored filter text is read back from sKey, which is why it is reset to "" before
            ' each call.
            gsGetRegistry(oUser.UserID, "*", "User", "OLViewer\Berechtigungen", "Administration", "Filter", "", sKey)
            If Trim(sKey) <> "" Then
                sUserFilter = sKey
            End If

            If Not bOnlyUserFilter Then
                For Each oUsergroup As bravovel.globals.shared.Misc.clsListItem In oUser.Groups
                    sKey = ""
                    gsGetRegistry(CInt(oUsergroup.ItemData), "*", "Group", "OLViewer\Berechtigungen", "Administration", "Filter", "", sKey)
                    If Trim(sKey) <> "" Then
                        If sGroupFilter <> "" Then sGroupFilter = sGroupFilter & " OR "
                        ' Each group filter is wrapped in parentheses and joined with OR, so the
                        ' groups widen one another.
                        sGroupFilter = sGroupFilter & "(" & sKey & ")"
                    End If
                Next
            End If

            ' When both parts exist they are joined with AND. For example, user "A=1" and groups
            ' "B=2" and "C=3" give "(A=1) AND ((B=2) OR (C=3))". If only one part exists, it is
            ' returned unwrapped.
            If sUserFilter <> "" And sGroupFilter <> "" Then
                sFilter = String.Format("({0}) AND ({1})", sUserFilter, sGroupFilter)
            Else
                sFilter = sUserFilter & sGroupFilter
            End If
        End If

        Return sFilter
    End Function

End Module
