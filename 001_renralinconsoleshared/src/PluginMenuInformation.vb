' Captures a navigation menu item and the plugin that provides it, then saves them as a row in
' APP_Menu. The constructor copies the values once. GetParameters turns them into named SQL
' parameters, and the existence check, the insert and the update all use them, so the three
' statements see the same values. A row is identified by SectionKey and Path.
Imports renralin.framework.navigation
Imports renralin.console.plugins.[interface]
Imports renralin.framework
Imports renralin.console.[shared].Extensions

Public Class PluginMenuInformation

    ' enthält Class und Name des Plugins, Pfad, Secion, Menuname etc.
    Private Const _priority As Integer = 0

    Private _sectionKey As String
    Private _menuKey As String
    Private _pluginClass As String
    Private _sectionText As String
    Private _menuText As String
    Private _path As String
    Private _image As String
    Private _command As String
    Private _form As String

    ''' <summary>
    ''' Reads menuItem.Section and menuItem.Command directly, so both must be set when the object is
    ''' built.
    ''' </summary>
    Public Sub New(menuItem As clsMenuItem, plugin As clsAvailablePlugin)
        _sectionKey = menuItem.Section.Key
        _menuKey = menuItem.Key
        _pluginClass = plugin.ClassName
        _sectionText = menuItem.Section.Text
        _menuText = menuItem.Text
        _path = menuItem.Path
        _image = menuItem.Image
        _command = menuItem.Command.CommandKey
        _form = menuItem.Command.FormKey
    End Sub


    ''' <summary>
    ''' Builds a new dictionary on each call, so changes a caller makes to it do not affect the
    ''' stored fields.
    ''' </summary>
    Public Function GetParameters() As IDictionary(Of String, Object)
        Dim list = New Dictionary(Of String, Object)()
        list.Add("@SectionKey", _sectionKey)
        list.Add("@MenuKey", _menuKey)
        list.Add("@PluginClass", _pluginClass)
        list.Add("@SectionText", _sectionText)
        list.Add("@MenuText", _menuText)
        list.Add("@Path", _path)
        list.Add("@Image", _image)
        list.Add("@Command", _command)
        list.Add("@Form", _form)
        list.Add("@Priority", _priority)
        Return list
    End Function


    Public Sub Save()
        ' Updates when a row with the same SectionKey and Path exists and inserts otherwise, so
        ' saving the same item again replaces its row instead of adding a second one.
        If Exists() Then
            Update()
        Else
            Insert()
        End If
    End Sub


    Private Sub Insert()
        Dim query As String
        query = String.Format("INSERT INTO {0} (SectionKey, MenuKey, PluginClass, SectionText, MenuText, Path, Image, Command, Form, Priority) VALUES (@SectionKey, @MenuKey, @PluginClass, @SectionText, @MenuText, @Path, @Image, @Command, @Form, @Priority)",
                "APP_Menu")
        goData.oAppData.ExecuteSQL(query, GetParameters())
    End Sub

    Private Sub Update()
        Dim query As String
        ' SectionKey and Path appear only in the WHERE clause because they identify the row; all
        ' other columns are overwritten with the current values.
        query = "UPDATE APP_Menu SET MenuKey = @MenuKey, PluginClass = @PluginClass, SectionText = @SectionText, MenuText = @MenuText, Image = @Image, Command = @Command, Form = @Form, Priority = @Priority WHERE SectionKey = @SectionKey AND Path = @Path"
        goData.oAppData.ExecuteSQL(query, GetParameters())
    End Sub

    Private Function Exists() As Boolean
        Return goData.oAppData.ExistsRow("APP_Menu", "SectionKey = @SectionKey AND Path = @Path", GetParameters())
    End Function
End Class
