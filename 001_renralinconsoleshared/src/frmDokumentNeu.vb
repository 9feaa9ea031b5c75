' A dialog that yields one document record to attach to an object, edits an existing record, or
' picks an archived one, and exposes the outcome through oResult once it closes with OK. The "Neu"
' tab takes the metadata and a file path. The archive tab lists documents not yet linked to the
' given object and is filled from the database the first time it is shown. The library tab lists
' the files of a folder configured in the registry, and a double-click there copies the chosen
' path back to the "Neu" tab. The Closing handler checks the input and builds or loads the
' resulting clsDocument.
Imports renralin.framework
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc
Imports bravovel.globals.[shared].Misc.GlobalMisc

Public Class frmDokumentNeu
    ''' <summary>
    ''' Object class and ID whose existing links are excluded from the archive list; they stay
    ''' Nothing in the edit and parameterless constructors.
    ''' </summary>
    Private msObjectClass As String
    Private msObjektID As String
    ''' <summary>
    ''' The document being edited, or the one built or loaded when the dialog closes with OK.
    ''' </summary>
    Private moDocument As clsDocument

    ''' <summary>
    ''' Initialisiert einen Dialog zum Hinzufügen eines Dokuments.
    ''' </summary>
    ''' <param name="sObjektKlasse">Typ des Objekts, für welches ein Dokument angehängt werden soll.</param>
    ''' <param name="sObjekt">Objekt, für welches ein Dokument angehängt werden soll.</param>
    Public Sub New(ByVal sObjektKlasse As String, ByVal sObjekt As String)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Alle Initialisierungen nach dem Aufruf InitializeComponent() hinzufügen.
        msObjectClass = sObjektKlasse
        msObjektID = sObjekt

        'Statuseigenschaften initialisieren
        moDocument = Nothing

        ' Unlike the other two constructors, this one leaves the archive tab visible and does not
        ' set the caption label.
        Translate(Me)
    End Sub

    Public Sub New(ByVal oDoc As clsDocument)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Alle Initialisierungen nach dem Aufruf InitializeComponent() hinzufügen.
        msObjectClass = Nothing
        msObjektID = Nothing

        'Statuseigenschaften initialisieren
        moDocument = oDoc

        ' Fills the form from the given document so that saving on OK updates this same instance.
        If oDoc IsNot Nothing Then
            txtTitel.Text = moDocument.sTitel
            txtDokNr.Text = moDocument.sDokNr
            txtVersion.Text = moDocument.sVersion
            txtRevision.Text = moDocument.sRevision
            txtAutor.Text = moDocument.sAutor
            ' Nz turns a missing date into DBNull so that the calendar control shows an empty
            ' value.
            uccGueltigAb.Value = Nz(moDocument.dtGueltigAb, DBNull.Value)
            uccErstelltAm.Value = Nz(moDocument.dtErstelltAm, DBNull.Value)
            txtDatei.Text = IO.Path.Combine(moDocument.sDateiPfad, moDocument.sDateiName)
            ' The file box is disabled while editing, so its button cannot be used to browse for a
            ' different file.
            txtDatei.Enabled = False
            txtBeschreibung.Text = moDocument.sBeschreibung
            chkVorlage.Checked = moDocument.bIstVorlage
        Else
            Me.Close()
        End If

        lblDialogCaption.Text = Translate("Bitte geben Sie die benötigten Informationen ein.")
        ' Hiding the archive tab leaves only the "Neu" and library tabs available for an edit.
        utcDokumentNeu.Tabs("Archiv").Visible = False

        Translate(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Alle Initialisierungen nach dem Aufruf InitializeComponent() hinzufügen.
        msObjectClass = Nothing
        msObjektID = Nothing

        'Statuseigenschaften initialisieren
        moDocument = Nothing

        lblDialogCaption.Text = Translate("Bitte geben Sie die benötigten Informationen ein.")
        utcDokumentNeu.Tabs("Archiv").Visible = False
        Translate(Me)
    End Sub

    ''' <summary>
    ''' Gibt das ausgewählte Dokument zurück.
    ''' </summary>
    ''' <value>Ein Objekt vom Typ clsDocument mit den eigegeben Daten.</value>
    ''' <returns>Ein Objekt vom Typ clsDokument</returns>
    Public ReadOnly Property oResult() As clsDocument
        Get
            ' Stays Nothing in add mode until the dialog closes with OK and the input passes the
            ' checks.
            Return moDocument
        End Get
    End Property

    Private Sub frmDokumentNeu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Fills the archive grid with one row per query row whose document is valid and passes the
    ''' user filter, and shows a progress bar while loading.
    ''' </summary>
    Private Sub mEinlesenDaten()
        Dim sSQL As String
        Dim oDat As bravovel.globals.[shared].Database.clsDatabaseConnection
        Dim oTable As DataTable
        Dim oRow As DataRow
        Dim oDoc As clsDocument
        Dim iCount As Integer

        Dim sKundenname As String = ""
        Dim sLIeferantenname As String = ""
        Dim _userFilter As String = gsGetUserFilter(goUserData.UserID)
        sSQL = "SELECT D.DokID "
        ' The address and client columns, and their joins, are only needed when a user filter
        ' applies.
        If _userFilter <> "" Then
            ' An ObjektID containing '_' is split at its first underscore. For example, "1_4711"
            ' gives client "1" and address "4711". Otherwise both values come from the contact row
            ' whose KontaktID matches the ObjektID.
            sSQL &= " ,case when charindex('_',dl.ObjektID)> 0 then RIGHT(dl.ObjektID,LEN(dl.ObjektID)-charindex('_',dl.ObjektID)) else dk.Adresse end  as Adresse "
            sSQL &= " ,case when charindex('_',dl.ObjektID)> 0 then LEFT(dl.ObjektID,charindex('_',dl.ObjektID)-1) else dk.Mandant end   as Mandant "
        End If
        sSQL &= " FROM DAT_Dokumente D "
        If _userFilter <> "" Then
            sSQL &= " left join DAT_DokumenteLinks dl on dl.DokID=D.DokID "
            sSQL &= " left join DAT_Kontakte dk on dl.ObjektKlasse ='clsKontakteintrag' and convert(varchar,dk.KontaktID) = dl.ObjektID "
        End If
        ' Excludes every document that already has a link to this object class and ID.
        sSQL &= " WHERE NOT EXISTS ("
        sSQL &= "SELECT L.DokID FROM DAT_DokumenteLinks L "
        sSQL &= "WHERE L.ObjektKlasse = " & gsSQLString(msObjectClass) & " "
        sSQL &= "AND L.ObjektID = " & gsSQLString(msObjektID) & " "
        sSQL &= "AND L.DokID = D.DokID)"
        sSQL &= "ORDER BY D.Titel"

        'GridControl aktualisieren
        ugDokumente.BeginUpdate()

        Cursor = Cursors.WaitCursor
        lblReadArchive.Visible = True
        upbReadArchive.Visible = True

        ' Clears the grid data first so that a reload does not add the same rows twice.
        udsDokumente.Rows.Clear()

        oTable = goData.oAppData.oGetQueryData(sSQL)

        iCount = 1

        If Not oTable Is Nothing Then
            For Each oRow In oTable.Rows
                'Dokumentenobjekt erstellen
                If _userFilter IsNot Nothing Then
                    If _userFilter <> "" Then
                        ' Rows without both client and address are skipped. The rest are kept only
                        ' if the address lookup, restricted by the user filter, returns at least
                        ' one row; a Nothing result also keeps the row.
                        If oRow("Adresse").ToString = "" Or oRow("Mandant").ToString = "" Then
                            Continue For
                        End If
                        Dim sDokSql = " select A.Mandant,A.Adresse, K.Mandant , K.Kto from KHKAdressen A "
                        sDokSql &= " left join KHKKontokorrent K on K.Mandant=A.Mandant and K.Adresse=A.Adresse"
                        sDokSql &= String.Format(" where A.Mandant={0} and A.Adresse={1} and {2}", gsSQLString(oRow("Mandant").ToString), gsSQLString(oRow("Adresse").ToString), _userFilter)
                        Dim odtDokSqlResult = goData.oOLData.oGetQueryData(sDokSql)
                        If odtDokSqlResult IsNot Nothing Then
                            If odtDokSqlResult.Rows.Count = 0 Then
                                Continue For
                            End If
                        End If
                    End If

                End If
                ' The clsDocument constructor is given only the DokID, so the title, path and
                ' valid flag that mInsertDocument reads come from inside that class.
                oDoc = New clsDocument(CLng(oRow("DokID")))
                'In Datengrid schreiben
                mInsertDocument(oDoc)

                ' The percentage uses the number of rows kept so far against the total row count.
                ' For example, the third kept row out of four gives 75. Skipped rows do not
                ' advance the counter.
                upbReadArchive.Value = CInt((iCount / oTable.Rows.Count) * 100)
                iCount += 1
                upbReadArchive.Refresh()
                ' DoEvents lets the progress bar repaint while the loop runs on the UI thread.
                Application.DoEvents()
            Next
        End If

        lblReadArchive.Visible = False
        upbReadArchive.Visible = False

        Cursor = Cursors.Default


        ugDokumente.EndUpdate()
    End Sub

    Private Sub LoadLibraryDataToDatasource()


        ' An empty value means that no library folder is configured.
        Dim sPath As String = gsGetRegistry("System", "DocumentPath", "LibraryDocument", "Path", "")
        If sPath = "" Then
            MessageBox.Show("Es wurden keine Dokumentenpfade hinterlegt an denen gesucht werden soll.", "Fehlende Pfade", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim di As New IO.DirectoryInfo(sPath)
        ' Only files directly in the folder are listed. A missing folder would make
        ' DirectoryInfo.GetFiles throw, so it is reported instead.
        If Not di.Exists Then
            MessageBox.Show("Der hinterlegte Dokumentenpfad existiert nicht.", "Fehlende Pfade", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim aryFi As IO.FileInfo() = di.GetFiles()
        Dim fileDatasource = GetFileData(aryFi.ToList())
        ' The library grid is rebuilt from the folder each time the tab is selected.
        Me.LibraryDocumentBindingSource.DataSource = fileDatasource

    End Sub
    ''' <summary>
    ''' Maps each file to its name, its full path and its size in bytes as a string, keeping the
    ''' order of the input.
    ''' </summary>
    Private Function GetFileData(ByVal files As List(Of IO.FileInfo)) As List(Of LibraryDocument)
        Dim datasource = New List(Of LibraryDocument)
        For Each item As IO.FileInfo In files
            Dim content As New LibraryDocument() With
                   {
                    .name = item.Name,
                    .path = item.FullName,
                    .size = item.Length.ToString()
                   }
            datasource.Add(content)
        Next
        Return datasource
    End Function


    ''' <summary>
    ''' Adds one grid row for a valid document. Documents not flagged as valid are silently left
    ''' out.
    ''' </summary>
    Private Sub mInsertDocument(ByVal oDocument As clsDocument)
        'nur gültige Dokumente anzeigen!
        If Not oDocument.bValid Then Exit Sub
        Dim sFileName As String
        Dim oRow As Infragistics.Win.UltraWinDataSource.UltraDataRow

        'Dokumentname zusammensetzen
        sFileName = IO.Path.Combine(oDocument.sDateiPfad, oDocument.sDateiName)

        'Zeile einfügen
        oRow = udsDokumente.Rows.Add()

        oRow("DokID") = oDocument.lDokID
        oRow("Titel") = oDocument.sTitel
        oRow("Version") = oDocument.sVersion
        oRow("Revision") = oDocument.sRevision
        oRow("Autor") = oDocument.sAutor
        oRow("DateiName") = sFileName
        ' The icon is taken from a temporary file with the same extension, so the document file
        ' itself does not have to exist. Using disposes the icon after it has been copied into a
        ' bitmap.
        Using oIcon As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(gsGetTempFileByExtension(IO.Path.GetExtension(sFileName)))
            oRow("Icon") = oIcon.ToBitmap()
        End Using
    End Sub

    Private Sub txtDatei_EditorButtonClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinEditors.EditorButtonEventArgs) Handles txtDatei.EditorButtonClick
        If OpenFileDialog.ShowDialog() = DialogResult.OK Then
            txtDatei.Text = OpenFileDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' The "Neu" tab needs a title that is not blank and a file that exists. Any other selected tab
    ''' is checked against the selection in the archive grid.
    ''' </summary>
    Private Function mbCheckData() As Boolean
        Dim bResult As Boolean = False

        If utcDokumentNeu.SelectedTab.TabPage Is pagNeuesDokument Then
            ' A plain And evaluates both conditions, so the file check runs even when the title is
            ' blank.
            bResult = Trim(txtTitel.Text) <> "" And IO.File.Exists(txtDatei.Text)
        Else
            bResult = ugDokumente.Selected IsNot Nothing AndAlso ugDokumente.Selected.Rows.Count > 0
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Only an OK result is checked. Invalid input cancels the close and shows a message, and every
    ''' other result closes without building a result.
    ''' </summary>
    Private Sub frmDokumentNeu_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim sError As String = ""

        If DialogResult = DialogResult.OK Then
            If Not mbCheckData() Then
                e.Cancel = True
                If utcDokumentNeu.SelectedTab.TabPage Is pagNeuesDokument Then
                    If Trim(txtTitel.Text) = "" Then
                        sError = "Sie müssen für das neue Dokument einen Titel angeben!"
                    End If
                    If Not IO.File.Exists(txtDatei.Text) Then
                        If sError = "" Then
                            sError = "Die gwählte Datei ist nicht verfügbar!"
                        Else
                            ' When both the title and the file fail, the two messages are joined
                            ' into a numbered list.
                            sError = "Folgende Fehler sind aufgetreten:" + vbCr + "1. " + sError + vbCr
                            sError += "2. Die gwählte Datei ist nicht verfügbar!"
                        End If
                    End If
                Else
                    sError = "Bitte wählen Sie ein Dokument!"
                End If

                MessageBox.Show(sError, "Dokument anhängen", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                If DialogResult = DialogResult.OK Then
                    If utcDokumentNeu.SelectedTab.TabPage Is pagNeuesDokument Then
                        ' The edit case keeps the document passed to the constructor, so it is
                        ' saved in place.
                        If moDocument Is Nothing Then moDocument = New clsDocument
                        moDocument.sTitel = txtTitel.Text
                        moDocument.sBeschreibung = txtBeschreibung.Text
                        moDocument.sDokNr = txtDokNr.Text
                        moDocument.sVersion = txtVersion.Text
                        moDocument.sRevision = txtRevision.Text
                        moDocument.sAutor = txtAutor.Text
                        ' An empty calendar value becomes Nothing in the document.
                        moDocument.dtGueltigAb = Nz(uccGueltigAb.Value, Nothing)
                        moDocument.dtErstelltAm = Nz(uccErstelltAm.Value, Nothing)
                        ' The full path is split back into the directory and file name that the
                        ' constructor had combined.
                        moDocument.sDateiPfad = IO.Path.GetDirectoryName(txtDatei.Text)
                        moDocument.sDateiName = IO.Path.GetFileName(txtDatei.Text)
                        moDocument.bIstVorlage = chkVorlage.Checked
                    Else
                        ' Loads the archive document by the DokID of the first selected row,
                        ' replacing any earlier moDocument.
                        If ugDokumente.Selected.Rows.Count >= 1 Then moDocument = New clsDocument(CLng(ugDokumente.Selected.Rows(0).Cells("DokID").Value))
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub utcDokumentNeu_SelectedTabChanged(sender As Object, e As Infragistics.Win.UltraWinTabControl.SelectedTabChangedEventArgs) Handles utcDokumentNeu.SelectedTabChanged
        ' The archive grid is only queried while it is empty, so returning to that tab keeps the
        ' earlier result.
        If e.Tab.Key = pagLinkDokument.Tab.Key And udsDokumente.Rows.Count = 0 Then
            mEinlesenDaten()
        ElseIf e.Tab.Key = "Library" Then
            LoadLibraryDataToDatasource()
        End If
    End Sub

    Private Sub ugBibliothek_DoubleClick(sender As Object, e As EventArgs) Handles ugBibliothek.DoubleClick
        If ugBibliothek.Selected Is Nothing OrElse ugBibliothek.Selected.Rows.Count = 0 Then
            MessageBox.Show("Es wurde nichts ausgewählt", "Fehler beim auswählen", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Reads the full path that GetFileData stored in the "path" column.
        Dim selectPfad As String = CType(ugBibliothek.Selected.Rows(0).Cells("path").Value(), String)
        If selectPfad Is Nothing OrElse selectPfad = "" Then
            MessageBox.Show("Es wurde nichts ausgewählt", "Fehler beim auswählen", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        txtDatei.Text = selectPfad

        ' Moves the user to the "Neu" tab so the copied path can be completed with metadata.
        ChangeTabFocus()
    End Sub

    Private Sub ChangeTabFocus()

        ' Setting both the active and the selected tab makes the "Neu" tab current and visible.
        utcDokumentNeu.ActiveTab = utcDokumentNeu.Tabs("Neu")

        utcDokumentNeu.SelectedTab = utcDokumentNeu.Tabs("Neu")
    End Sub
End Class
