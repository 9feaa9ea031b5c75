Imports System.Windows.Forms
Imports renralin.console.plugins.interface
Imports renralin.console.shared.AdminMenu
Imports Xunit

Namespace ConsoleShared

    ''' <summary>
    ''' Declares the container that admin items register into under the name "Benutzer". It is the
    ''' only registrator in this file, so it is the only container the test at the end expects to
    ''' exist.
    ''' </summary>
    Public Class BenutzerContainer
        Implements IAdminMenuContainerRegistrator
        Public ReadOnly Property ContainerName As String Implements IAdminMenuContainerRegistrator.ContainerName
            Get
                Return "Benutzer"
            End Get
        End Property
    End Class

    ''' <summary>An admin menu item; Container names where it wants to go, or Nothing.</summary>
    Public MustInherit Class TestAdminItem
        Implements IAdminMenuItem
        ''' <summary>
        ''' Shared by every item and never reset here. Each form appends its item's name when it is
        ''' first shown, so the list records which items opened and in what order.
        ''' </summary>
        Public Shared Shown As New List(Of String)
        Protected MustOverride ReadOnly Property Container As String
        Public MustOverride ReadOnly Property Name As String Implements IAdminMenuItem.Name
        Public ReadOnly Property Identifier As Guid Implements IAdminMenuItem.Identifier
            Get
                ' The identifier comes from the name's hash code, so two items with equal names
                ' get equal identifiers. String hash codes can differ between processes, so the
                ' value holds only within one run.
                Return New Guid(Name.GetHashCode(), 0, 0, New Byte(7) {})
            End Get
        End Property
        Public Function ContainersToRegister() As IEnumerable(Of IAdminMenuRegister) Implements IAdminMenuItem.ContainersToRegister
            ' Nothing means the item registers nowhere and stands at the top level. Otherwise it
            ' registers twice: into "Fehlt" with 1 and into its own container with 2. The test
            ' expects a single container, so the "Fehlt" registration must not create one.
            Return If(Container Is Nothing, Nothing, {New AdminMenuRegister("Fehlt", 1), New AdminMenuRegister(Container, 2)})
        End Function
        Public Function Form() As Form Implements IAdminMenuItem.Form
            Dim oForm As New Form With {.Text = Name}
            ' The form records its name and closes itself as soon as it is shown. Activating a
            ' menu item therefore leaves no window open.
            AddHandler oForm.Shown, Sub()
                                        Shown.Add(Name)
                                        oForm.Close()
                                    End Sub
            Return oForm
        End Function
    End Class

    Public Class RechteItem
        Inherits TestAdminItem
        Protected Overrides ReadOnly Property Container As String = "Benutzer"
        Public Overrides ReadOnly Property Name As String = "Rechte"
    End Class

    Public Class LizenzItem
        Inherits TestAdminItem
        Protected Overrides ReadOnly Property Container As String = Nothing
        Public Overrides ReadOnly Property Name As String = "Lizenzen"
    End Class

    ''' <summary>The admin menu built from the admin items of the loaded plugins.</summary>
    Public Class AdminMenuTests

        <Fact>
        Public Sub AdminMenu_ItemsInTheirContainers_AndActivated()
            ' Empties the plugin list so that only the plugin added below supplies admin items.
            clsPluginServices.GetInstance().Clear()
            ' The menu is read once a process: other tests (the console's start) may have read it.
            For Each sField In {"mContainers", "mMenuItems"}
                ' The names must match the handler's private shared fields. If one is renamed,
                ' GetField returns Nothing and SetValue throws.
                GetType(AdminMenuSettings).Assembly.GetType("renralin.console.shared.AdminMenu.AdminMenuItemHandler").GetField(sField, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
            Next
            clsPluginServices.GetInstance().Add(New clsAvailablePlugin(GetType(Global.renralin.plugins.console.Failing.Plugin).Assembly, GetType(Global.renralin.plugins.console.Failing.Plugin).FullName))

            Dim oItems = New AdminMenuCreator().Create().ToList()

            ' The top level holds the item with no container first, then the container itself.
            ' Rechte appears only inside it.
            Assert.Equal({"Lizenzen", "Benutzer"}, oItems.Select(Function(i) i.Name))
            Dim oContainer = AdminMenuSettings.Handler.Container.Single()
            Assert.Equal("Rechte", oContainer.MenuItems.Single().Name)
            AdminMenuSettings.Handler.ActivateMenu(oItems(0).Key)
            ' The item registered into the container is the container's sub-item and opens too.
            AdminMenuSettings.Handler.ActivateMenu(oItems(1).SubItems.Single().Key)
            ' Both forms opened, in the order they were activated.
            Assert.Equal({"Lizenzen", "Rechte"}, TestAdminItem.Shown)
        End Sub

    End Class

End Namespace
