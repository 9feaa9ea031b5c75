Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinDataSource
Imports bravovel.globals.[shared].Misc
Imports renralin.framework
Imports renralin.framework.mdlGlobalFramework
Imports bravovel.globals.[shared].Database

''' <summary>
''' Dialog for the entries of one APP_Gruppen group. Entries are keyed by GroupName plus Item. Value
''' is the displayed text, Tag is optional, and Lock controls editing.
''' </summary>
Public Class frmPickList

    Private msGroup As String
    Private msNewest As String
    Private mbSortByValue As Boolean = True
    Private mbShowItem As Boolean = False 'Zeigt die Spalte Itemstring (darf nicht doppelt vorkommem)
    Private mbShowTag As Boolean = False 'Zeigt die Spalte Tag
    Private mbModified As Boolean = False
    Private mbItemEqualsValue As Boolean = False
    ''' <summary>
    ''' 0 or less means the default of 64.
    ''' </summary>
    Private miItemLength As Integer
    ''' <summary>
    ''' 0 or less means the default of 240.
    ''' </summary>
    Private miValueLength As Integer

    Public Sub New(ByVal bShowGroups As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Closes the gap left by the hidden group row by moving all controls and the form height
        ' up 53 pixels. The Visible state of uceGruppen then serves as the group-mode flag for
        ' Load, ShowGroups and mEinlesenGruppen.
        If Not bShowGroups Then
            lblGruppe.Visible = False
            uceGruppen.Visible = False
            lblMessage.Top -= 53
            ugList.Top -= 53
            cmdAdd.Top -= 53
            cmdEdit.Top -= 53
            cmdDel.Top -= 53
            cmdOK.Top -= 53
            Me.Height = Me.Height - 53
        End If

        'Globale Funktion zu Uebersetzung von Controls
        Me.Translate()
    End Sub


#Region " Public Properties "
    'Gibt den neuen Eintrag zurück
    Public ReadOnly Property NewestItem() As String
        Get
            Return msNewest
        End Get
    End Property

    'Gibt zurück, ob Änderungen vorgenommen wurden
    Public ReadOnly Property Modified() As Boolean
        Get
            Return mbModified
        End Get
    End Property

    'Setzt die anzuzeigende Gruppe
    Public Property Group() As String
        Get
            Return msGroup
        End Get
        Set(ByVal Value As String)
            msGroup = Value
        End Set
    End Property

    'Gibt an, ob nach dem Wert sortiert werden soll, oder nach dem Tag.
    Public Property SortByValue() As Boolean
        Get
            Return mbSortByValue
        End Get
        Set(ByVal Value As Boolean)
            mbSortByValue = Value
        End Set
    End Property

    'Setzt oder gibt zurück, ob der Tag angezeigt werden soll
    Public Property ShowTag() As Boolean
        Get
            Return mbShowTag
        End Get
        Set(ByVal Value As Boolean)
            mbShowTag = Value
        End Set
    End Property

    'Bei neuen Elementen ist Item<>Value, aber man will sofort den Wert vorausfüllen. Wird mit showItem = true kombiniert
    'bei ItemEqualsValue=true wird Itemtext=Itemwert und gesperrt, die Textänderungen im Wert wirken sich über Textchanged auf den Itemtext aus
    Public Property ItemEqualsValue() As Boolean
        Get
            Return mbItemEqualsValue
        End Get
        Set(ByVal Value As Boolean)
            mbItemEqualsValue = Value
        End Set
    End Property

    'Setzt die maximale Länge des Itemstrings
    Public Property ItemLength() As Integer
        Get
            Return miItemLength
        End Get
        Set(ByVal Value As Integer)
            miItemLength = Value
        End Set
    End Property

    'Setzt die maximale Länge des Wertfeldes
    Public Property ValueLength() As Integer
        Get
            Return miValueLength
        End Get
        Set(ByVal Value As Integer)
            miValueLength = Value
        End Set
    End Property

    'Setzt oder gibt zurück, ob das Feld Itemstring angezeigt wird
    Public Property ShowItem() As Boolean
        Get
            Return mbShowItem
        End Get
        Set(ByVal Value As Boolean)
            mbShowItem = Value
        End Set
    End Property

    'Gibt an, ob der Benutzer Gruppen sehen und auswählen kann.
    'Gruppen dürfen von Client nicht bearbeitet werden: Sie können nicht geändert
    'oder gelöscht werden. Sie können auch nicht neu angelegt werden. Sie werden
    'ausschliesslich über die Desktop Assistenten verwaltet !
    Public ReadOnly Property ShowGroups() As Boolean
        Get
            Return uceGruppen.Visible
        End Get
    End Property

    'Gibt die Überschrift zurück
    Public Property Caption() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    'Gibt den Anzeigetext zurück
    Public Property Message() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMessage.Text = Value
        End Set
    End Property
#End Region


#Region " Form Functions "
    Private Sub frmPickList_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MyBase.Load
        Dim ovli As Infragistics.Win.ValueListItem

        'Einlesen der Elemente
        mEinlesenElemente()
        ' Elements are read first for the group set by the caller. Selecting a group below fires
        ' ValueChanged, which reads them again.
        mEinlesenGruppen()

        If uceGruppen.Visible Then
            'Defaultgruppe auswählen, wenn angegeben (Gruppe gesetzt)
            If msGroup <> "" Then
                For Each ovli In uceGruppen.Items
                    ' There is no early exit, so the last match wins. With no match, SelectedItem
                    ' stays Nothing and Add stays disabled.
                    If ovli.DataValue = msGroup Then
                        uceGruppen.SelectedItem = ovli
                    End If
                Next
                cmdAdd.Enabled = uceGruppen.SelectedItem IsNot Nothing AndAlso Not CBool(uceGruppen.SelectedItem.Tag)
            Else
                'eerste in liste
                If uceGruppen.Items.Count > 0 Then
                    uceGruppen.SelectedItem = uceGruppen.Items(0)
                End If
                cmdAdd.Enabled = uceGruppen.Items.Count > 0 AndAlso Not CBool(uceGruppen.Items(0).Tag)
            End If
        Else
            'Nur eine Gruppe beim Aufruf übergeben (Mandanten-Gruppe)
            cmdAdd.Enabled = True
        End If
    End Sub

    'Doppelklick-Ereignis der Liste abfangen
    Private Sub ugList_DoubleClickCell(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickCellEventArgs) _
        Handles ugList.DoubleClickCell
        ' Tied to cmdEdit, so a locked row cannot be opened by double-click either.
        If cmdEdit.Enabled And Not e.Cell Is Nothing Then
            'Aktueller Eintrag wird Bearbeitet
            mEditItem(e.Cell.Row)
        End If
    End Sub

    'neuen Eintrag erstellen
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdAdd.Click
        mAddItem()
    End Sub

    'Bearbeiten des aktuellen Eintrags
    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cmdEdit.Click
        ' Relies on the button being enabled only while a row is selected, which AfterSelectChange
        ' keeps true.
        mEditItem(ugList.Selected.Rows.Item(0))
    End Sub

    'Löschen des aktuellen Eintrags
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdDel.Click
        ' Relies on the button being enabled only while a row is selected, which AfterSelectChange
        ' keeps true.
        mDelItem(ugList.Selected.Rows.Item(0))
    End Sub

    'Neuen Eintrag hinzufügen
    Private Sub mAddItem()
        Dim ofrmEditItem As frmPickListEditItem = New frmPickListEditItem
        Dim sSQL As String
        Dim udr As Infragistics.Win.UltraWinDataSource.UltraDataRow
        Dim nZwSchl As Long

        ofrmEditItem.Caption = Me.Caption
        ofrmEditItem.Message = "Bitte bearbeiten Sie das Element:".Translate
        ' A length of 0 or less, or above 64, falls back to 64. ItemLength 100 gives 64, and 20
        ' gives 20.
        If Me.miItemLength <= 0 Or Me.miItemLength > 64 Then
            ofrmEditItem.txtItem.MaxLength = 64
        Else
            ofrmEditItem.txtItem.MaxLength = miItemLength
        End If
        ' Same rule as the item length, with a ceiling of 240.
        If Me.miValueLength <= 0 Or Me.miValueLength > 240 Then
            ofrmEditItem.txtValue.MaxLength = 240
        Else
            ofrmEditItem.txtValue.MaxLength = miValueLength
        End If

        'Wenn der Itemwert nicht sichtbar angezeigt wird, dann wird er vorausgefüllt
        If Me.mbShowItem = False And Me.mbItemEqualsValue = False Then
            ' When the item is neither shown nor taken from the value, its key comes from
            ' glGetTAN. For group "Farben" the key passed is "APP_Gruppen.Farben".
            nZwSchl = glGetTAN("APP_Gruppen" & "." & msGroup)
            ofrmEditItem.txtItem.Text = nZwSchl.ToString
            ofrmEditItem.txtItem.Visible = False
            ofrmEditItem.lblItem.Visible = False

            ofrmEditItem.txtValue.Top -= 28
            ofrmEditItem.lblValue.Top -= 28
            ofrmEditItem.txtTag.Top -= 28
            ofrmEditItem.lblTag.Top -= 28
            ofrmEditItem.cmdCancel.Top -= 28
            ofrmEditItem.cmdOK.Top -= 28
            ofrmEditItem.Height -= 28
        End If

        ' The item is locked only when it follows the value and is visible.
        ofrmEditItem.txtItem.ReadOnly = (Me.mbItemEqualsValue And Me.mbShowItem)

        If Me.mbShowTag = False Then
            ofrmEditItem.txtTag.Visible = False
            ofrmEditItem.lblTag.Visible = False

            ofrmEditItem.cmdCancel.Top -= 28
            ofrmEditItem.cmdOK.Top -= 28
            ofrmEditItem.Height -= 28
        End If

        'Editform aufrufen
        If ofrmEditItem.ShowDialog = DialogResult.OK Then
            'Wert gültig?
            If CStr(Nz(goData.oAppData.oLookup("Item", "APP_Gruppen", "GroupName = " & gsSQLString(msGroup) & " AND Item = " & gsSQLString(ofrmEditItem.txtItem.Text), Nothing), "")) = "" Then
                'Neuen Eintrag erstellen
                sSQL = "INSERT INTO APP_Gruppen "
                ' Reached only after the lookup found no entry with this item in the group, so an
                ' item stays unique per group.
                sSQL &= "(GroupName, Item, Value, Tag) VALUES ("
                sSQL &= gsSQLString(msGroup) & ", "
                sSQL &= gsSQLString(ofrmEditItem.txtItem.Text) & ", "
                sSQL &= gsSQLString(ofrmEditItem.txtValue.Text) & ", "
                sSQL &= gsSQLString(ofrmEditItem.txtTag.Text) & ")"
                If goData.oAppData.bExecSQL(sSQL) Then
                    ' The new row is appended at the end, not in the sort order, until the next
                    ' reload. Lock 0 keeps it editable and deletable.
                    udr = Me.udsListItems.Rows.Add()
                    udr.Item("ItemData") = ofrmEditItem.txtItem.Text
                    udr.Item("ItemText") = ofrmEditItem.txtValue.Text
                    udr.Item("ItemTag") = ofrmEditItem.txtTag.Text
                    udr.Item("Lock") = 0
                    ' Holds the item key, not the value. The last successful add wins. Edits and
                    ' deletes never change it.
                    msNewest = ofrmEditItem.txtItem.Text
                    mbModified = True
                Else
                    MessageBox.Show("Das neue Element konnte nicht gespeichert werden!".Translate, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                'Der neue Eintrag existiert bereits
                MessageBox.Show("Das Element existiert bereits!".Translate, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    'Bearbeiten Sie den aktuell ausgewählten Eintrag
    Private Sub mEditItem(ByVal oGridRow As Infragistics.Win.UltraWinGrid.UltraGridRow)
        Dim sSQL As String = ""
        Dim udr As Infragistics.Win.UltraWinDataSource.UltraDataRow
        Dim sZwItem As String

        If Not oGridRow Is Nothing Then
            Dim ofrmEditItem As frmPickListEditItem = New frmPickListEditItem
            ofrmEditItem.Caption = Me.Caption
            ofrmEditItem.Message = "Bitte bearbeiten Sie das Element:".Translate
            ' Kept as the update key and to skip the duplicate check when the item is unchanged.
            sZwItem = CStr(oGridRow.Cells(0).Value)
            ofrmEditItem.txtItem.Text = CStr(oGridRow.Cells(0).Value)
            ofrmEditItem.txtItem.Enabled = False
            ofrmEditItem.txtValue.Text = CStr(oGridRow.Cells(1).Value)
            ofrmEditItem.txtTag.Text = CStr(oGridRow.Cells(2).Value)

            ' Edit hides the item field whenever ShowItem is false. Add also requires
            ' ItemEqualsValue to be false.
            If Not Me.mbShowItem Then
                ofrmEditItem.txtItem.Visible = False
                ofrmEditItem.lblItem.Visible = False

                ofrmEditItem.txtValue.Top -= 28
                ofrmEditItem.lblValue.Top -= 28
                ofrmEditItem.txtTag.Top -= 28
                ofrmEditItem.lblTag.Top -= 28
                ofrmEditItem.cmdCancel.Top -= 28
                ofrmEditItem.cmdOK.Top -= 28
                ofrmEditItem.Height -= 28
            End If

            ofrmEditItem.txtItem.ReadOnly = (Me.mbItemEqualsValue And Me.mbShowItem)

            If Not Me.mbShowTag Then
                ofrmEditItem.txtTag.Visible = False
                ofrmEditItem.lblTag.Visible = False

                ofrmEditItem.cmdCancel.Top -= 28
                ofrmEditItem.cmdOK.Top -= 28
                ofrmEditItem.Height -= 28
            End If

            If ofrmEditItem.ShowDialog = DialogResult.OK Then

                'Wert gültig?
                If (sZwItem = ofrmEditItem.txtItem.Text) OrElse (CStr(Nz(goData.oAppData.oLookup("Item", "APP_Gruppen", "GroupName = " & gsSQLString(msGroup) & " AND Item = " & gsSQLString(ofrmEditItem.txtItem.Text), Nothing), "")) = "") Then
                    'Wenn Wert unverändert, dann Daten in Desktop updaten

                    sSQL = "UPDATE APP_Gruppen SET "
                    ' Item is written only when the field is read-only, which happens only when
                    ' ItemEqualsValue and ShowItem are both true.
                    If ofrmEditItem.txtItem.ReadOnly Then
                        sSQL = sSQL & "Item = " & gsSQLString(ofrmEditItem.txtItem.Text) & ", "
                    End If
                    sSQL = sSQL & "Value = " & gsSQLString(ofrmEditItem.txtValue.Text) & ", "
                    sSQL = sSQL & "Tag = " & gsSQLString(ofrmEditItem.txtTag.Text) & " "
                    sSQL = sSQL & "WHERE GroupName = " & gsSQLString(msGroup) & " "
                    ' The WHERE uses the item captured before the dialog, so the row is still
                    ' found when the Item column is rewritten.
                    sSQL = sSQL & "AND Item = " & gsSQLString(sZwItem)

                    If Not goData.oAppData.bExecSQL(sSQL) Then
                        'Fehler
                        MessageBox.Show("Die Änderungen konnten nicht gespeichert werden!".Translate, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        'nur Bearbeiten
                        udr = Me.udsListItems.Rows(oGridRow.ListIndex)
                        If ofrmEditItem.txtItem.ReadOnly Then udr.Item("ItemData") = ofrmEditItem.txtItem.Text
                        udr.Item("ItemText") = ofrmEditItem.txtValue.Text
                        udr.Item("ItemTag") = ofrmEditItem.txtTag.Text
                        Me.mbModified = True
                    End If

                Else
                    'Der neue Eintrag existiert bereits
                    MessageBox.Show("Ein solches Element existiert bereits!".Translate, Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        End If
    End Sub

    'Löschen des Eintrags
    Private Sub mDelItem(ByVal oGridRow As Infragistics.Win.UltraWinGrid.UltraGridRow)
        Dim lActIndex As Long
        Dim sSQL As String

        'Löschen nach Rückfrage
        If MessageBox.Show(String.Format("Sind Sie sicher, dass das Element ""{0}"" gelöscht werden soll?".Translate, oGridRow.Cells(1).Value), Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            'Löschanweisung zusammenbauen und ausführen
            sSQL = "DELETE FROM APP_Gruppen WHERE GroupName = " & gsSQLString(msGroup) & " "
            sSQL = sSQL & "AND Item = " & gsSQLString(CStr(oGridRow.Cells(0).Value))
            ' The index is taken before the reload, because mEinlesenElemente rebuilds the rows
            ' and the old selection is gone afterwards.
            lActIndex = ugList.Selected.Rows(0).Index
            If goData.oAppData.bExecSQL(sSQL) Then
                'Neu einlesen
                mEinlesenElemente()
                If Me.ugList.Rows.Count > 0 Then
                    'auf oberen Eintrag setzen, oder bei oberstem Eintrag bleiben
                    If lActIndex = 0 Then lActIndex = 1
                    Me.ugList.Rows(CInt(lActIndex - 1)).Selected = True
                End If
                ' Re-evaluated because the reload can leave no row selected.
                Me.cmdDel.Enabled = ugList.Selected.Rows.Count > 0
                Me.cmdEdit.Enabled = ugList.Selected.Rows.Count > 0
                mbModified = True
            Else
                MessageBox.Show(String.Format("Das Element ""{0}"" konnte nicht gelöscht werden!".Translate, oGridRow.Cells(1).Value), Caption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

#End Region


#Region " Private Functions "
    'Tabelle mit Elementen der gewünschen Gruppe einlesen
    Private Sub mEinlesenElemente()
        Dim sSQL As String
        Dim odt As DataTable
        Dim odr As DataRow
        Dim udr As Infragistics.Win.UltraWinDataSource.UltraDataRow

        'Rückgabeeigenschaften initialisieren
        If Trim(msGroup) <> "" Then
            Me.udsListItems.Rows.Clear()

            'SQL holen
            sSQL = "SELECT * FROM APP_Gruppen "
            sSQL = sSQL & "WHERE GroupName = " & gsSQLString(msGroup) & " "
            ' Ordering happens in SQL. The grid shows rows in the order they are added.
            If mbSortByValue Then
                sSQL = sSQL & "ORDER BY Value"
            Else
                sSQL = sSQL & "ORDER BY Tag"
            End If

            'Tabelle abfragen
            odt = goData.oAppData.oGetQueryData(sSQL)

            'Tabelle durchlaufen und zurückgeben
            If Not odt Is Nothing Then
                For Each odr In odt.Rows
                    udr = Me.udsListItems.Rows.Add()
                    udr.Item("ItemData") = odr.Item("Item").ToString
                    udr.Item("ItemText") = odr.Item("Value").ToString
                    udr.Item("ItemTag") = odr.Item("Tag").ToString
                    ' A Null lock reads as 0, which means editable and deletable.
                    udr.Item("Lock") = CInt(Nz(odr.Item("Lock"), 0)) 'Bei Mandantengruppen Lock nicht be-
                    'rücksichtigt, weil alle Einträge gleiches Lock verwenden
                Next
            End If
        End If
    End Sub

    'Aktualisiert den aktiven Eintrag
    'Bemerkung: Es gibt noch keine grosse Optimierung beim Aktualisieren eines Eintrages.
    'Dies ist schon mehrmals vorgekommen. Beispielsweise war die letzte Rechnung eine
    'aktuelle beim aktualisieren markiert, in der DB war aber eine neuere vorhanden.
    'Ausserdem ist "ListIndex" beim update <> rows(x)
    'Ansonsten ganz o.k.
    Private Sub mniAktualisieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniAktualisieren.Click
        Dim nRowIndex As Long = -1
        If ugList.Selected.Rows.Count > 0 Then nRowIndex = ugList.Selected.Rows(0).Index

        'Element einlesen
        mEinlesenElemente()

        'Row wieder Aktivieren
        If Me.ugList.Rows.Count > 0 And nRowIndex >= 0 Then
            'auf oberen Eintrag setzen, oder bei oberstem Eintrag bleiben
            If nRowIndex = 0 Then nRowIndex = 1
            ' Selects the row above the previous selection, not the same row. Index 4 becomes 3,
            ' and index 0 stays 0.
            Me.ugList.Rows(CInt(nRowIndex - 1)).Selected = True
        End If

        Me.cmdDel.Enabled = ugList.Selected.Rows.Count > 0
        Me.cmdEdit.Enabled = ugList.Selected.Rows.Count > 0
    End Sub

    'Tabelle mit verfügbaren Gruppen einlesen
    Private Sub mEinlesenGruppen()
        Dim sSQL As String
        Dim odt As DataTable
        Dim odr As DataRow
        Dim oLLine As Infragistics.Win.ValueListItem

        'Sichtbar?
        If Me.uceGruppen.Visible = True Then
            'Rückgabeeigenschaften initialisieren
            uceGruppen.Items.Clear()

            'SQL holen
            sSQL = "SELECT DISTINCT GroupName, IsSystem FROM APP_Gruppen "
            sSQL &= "ORDER BY GroupName"

            'Tabelle abfragen
            odt = goData.oAppData.oGetQueryData(sSQL)
            If Not odt Is Nothing Then
                For Each odr In odt.Rows
                    oLLine = New Infragistics.Win.ValueListItem
                    oLLine.DataValue = odr.Item("GroupName").ToString
                    ' A Null IsSystem counts as 0.
                    oLLine.Tag = gbIntToBool(CInt(Nz(odr.Item("IsSystem"), 0)))
                    uceGruppen.Items.Add(oLLine)
                Next
            End If
        End If
    End Sub

#End Region


#Region " Control-Ereignisse "

    Private Sub uceGruppen_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles uceGruppen.ValueChanged
        'Neue Gruppe ausgewählt: Grid neu aufbauen, ausser wenn keine Gruppe gesetzt ist
        'das kann im Load Ereignis assotiiert sein
        If uceGruppen.Visible And uceGruppen.SelectedItem IsNot Nothing Then
            msGroup = uceGruppen.SelectedItem.DataValue
            ' The Tag holds the Boolean built from IsSystem in mEinlesenGruppen. A true tag blocks
            ' adding to that group.
            cmdAdd.Enabled = Not uceGruppen.SelectedItem.Tag
            mEinlesenElemente()
            Me.cmdEdit.Enabled = False
            Me.cmdDel.Enabled = False
        End If
    End Sub

    'Abfangen des Change Ereignisses
    Private Sub ugList_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) _
        Handles ugList.AfterSelectChange
        Dim nLock As Integer

        'Eintrag kann gelöscht und bearbeitet werden, wenn er nicht geschützt ist
        If ugList.Selected.Rows.Count > 0 Then
            nLock = CInt(ugList.Selected.Rows.Item(0).Cells("Lock").Value)
        Else
            nLock = -1
        End If
        ' Lock 0 and 1 allow editing, 2 and above block it, and -1 stands for "no row selected",
        ' so nothing is editable without a selection.
        Me.cmdEdit.Enabled = ((nLock < 2) And (nLock <> -1)) 'TAN und Mandanten nicht editierbar
        ' Delete needs Lock 0 and an enabled Add button. ValueChanged disables Add for groups
        ' whose IsSystem tag is true, so their entries cannot be deleted even with Lock 0. This
        ' depends on cmdAdd being set before a row is selected.
        Me.cmdDel.Enabled = ((nLock = 0) And (Me.cmdAdd.Enabled))
    End Sub
#End Region

End Class
