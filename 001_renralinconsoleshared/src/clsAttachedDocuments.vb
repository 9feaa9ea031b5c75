Imports renralin.framework
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc

''' <summary>
''' Holds the documents linked to one business record, identified by object class and object ID, and
''' keeps this list in step with DAT_DokumenteLinks.
''' </summary>
Public Class clsAttachedDocuments

    ''' <summary>
    ''' Each entry is a clsDocument built from one link row. Entries are added or removed only after
    ''' the matching SQL statement succeeds, so for changes made through this object the list and
    ''' DAT_DokumenteLinks stay aligned.
    ''' </summary>
    Private moDocuments As ArrayList
    ''' <summary>
    ''' Object class and object ID are fixed at construction and appear in the WHERE clause of every
    ''' link statement this class issues, so one instance only ever touches the links of one record.
    ''' </summary>
    Private msObjectClass As String
    Private msObjectID As String
    '------------------------------------------------------
    Public ReadOnly Property sObjectClass() As String
        Get
            Return msObjectClass
        End Get
    End Property
    '------------------------------------------------------
    Public ReadOnly Property sObjectID() As String
        Get
            Return msObjectID
        End Get
    End Property
    '------------------------------------------------------
    Default Public ReadOnly Property Item(ByVal index As Integer) As clsDocument
        Get
            ' The index refers to the in-memory list order, which is the row order the link query
            ' returned. An index outside 0 to Count - 1 throws from the ArrayList.
            Return CType(moDocuments(index), clsDocument)
        End Get
    End Property
    '------------------------------------------------------
    Public ReadOnly Property Count() As Integer
        Get
            Return moDocuments.Count
        End Get
    End Property
    '------------------------------------------------------
    Public Sub New(ByVal sClass As String, ByVal sObject As String)
        msObjectClass = sClass
        msObjectID = sObject
        moDocuments = New ArrayList
        ' The list is filled from the link table here, so it reflects the database only as of
        ' construction.
        mReadDocuments()
    End Sub
    '------------------------------------------------------
    Public Function Add(ByVal oDoc As clsDocument) As Integer
        ' Returns the new list position, or -1 when oDoc is Nothing, when a link row for this
        ' document already exists, or when the insert fails. In those cases the list is left
        ' unchanged, even for a document that is already linked.
        Dim iIndex As Integer = -1

        Dim sSQL As String
        Dim sCondition As String
        If (Not oDoc Is Nothing) Then
            ' Class and ID pass through gsSQLString. The DokID is converted with CStr and passed
            ' through gsSQLString here, while the INSERT below appends the CStr value without it.
            sCondition = "ObjektKlasse = " & gsSQLString(msObjectClass) & " "
            sCondition &= "AND ObjektID = " & gsSQLString(msObjectID) & " "
            sCondition &= "AND DokID = " & gsSQLString(CStr(oDoc.lDokID))
            ' An existing link row for this record and document means it is already attached, so
            ' no duplicate row is written.
            If Nz(goData.oAppData.oLookup("DokID", "DAT_DokumenteLinks", sCondition, 0), 0) = 0 Then
                ' PlugBC_OPVorhanden is always written as 0 for a new link.
                sSQL = "INSERT INTO DAT_DokumenteLinks "
                sSQL &= "(ObjektKlasse, ObjektID, DokID, PlugBC_OPVorhanden) VALUES ("
                sSQL &= gsSQLString(msObjectClass) & ", "
                sSQL &= gsSQLString(msObjectID) & ", "
                sSQL &= CStr(oDoc.lDokID) & ", 0)"
                If goData.oAppData.bExecSQL(sSQL) Then
                    ' ArrayList.Add returns the index it used, so with three documents already
                    ' held the new one gets 3.
                    iIndex = moDocuments.Add(oDoc)
                End If
            End If

        End If
        Return iIndex
    End Function
    '------------------------------------------------------
    Public Function bRemove(ByVal oDoc As clsDocument) As Boolean
        Dim iIndex As Integer = -1
        ' Stays False when oDoc is Nothing, when no held document has its DokID, or when the
        ' chosen mode deletes nothing.
        Dim bDelete As Boolean = False

        If (Not oDoc Is Nothing) Then
            ' Matching is by DokID, so a separate instance that carries the same DokID as a held
            ' document is found too.
            Dim lIndex As Long = mlIndexOf(oDoc)
            If lIndex >= 0 Then
                Dim oChoice As frmRadioSelectDialog
                ' An upper bound of 2 gives three slots, 0 to 2, and their order must match the
                ' modes of the three-argument bRemove.
                Dim asChoices(2) As String
                Dim sCaption As String
                ' A document linked from more than one record gets wording that warns a full
                ' delete removes every link.
                If oDoc.lCountAttached > 1 Then
                    asChoices(0) = AbkapselungExtensions.Translate("Nur den Verweis auf das Dokument löschen")
                    asChoices(1) = AbkapselungExtensions.Translate("Alle Verweise und das das Dokument selbst aus der Datenbank löschen")
                    asChoices(2) = AbkapselungExtensions.Translate("Nicht löschen")
                    sCaption = AbkapselungExtensions.Translate("Auf das Dokument wird mehrfach verwiesen. Es wird empfohlen, nur den Verweis zu löschen. Wenn Sie das Dokument löschen, werden auch alle Verweise gelöscht. Wie möchten Sie vorgehen?")
                Else
                    asChoices(0) = AbkapselungExtensions.Translate("Nur den Verweis auf das Dokument löschen")
                    asChoices(1) = AbkapselungExtensions.Translate("Verweis und Dokument aus der Datenbank löschen")
                    asChoices(2) = AbkapselungExtensions.Translate("Nicht löschen")
                    sCaption = AbkapselungExtensions.Translate("Wenn Sie das Dokument in der Dokumentenbibliothek belassen wollen, können Sie auch nur den Verweis auf das Dokument löschen. Wie möchten Sie vorgehen?")
                End If

                oChoice = New frmRadioSelectDialog(asChoices)
                oChoice.Caption = sCaption
                ' The dialog result is used directly as the mode: 0 removes only this link, 1
                ' removes all links and the document, and any other value deletes nothing.
                bDelete = bRemove(oDoc, oChoice.Execute)
            End If
        End If
        Return bDelete
    End Function
    '------------------------------------------------------
    Public Function bRemove(ByVal oDoc As clsDocument, ByVal iMode As Integer) As Boolean
        ' This two-argument form shows error message boxes. Callers that need a silent delete pass
        ' False as the third argument.
        Return bRemove(oDoc, iMode, True)
    End Function
    '------------------------------------------------------
    Public Function bRemove(ByVal oDoc As clsDocument, ByVal iMode As Integer, ByVal bShowErrors As Boolean) As Boolean
        Dim sSQL As String
        Dim bDeleted As Boolean = False
        Dim lIndex As Long

        ' Modes other than 0 and 1 match no Case, run no SQL and return False.
        Select Case iMode
            ' Mode 0 deletes only this record's link row, so links of other records and the
            ' DAT_Dokumente row remain.
            Case 0 'Nur Verweis löschen: Komplette Konstellation
                sSQL = "DELETE FROM DAT_DokumenteLinks "
                sSQL &= "WHERE ObjektKlasse = " & gsSQLString(msObjectClass) & " "
                sSQL &= "AND ObjektID = " & gsSQLString(msObjectID) & " "
                sSQL &= "AND DokID = " & CStr(oDoc.lDokID)
                ' The list entry is removed only after the delete succeeds, and the result is True
                ' even if no held document has this DokID.
                If goData.oAppData.bExecSQL(sSQL) Then
                    lIndex = mlIndexOf(oDoc)
                    If lIndex >= 0 Then
                        moDocuments.RemoveAt(CInt(lIndex))
                    End If
                    bDeleted = True
                Else
                    If bShowErrors Then
                        MessageBox.Show(AbkapselungExtensions.Translate("Beim Löschen des Verweises ist ein Fehler aufgetreten!"), AbkapselungExtensions.Translate("Dokumentenverweis löschen"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Case 1 'Verweis und Dokument löschen
                sSQL = "DELETE FROM DAT_DokumenteLinks "
                ' All links, including those of other records, are deleted before the document
                ' row. If the document delete then fails, the links are already gone.
                sSQL &= "WHERE DokID = " & CStr(oDoc.lDokID)
                If goData.oAppData.bExecSQL(sSQL) Then
                    ' oDoc.bRemove deletes only the DAT_Dokumente row, because the links were
                    ' already deleted by the statement above.
                    If oDoc.bRemove() Then
                        lIndex = mlIndexOf(oDoc)
                        If lIndex >= 0 Then
                            moDocuments.RemoveAt(CInt(lIndex))
                        End If
                        bDeleted = True
                    Else
                        If bShowErrors Then
                            MessageBox.Show(AbkapselungExtensions.Translate("Beim Löschen des Dokuments ist ein Fehler aufgetreten!"), AbkapselungExtensions.Translate("Dokument löschen"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                Else
                    'Fehlermeldung
                    If bShowErrors Then
                        MessageBox.Show(AbkapselungExtensions.Translate("Beim Löschen des Verweises ist ein Fehler aufgetreten!"), AbkapselungExtensions.Translate("Dokumentenverweis löschen"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
        End Select
        Return bDeleted
    End Function
    '------------------------------------------------------
    Public Function bRemoveAt(ByVal index As Integer) As Boolean
        Dim bDeleted As Boolean = False
        ' An index outside 0 to Count - 1 returns False without showing the dialog.
        If index >= 0 And index < moDocuments.Count Then
            ' This goes through the interactive overload, so the user still chooses the mode.
            bDeleted = bRemove(CType(moDocuments(index), clsDocument))
        End If
        Return bDeleted
    End Function
    '------------------------------------------------------
    Private Sub mReadDocuments()
        Dim sSQL As String = ""
        Dim oTable As DataTable
        Dim oRow As DataRow

        ' Cleared first so that a repeated call does not duplicate entries.
        moDocuments.Clear()

        ' Only the DokID column of the result is used.
        sSQL = "SELECT * FROM DAT_DokumenteLinks "
        sSQL &= "WHERE ObjektKlasse = " & gsSQLString(msObjectClass) & " "
        sSQL &= "AND ObjektID = " & gsSQLString(msObjectID)
        ' A Nothing result leaves the list empty, since it was cleared above.
        oTable = goData.oAppData.oGetQueryData(sSQL)
        If Not oTable Is Nothing Then
            ' Each row builds a clsDocument, whose constructor runs its own DAT_Dokumente query,
            ' so a record with n links costs n + 1 queries.
            For Each oRow In oTable.Rows
                ' A NULL DokID becomes 0, which gives a document whose load finds no row.
                moDocuments.Add(New clsDocument(CLng(Nz(oRow("DokID"), 0))))
            Next
        End If
    End Sub
    '------------------------------------------------------
    Private Function mlIndexOf(ByVal oDoc As clsDocument) As Long
        ' The loop scans the whole list without stopping, so with duplicates the last match wins:
        ' for DokIDs 5, 7, 5 and a document with DokID 5 the result is 2. IndexOf then finds that
        ' exact instance, because clsDocument does not override Equals. Returns -1 when nothing
        ' matches, and oDoc must not be Nothing.
        Dim lIndex As Long = -1

        For Each oCurDoc As clsDocument In moDocuments
            If oCurDoc.lDokID = oDoc.lDokID Then
                lIndex = moDocuments.IndexOf(oCurDoc)
            End If
        Next
        Return lIndex
    End Function
End Class
