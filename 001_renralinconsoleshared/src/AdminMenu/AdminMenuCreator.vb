' Builds the admin explorer bar tree from the shared handler's menu items and containers. First
' each item is placed into at most one container, chosen from its registrations. Items left
' outside all containers then become top-level entries. One entry per container follows, whose
' children are that container's items.
Imports renralin.console.plugins.[interface]

Namespace AdminMenu
    Public Class AdminMenuCreator
        Implements IAdminMenuCreator


        Public Function Create() As IEnumerable(Of IAdminExplorerBarItem) Implements IAdminMenuCreator.Create
            Dim handler As IAdminMenuItemHandler = AdminMenuSettings.Handler


            For Each menuItem In handler.MenuItems
                ' Items with no registrations stay outside every container and end up top-level.
                If menuItem.ContainersToRegister Is Nothing OrElse menuItem.ContainersToRegister.Count = 0 Then
                    Continue For
                End If


                ' Only registrations naming an existing container count, using the first container
                ' with that name. Ascending Order By makes the lowest Priority win: registrations
                ' ("A", 5) and ("B", 2), with both containers present, put the item into B.
                Dim bestRegisteredContainer = (From registerItem In menuItem.ContainersToRegister
                         Let container = (From con In handler.Container
                                              Where con.Name = registerItem.ContainerName).FirstOrDefault
                         Where container IsNot Nothing
                         Select container, registerItem.Priority
                             Order By Priority).FirstOrDefault

                ' No registration matched a known container, so the item stays top-level.
                If bestRegisteredContainer Is Nothing Then
                    Continue For
                End If

                bestRegisteredContainer.container.MenuItems.Add(menuItem)
            Next


            Dim subItemsIds = From con In handler.Container
                              From menuItem In con.MenuItems
                              Select menuItem

            ' Items found in any container's MenuItems are removed here, so each item appears in
            ' this result either top-level or as a child, not both.
            Dim withoutContainerItems = handler.MenuItems.Except(subItemsIds).ToArray
            Dim exploreBarItems = (From item In withoutContainerItems
                                   Select New AdminExplorerBarItem With {.Key = String.Format("{{{0}}}", item.Identifier),
                                                                         .Name = item.Name}).ToList

            For Each container In handler.Container

                ' "{{{0}}}" puts the Guid in braces, which ActivateMenu requires and parses. The
                ' items registered into the container become its sub-items.
                Dim containerItem As New AdminExplorerBarItem With {.Key = String.Format("{{{0}}}", container.Identifier),
                                                                   .Name = container.Name}
                For Each item In container.MenuItems
                    containerItem.SubItems.Add(New AdminExplorerBarItem With {.Key = String.Format("{{{0}}}", item.Identifier),
                                                                              .Name = item.Name})
                Next
                exploreBarItems.Add(containerItem)

            Next

            Return exploreBarItems
        End Function
    End Class
End Namespace
