' Hosts the plugin menu tree in a panel and forwards the tree's check and double-click events to
' the owning code. When the favorite menu is enabled, a right-click context menu lets the user add
' a leaf node to their favorites. The right-click handler stores the node under the mouse in
' goUTNode, and the favorite-add handler later reads it, so an add only follows opening the menu
' on a leaf. Favorites are kept per user in APP_Favorites, each with a rank one higher than the
' last. PluginInformation separately reads every APP_Plugins row, joined with its license, into
' plain objects.
Option Explicit On
Option Strict On

Imports System.Linq

Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports System.Data.SqlClient
Imports renralin.framework
Imports renralin.framework.mdlGlobalFramework
Imports bravovel.globals.[shared]

Public Class frmPluginMenu

    Public Event TreeViewAfterCheck(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs)
    Public Event TreeViewDoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Node that was last right-clicked; the mouse-down handler sets it and the favorite-add
    ''' handler reads it.
    ''' </summary>
    Private goUTNode As New Infragistics.Win.UltraWinTree.UltraTreeNode
    Private mbEnableFavoriteMenu As Boolean

    Public Sub New(ByVal bEnableFavoriteMenu As Boolean)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Set once at construction; it decides whether right-clicks open the favorites context
        ' menu.
        mbEnableFavoriteMenu = bEnableFavoriteMenu
        'Abkapselung
        Call AbkapselungExtensions.Translate(Me)
    End Sub

    Public ReadOnly Property Panel() As Panel
        Get
            Return Me.pnlPluginMenu
        End Get
    End Property

    Public ReadOnly Property TreeView() As Infragistics.Win.UltraWinTree.UltraTree
        Get
            Return Me.utvPluginMenu
        End Get
    End Property

    Private Sub utvPluginMenu_AfterCheck(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.NodeEventArgs) Handles utvPluginMenu.AfterCheck
        RaiseEvent TreeViewAfterCheck(sender, e)
    End Sub

    Private Sub utvPluginMenu_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles utvPluginMenu.DoubleClick
        RaiseEvent TreeViewDoubleClick(sender, e)
    End Sub

    Private Sub utvPluginMenu_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles utvPluginMenu.MouseDown
        If mbEnableFavoriteMenu Then
            If e.Button = Windows.Forms.MouseButtons.Right Then
                goUTNode = utvPluginMenu.GetNodeFromPoint(e.Location)
                If (goUTNode IsNot Nothing) Then
                    ' Only leaf nodes (nodes without children) get the menu; a click on empty
                    ' space sets goUTNode to Nothing and shows nothing.
                    If goUTNode.HasNodes = False Then
                        cmsMenue.Show(utvPluginMenu, e.Location)
                    End If
                End If
            End If
        End If

    End Sub

    Private Sub cmsiFavAdd_Click(sender As Object, e As System.EventArgs) Handles cmsiFavAdd.Click
        Dim sSQL As String
        Dim dt As New DataTable
        Dim dtFav As New DataTable

        Dim sText As String
        Dim sSectionKey As String
        Dim sPath As String
        Dim sFullPath As String
        Dim iRang As Integer
        Dim iUserId As Integer

        ' The section key is the Name of the tree's container two levels up, and the node's Key is
        ' stored as the favorite's path.
        sSectionKey = utvPluginMenu.Parent.Parent.Name 'Name ist gleich Key
        sPath = goUTNode.Key

        sSQL = "SELECT * FROM APP_Favorites WHERE UserID = '" & goUserData.UserID & "' order by Rang "
        dt = goData.oAppData.oGetQueryData(sSQL)
        If dt.Rows.Count > 0 Then
            ' Rows are ordered by Rang, so the last row holds the highest rank; with ranks 1, 2
            ' and 5 the new favorite gets 6.
            iRang = CInt(dt.Rows(dt.Rows.Count - 1)("Rang"))
            iUserId = goUserData.UserID
            sText = goUTNode.Text
            sFullPath = goUTNode.FullPath

            sSQL = "SELECT UserID FROM APP_Favorites where UserID = " & iUserId &
                    " and SectionKey = " & bravovel.globals.[shared].Database.mdlGlobalDatabase.gsSQLString(sSectionKey) &
                    " and Path = " & bravovel.globals.[shared].Database.mdlGlobalDatabase.gsSQLString(sPath)
            dtFav = goData.oAppData.oGetQueryData(sSQL)

            ' A node already stored for this user, section and path is not inserted again, and
            ' when the query returns Nothing nothing is written.
            If dtFav IsNot Nothing Then
                If dtFav.Rows.Count = 0 Then
                    sSQL = "INSERT INTO APP_Favorites(SectionKey, Path, UserID, Rang) " &
                      "VALUES(" & bravovel.globals.[shared].Database.mdlGlobalDatabase.gsSQLString(sSectionKey) & " , " & bravovel.globals.[shared].Database.mdlGlobalDatabase.gsSQLString(sPath) & " , " &
                      iUserId & " , " & (iRang + 1) & " )"

                    goData.oAppData.bExecSQL(sSQL)
                Else
                    'Schon in Favoriten
                End If
            Else
                'Fehler
            End If

        Else
            ' The user's first favorite starts at rank 1 without a duplicate check, because the
            ' user has no rows yet.
            iRang = 1
            iUserId = goUserData.UserID
            sText = goUTNode.Text
            sFullPath = goUTNode.FullPath

            sSQL = "INSERT INTO APP_Favorites(SectionKey, Path, UserID, Rang) " &
              "VALUES(" & bravovel.globals.[shared].Database.mdlGlobalDatabase.gsSQLString(sSectionKey) & " , " & bravovel.globals.[shared].Database.mdlGlobalDatabase.gsSQLString(sPath) & " , " &
              iUserId & " , " & iRang & " )"

            goData.oAppData.bExecSQL(sSQL)
        End If

    End Sub
End Class

Public Class PluginInformation
    Public Property AssemblyFileName As String
    Public Property PluginName As String
    Public Property DisplayName As String
    Public Property PluginClass As String
    Public Property HasSettingsDialog As Boolean
    Public Property HasUserSettingsDialog As Boolean
    Public Property Aktiv As Boolean
    Public Property Fileversion As String
    Public Property Extensions As String
    Public Property Gadgets As String
    Public Property MustInitialize As Boolean
    Public Property License As String

    ''' <summary>
    ''' Flag columns are small integers where -1 means true; for the nullable ones a null becomes
    ''' false. Aktiv and AssemblyFileName must not be null, because Aktiv is read as a non-nullable
    ''' Short and AssemblyFileName is trimmed. The left join leaves License null for plugins that
    ''' have no license row.
    ''' </summary>
    Public Shared Function GetAll() As IEnumerable(Of PluginInformation)
        ' Alle Plugins holen

        Const pSql As String =
            "SELECT P.AssemblyFileName, P.PluginName, P.DisplayName, P.PluginClass, P.HasSettingsDialog, P.HasUserSettingsDialog, P.Aktiv, P.FileVersion, P.Extensions, P.Gadgets, P.MustInitialize, L.License " +
            "FROM {0} AS P " +
            "LEFT JOIN {1} AS L ON P.PluginName = L.Plugin"

        Dim query As String = String.Format(pSql, "APP_Plugins", "APP_Licenses")

        Using dt As DataTable = goData.oAppData.oGetQueryData(query)
            ' ToArray fills the result before the Using block disposes the DataTable, so callers
            ' never enumerate a disposed table.
            Return (From row As DataRow In dt
                    Select New PluginInformation With
                           {.AssemblyFileName = row.Field(Of String)("AssemblyFileName").Trim(),
                            .PluginName = row.Field(Of String)("PluginName"),
                            .DisplayName = row.Field(Of String)("DisplayName"),
                            .PluginClass = row.Field(Of String)("PluginClass"),
                            .HasSettingsDialog = row.Field(Of Short?)("HasSettingsDialog").GetValueOrDefault() = -1,
                            .HasUserSettingsDialog = row.Field(Of Short?)("HasUserSettingsDialog").GetValueOrDefault() = -1,
                            .Aktiv = row.Field(Of Short)("Aktiv") = -1,
                            .Fileversion = row.Field(Of String)("FileVersion"),
                            .License = row.Field(Of String)("License"),
                            .Extensions = row.Field(Of String)("Extensions"),
                            .Gadgets = row.Field(Of String)("Gadgets"),
                            .MustInitialize = row.Field(Of Short?)("MustInitialize").GetValueOrDefault() = -1
                           }).ToArray()
        End Using
    End Function

    Public Overrides Function ToString() As String
        ' A plugin without a name shows as an empty string.
        Return If(PluginName, String.Empty)
    End Function
End Class
