' Builds a navigation menu tree for one plugin, either from database rows filtered by the plugin's
' class or from item strings the plugin returns for its "abx.GetMenuItems" message. Both paths
' turn the optional Command and Form values into one "Command:=...;Form:=...;" string and attach
' it, with the plugin, as a clsNavigationCommand. The database path sets moPlugin only while Load
' runs, so that mSetupMenuItem can pass the plugin to each command it creates.
Option Strict On
Option Explicit On
Imports System.IO

Imports renralin.framework.mdlGlobalFramework
Imports bravovel.globals.[shared].Misc.GlobalMisc

Public Class clsNavigationMenu
    Inherits renralin.framework.navigation.clsMenu

    ''' <summary>
    ''' Holds the plugin only while LoadFromDataBase runs and is Nothing at all other times, so
    ''' mSetupMenuItem called outside that load builds commands without a plugin.
    ''' </summary>
    Private moPlugin As plugins.[interface].clsAvailablePlugin = Nothing

    ''' <summary>
    ''' Menübaum für Main-Menü laden
    ''' </summary>
    ''' <param name="Plugin">Plugin von dem das Menü geholt werden soll</param>
    ''' <remarks></remarks>
    Public Sub LoadFromDataBase(ByVal Plugin As plugins.[interface].clsAvailablePlugin)
        If Not Plugin Is Nothing Then
            moPlugin = Plugin
            ' The class name goes through gsSQLString before it is put into the filter; moPlugin
            ' must be set before this call and is cleared right after it.
            Me.Load("PluginClass = " & bravovel.globals.[shared].Database.mdlGlobalDatabase.gsSQLString(Plugin.ClassName))
            moPlugin = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Menüpunkte für Plugin holen
    ''' </summary>
    ''' <param name="Plugin">Plugin für das Menüpunkte geholt werden sollen</param>
    ''' <remarks></remarks>
    Public Sub LoadFromPlugin(ByVal Plugin As plugins.[interface].clsAvailablePlugin)
        Dim aMenuItems As String() = Nothing, sSectionText As String
        Dim sCommand As String, sForm As String, bHasMenu As Boolean = False, oMenueItem As framework.navigation.clsMenuItem

        ' If the plugin has no instance, nothing is added; items are taken only when the message
        ' call sets bHasMenu to True, otherwise the returned array is ignored.
        If Not Plugin.Plugin Is Nothing Then
            'Menüpunkte holen
            aMenuItems = CType(Nz(Plugin.Plugin.goMessage(Nothing, "abx.GetMenuItems", Nothing, bHasMenu), New String() {}), String())
            'Prüfen ob sinnvolle Daten rückgegeben wurden
            If bHasMenu Then
                'Menüpunkte übernehmen
                For Each sMenueItem As String In aMenuItems
                    sSectionText = CStr(Nz(gsParamStr("SectionText", sMenueItem, ":=", ";"c, ""), gsParamStr("Section", sMenueItem, ":=", ";"c, "")))
                    oMenueItem = MyBase.AddMenuItemByPath(gsParamStr("Section", sMenueItem, ":=", ";"c, ""), sSectionText, gsParamStr("Path", sMenueItem, ":=", ";"c, ""))

                    sCommand = Trim(gsParamStr("Command", sMenueItem, ":=", ";"c, ""))
                    ' Example: the item "Section:=Main;Path:=Tools;Command:=Open;" gives sCommand
                    ' "Command:=Open;" and an empty sForm, so the command string is
                    ' "Command:=Open;"; with neither value no command is attached.
                    If sCommand <> "" Then sCommand = "Command:=" & sCommand & ";"
                    sForm = Trim(gsParamStr("Form", sMenueItem, ":=", ";"c, ""))
                    If sForm <> "" Then sForm = "Form:=" & sForm & ";"
                    If sCommand <> "" Or sForm <> "" Then
                        oMenueItem.Command = New clsNavigationCommand(sCommand & sForm, Plugin)
                    End If
                    oMenueItem.Image = CStr(Nz(gsParamStr("Image", sMenueItem, ":=", ";"c, ""), ""))
                    ' Without a Text value the item's key becomes its caption.
                    oMenueItem.Text = CStr(Nz(gsParamStr("Text", sMenueItem, ":=", ";"c, ""), oMenueItem.Key))
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Menüpunkte für Plugin holen
    ''' </summary>
    ''' <param name="plugin">Plugin für das Menüpunkte geholt werden sollen</param>
    ''' <remarks></remarks>
    Public Shared Function GetFromPlugin(ByVal plugin As plugins.[interface].clsAvailablePlugin) As clsNavigationMenu
        Dim oNavMenu As New clsNavigationMenu()

        oNavMenu.LoadFromPlugin(plugin)
        Return oNavMenu
    End Function

    Protected Overrides Sub mSetupMenuItem(ByVal MenuItem As framework.navigation.clsMenuItem, ByVal Row As System.Data.DataRow)
        Dim sCommand As String, sForm As String
        sCommand = Trim(Row("Command").ToString())
        If sCommand <> "" Then sCommand = "Command:=" & sCommand & ";"
        sForm = Trim(Row("Form").ToString())
        If sForm <> "" Then sForm = "Form:=" & sForm & ";"
        ' Builds the command the same way as LoadFromPlugin, but the caption falls back to the
        ' MenuKey column when MenuText is null.
        MenuItem.Text = CStr(Nz(Row("MenuText"), Row("MenuKey").ToString()))
        If sCommand <> "" Or sForm <> "" Then
            MenuItem.Command = New clsNavigationCommand(sCommand & sForm, moPlugin)
        End If
    End Sub
End Class
