' Gives the admin menu a process-wide handler that finds containers and menu items in plugin
' assemblies and opens the window for a chosen explorer bar key. The first read of Container or
' MenuItems scans the plugins through StructureMap and fills both lists. Those lists are Shared,
' so every handler instance sees the same ones. ActivateMenu resolves the keys built by
' AdminMenuCreator against them.
Imports System.Windows.Forms
Imports renralin.console.plugins.[interface]
Imports renralin.console.[shared].Extensions
Imports StructureMap

Namespace AdminMenu
    Public Class AdminMenuSettings

        ''' <summary>
        ''' Private constructor: the class is used only through its Shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Shared Property Activated As Boolean

        Private Shared _handler As IAdminMenuItemHandler
        Public Shared Property Handler As IAdminMenuItemHandler
            Get
                ' A default handler is created on first read unless one was assigned through the
                ' setter.
                If _handler Is Nothing Then
                    _handler = New AdminMenuItemHandler
                End If

                Return _handler

            End Get
            Set(value As IAdminMenuItemHandler)
                _handler = value
            End Set
        End Property
    End Class

    Friend Class AdminMenuItemHandler
        Implements IAdminMenuItemHandler

        Private Shared mContainers As IList(Of IAdminMenuContainer)
        Private Shared mMenuItems As IEnumerable(Of IAdminMenuItem)

        Public ReadOnly Property Container As IList(Of IAdminMenuContainer) Implements IAdminMenuItemHandler.Container
            Get

                ' GetItems fills both Shared fields, so whichever property is read first loads
                ' everything.
                If mContainers Is Nothing Then
                    GetItems()
                End If
                Return mContainers
            End Get
        End Property

        Public ReadOnly Property MenuItems As IEnumerable(Of IAdminMenuItem) Implements IAdminMenuItemHandler.MenuItems
            Get
                If mMenuItems Is Nothing Then
                    GetItems()
                End If
                Return mMenuItems
            End Get
        End Property

        Private Sub GetItems()
            Dim pluginServices = clsPluginServices.GetInstance

            ' Plugins that are Nothing or whose AssemblyPath fails IsFilled are skipped; each
            ' remaining path is loaded as an assembly.
            Dim assemblys = (From plugin In pluginServices
                             Where plugin IsNot Nothing AndAlso plugin.AssemblyPath.IsFilled
                             Select System.Reflection.Assembly.LoadFile(plugin.AssemblyPath)).ToArray

            ' The scan registers every implementation of the two interfaces found in those
            ' assemblies, so a new plugin type needs no registration here.
            ObjectFactory.Configure(Sub(config)
                                        config.Scan(Sub(scan)
                                                        For Each assm In assemblys
                                                            scan.Assembly(assm)
                                                        Next
                                                        scan.AddAllTypesOf(Of IAdminMenuContainerRegistrator)()
                                                        scan.AddAllTypesOf(Of IAdminMenuItem)()
                                                    End Sub)
                                    End Sub)


            Dim controllers = ObjectFactory.GetAllInstances(Of IAdminMenuContainerRegistrator)

            ' One container per registrator, named by its ContainerName and given a new Guid; its
            ' items are added later by AdminMenuCreator.
            mContainers = (From registrator In controllers
                           Select CType(New AdminMenuContainer(registrator.ContainerName), IAdminMenuContainer)).ToList

            mMenuItems = ObjectFactory.GetAllInstances(Of IAdminMenuItem)
        End Sub

        Public Sub ActivateMenu(ByVal explorerBarKey As String) Implements IAdminMenuItemHandler.ActivateMenu
            ' Only keys in the "{guid}" form are handled; any other key returns without action.
            If Not explorerBarKey.StartsWith("{") Then
                Return
            End If

            Dim itemGuid = New Guid(explorerBarKey)

            'container dabei?
            Dim container = Me.Container.FirstOrDefault(Function(c) c.Identifier = itemGuid)
            If container IsNot Nothing Then
                'Container öffnen
                Using containerForm As New Form
                    containerForm.Text = "This is an awesome container!"
                    containerForm.ShowDialog()
                End Using
                Return
            End If

            'Item finden
            Dim item = Me.MenuItems.FirstOrDefault(Function(m) m.Identifier = itemGuid)
            If item IsNot Nothing Then

                ' The item supplies its own form, which is shown modally.
                Dim itemForm = item.Form
                itemForm.ShowDialog()

            End If


        End Sub
    End Class
End Namespace
