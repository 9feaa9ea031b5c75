' Shows the documents linked to an object class in a grid, either for one object ID or for the
' whole class with an optional joined object table, and lets the user open, save, print, edit,
' add, unlink and export them. Each constructor loads the extension-to-editor map before calling a
' ReSet overload, because ReSet fills the grid and every inserted row looks up its editor in that
' map. The ReSet overloads set miMode and the object fields, which mEinlesenDaten reads to build
' its query. mEinlesenDaten then passes each found document to mInsertDocument, which writes one
' grid row. Editing goes through a document application whose DocumentClosed event starts a thread
' that waits until the edited file can be read and then stores it back.
Imports Infragistics
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Imports Microsoft.Win32
Imports System.Threading
Imports renralin.framework
Imports bravovel.globals.[shared].Misc
Imports bravovel.globals.win.Misc
Imports GlobalMisc = bravovel.globals.[shared].Misc.GlobalMisc

Public Class frmDokumente
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Object class used as the ObjektKlasse filter in every query mode and passed on when
    ''' documents are added or unlinked.
    ''' </summary>
    Private msObjectClass As String
    ''' <summary>
    ''' Object table, its ID field and its text field are used only in mode 2, to join the table and
    ''' show its text in the Objekt column.
    ''' </summary>
    Private msObjectTable As String
    Private msObjectIDField As String
    Private msObjectTextField As String
    ''' <summary>
    ''' Extra condition for mode 2, appended to the WHERE clause as written, so it may only use the
    ''' aliases L, D and O of that query.
    ''' </summary>
    Private msObjectClause As String
    ''' <summary>
    ''' Object ID kept as text because it is compared with the link table's ObjektID as a quoted
    ''' string; an empty value means there is no single object, and adding is then disabled.
    ''' </summary>
    Private msObjectID As String

    ''' <summary>
    ''' Query mode: 1 and 3 list one object's documents, 2 lists the whole class, and 0
    ''' (parameter-string overload only) loads nothing.
    ''' </summary>
    Private miMode As Integer
    Private moObjectData As bravovel.globals.[shared].Database.clsDatabaseConnection


    Friend WithEvents mniDokumentVerweisBearbeiten As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Maps a file extension, as stored in the registry table, to the name of the document
    ''' application that edits it; filled once per form.
    ''' </summary>
    Private moEditorenListe As Hashtable

    ''' <summary>
    ''' Lists the documents of one object identified by a numeric ID.
    ''' </summary>
    Public Sub New(ByVal sObjektKlasse As String, ByVal lObjektID As Long)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        moEditorenListe = New Hashtable
        ' Must run before ReSet, because ReSet already fills the grid and each row reads its
        ' editor from this map.
        mEinlesenDokumentEditoren()
        ReSet(sObjektKlasse, lObjektID)

        AbkapselungExtensions.Translate(Me)
    End Sub

    ''' <summary>
    ''' Lists the documents of a whole object class, optionally joined with an object table to show
    ''' each link's object text.
    ''' </summary>
    Public Sub New(ByVal sObjektKlasse As String, Optional ByVal sObjektTabelle As String = "", Optional ByVal sObjektIDFeld As String = "", Optional ByVal sObjektTextField As String = "", Optional ByVal sObjektClause As String = "")
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        moEditorenListe = New Hashtable
        mEinlesenDokumentEditoren()
        ReSet(sObjektKlasse, sObjektTabelle, sObjektIDFeld, sObjektTextField, sObjektClause)

        AbkapselungExtensions.Translate(Me)
    End Sub

    ''' <summary>
    ''' Takes the mode and its values from a parameter string instead of separate arguments.
    ''' </summary>
    Public Sub New(ByVal sObjektKlasse As String, ByVal oData As bravovel.globals.[shared].Database.clsDatabaseConnection, ByVal sParamStr As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        moEditorenListe = New Hashtable
        mEinlesenDokumentEditoren()
        ReSet(sObjektKlasse, oData, sParamStr)

        AbkapselungExtensions.Translate(Me)
    End Sub

#Region " Members "

    ''' <summary>
    ''' Builds the query for the current mode, clears the grid data source and adds one row per
    ''' returned DokID. Example for mode 1 with class C and ID 42: links whose ObjektKlasse is the
    ''' quoted C and whose ObjektID is the quoted 42, sorted by title. Modes 1 and 3 produce the
    ''' same SQL and differ only in how ReSet obtained the ID.
    ''' </summary>
    Private Sub mEinlesenDaten()
        Dim sSQL As String = ""

        Select Case miMode
            Case 1  '-- Einlesen für ObjektKlasse und ObjektID
                sSQL = "SELECT D.DokID FROM DAT_DokumenteLinks L "
                sSQL = sSQL & "INNER JOIN DAT_Dokumente D ON D.DokID = L.DokID "
                sSQL = sSQL & "WHERE L.ObjektKlasse = " & bravovel.globals.[shared].Database.gsSQLString(msObjectClass) & " "
                sSQL = sSQL & "AND L.ObjektID = " & bravovel.globals.[shared].Database.gsSQLString(msObjectID) & " "
                sSQL = sSQL & "ORDER BY D.Titel"

            Case 2 '-- Einlesen für ObjektKlasse, ObjektID und Objekttext
                ' The object text is selected only with the object table joined below.
                sSQL = "SELECT D.DokID" & If(msObjectTable <> "", ", O." & msObjectTextField, "") & " FROM DAT_DokumenteLinks L "
                sSQL = sSQL & "INNER JOIN DAT_Dokumente D ON D.DokID = L.DokID "
                If msObjectTable <> "" Then
                    ' The joined table's ID is converted to varchar(200) because the link's
                    ' ObjektID is matched as text, as in the other modes.
                    sSQL = sSQL & "INNER JOIN " & msObjectTable & " O ON "
                    sSQL = sSQL & "L.ObjektID = Convert(varchar(200), O." & msObjectIDField & ") "
                End If

                sSQL = sSQL & "WHERE L.ObjektKlasse = " & bravovel.globals.[shared].Database.gsSQLString(msObjectClass) & " "
                ' When no clause is given, mode 2 returns every link of the class.
                If msObjectClause <> "" Then sSQL = sSQL & "AND " & msObjectClause & " "
                sSQL = sSQL & "ORDER BY D.Titel"

            Case 3
                sSQL = "SELECT D.DokID FROM DAT_DokumenteLinks L "
                sSQL = sSQL & "INNER JOIN DAT_Dokumente D ON D.DokID = L.DokID "
                sSQL = sSQL & "WHERE L.ObjektKlasse = " & bravovel.globals.[shared].Database.gsSQLString(msObjectClass) & " "
                sSQL = sSQL & "AND L.ObjektID = " & bravovel.globals.[shared].Database.gsSQLString(msObjectID) & " "
                sSQL = sSQL & "ORDER BY D.Titel"
        End Select

        ' Cleared before querying so that a refresh replaces the rows instead of adding
        ' duplicates; if the query returns Nothing the grid stays empty.
        udsDokumente.Rows.Clear()

        Dim oDT As DataTable = goData.oAppData.oGetQueryData(sSQL)
        If Not oDT Is Nothing Then
            For Each oDR As DataRow In oDT.Rows
                ' The query returns only the ID and possibly the object text; all other row values
                ' come from the document object loaded by that ID.
                Dim oDocument As New clsDocument(CLng(oDR("DokID")))

                ' Only mode 2 with an object table selects the object text column, so reading it
                ' otherwise would fail.
                If miMode = 2 AndAlso msObjectTable <> "" Then
                    mInsertDocument(oDocument, oDR(msObjectTextField).ToString)
                Else
                    mInsertDocument(oDocument)
                End If
            Next
        End If
        ' Shows the same ascending title order that the SQL ORDER BY produced.
        ugDokumente.DisplayLayout.Bands(0).Columns("Titel").SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Ascending
    End Sub

    ''' <summary>
    ''' Used wherever no object text exists, which leaves the Objekt cell empty.
    ''' </summary>
    Private Sub mInsertDocument(ByVal oDocument As clsDocument)
        mInsertDocument(oDocument, "")
    End Sub

    ''' <summary>
    ''' Adds a grid row only for a valid document and fills it with its metadata, its editor, a file
    ''' type label and a 16x16 icon, both taken from the Windows registry. An exception at any step
    ''' is caught without a message, and a row that was already added keeps the columns filled up to
    ''' that point.
    ''' </summary>
    Private Sub mInsertDocument(ByVal oDocument As clsDocument, ByVal sObject As String)

        Try
            If oDocument.bValid Then
                Dim oDR As UltraDataRow = udsDokumente.Rows.Add

                oDR("DokID") = oDocument.lDokID
                oDR("Titel") = oDocument.sTitel
                oDR("Version") = oDocument.sVersion
                oDR("Revision") = oDocument.sRevision
                oDR("Autor") = oDocument.sAutor
                ' The Objekt column exists only for mode 2; the mode 1 and mode 2 ReSet overloads
                ' hide it when it is not used.
                If miMode = 2 Then oDR("Objekt") = sObject
                ' A missing date leaves the cell empty; otherwise the short date format of the
                ' current culture is stored.
                If oDocument.dtGueltigAb Is Nothing Then
                    oDR("GueltigAb") = Nothing
                Else
                    oDR("GueltigAb") = CDate(oDocument.dtGueltigAb).ToShortDateString
                End If
                If oDocument.dtErstelltAm Is Nothing Then
                    oDR("ErstelltAm") = Nothing
                Else
                    oDR("ErstelltAm") = CDate(oDocument.dtErstelltAm).ToShortDateString
                End If
                oDR("DateiName") = oDocument.sDateiName
                oDR("DateiPfad") = oDocument.sDateiPfad
                ' The key includes the leading dot, for example ".docx", and the Hashtable
                ' compares it case-sensitively, so ".DOCX" finds no editor.
                If moEditorenListe.Contains(System.IO.Path.GetExtension(oDocument.sDateiName)) Then
                    oDR("Editor") = moEditorenListe(System.IO.Path.GetExtension(oDocument.sDateiName))
                Else
                    ' An empty Editor cell later disables the Bearbeiten menu item for this row.
                    oDR("Editor") = DBNull.Value


                End If
                '---- Dateityp aus Registry
                '---- Icon auslesen
                Dim sExtension As String = System.IO.Path.GetExtension(oDocument.sDateiName)
                ' Default label when the registry has no description, for example ".pdf" gives
                ' "PDF-Datei"; a file name without an extension makes Substring throw, which ends
                ' the insert.
                Dim sFileType As String = UCase(sExtension.Substring(1)) & "-Datei"
                Dim sIcon As String = ""

                ' Registry lookup: the default value of the extension key under HKEY_CLASSES_ROOT
                ' gives the class name, that class key's default value gives the type description,
                ' and its DefaultIcon value, or else its Shell\Open\Command value, gives the icon
                ' source.
                Dim oRoot As RegistryKey = Registry.ClassesRoot
                Dim oSub As RegistryKey = oRoot.OpenSubKey(sExtension)
                Dim oClassKey As RegistryKey
                Dim oValue As Object
                If Not GlobalMisc.IsNull(oSub) Then
                    oValue = oSub.GetValue("")
                    If Not GlobalMisc.IsNull(oValue) Then
                        oClassKey = oRoot.OpenSubKey(oValue.ToString)
                        If Not GlobalMisc.IsNull(oClassKey) Then
                            oValue = oClassKey.GetValue("")
                            If Not GlobalMisc.IsNull(oValue) Then sFileType = oValue.ToString
                            Dim oSubKey As RegistryKey = oClassKey.OpenSubKey("DefaultIcon")
                            If Not GlobalMisc.IsNull(oSubKey) Then
                                oValue = oSubKey.GetValue("")
                                ' Quotes are removed so that the path can be split from a trailing
                                ' icon index.
                                If Not GlobalMisc.IsNull(oValue) Then sIcon = oValue.ToString.Replace("""", "")
                                oSubKey.Close()
                            Else
                                oSubKey = oClassKey.OpenSubKey("Shell\Open\Command")
                                If Not GlobalMisc.IsNull(oSubKey) Then
                                    oValue = oSubKey.GetValue("")
                                    If Not GlobalMisc.IsNull(oValue) Then
                                        sIcon = oValue.ToString.Replace("""", "")
                                        ' The %1 file placeholder is removed so that only the
                                        ' program path remains.
                                        sIcon = sIcon.Replace("%1", "")
                                    End If
                                    oSubKey.Close()
                                End If
                                oClassKey.Close()
                            End If
                        End If
                    End If
                    oSub.Close()
                End If

                oDR("Typ") = sFileType

                '---- Icon rauslesen
                Dim sIconPath As String = ""
                Dim iIconIdx As Integer = 0
                Dim hIcon As IntPtr = IntPtr.Zero
                ' An icon source of the form "path,index" is split at the last comma, for example
                ' "C:\App\app.exe,2" gives path "C:\App\app.exe" and index 2; a non-numeric index
                ' makes Integer.Parse throw.
                If sIcon <> "" Then
                    If sIcon.Contains(",") Then
                        sIconPath = sIcon.Substring(0, sIcon.LastIndexOf(","c)).Trim
                        iIconIdx = Integer.Parse(sIcon.Substring(sIcon.LastIndexOf(","c) + 1))
                    Else
                        sIconPath = sIcon.Trim
                    End If
                    ' A negative index is replaced by 0, so the first icon of the file is used.
                    If iIconIdx < 0 Then iIconIdx = 0

                    ' ExtractIcon returns a zero handle when the file has no icon at that index.
                    hIcon = mdlGlobalWindowsSystem.ExtractIcon(Me.Handle.ToInt32, sIconPath, iIconIdx)
                End If

                ' Falls back to the first icon of shell32.dll, so most rows still get an image.
                If hIcon = IntPtr.Zero Then hIcon = mdlGlobalWindowsSystem.ExtractIcon(Me.Handle.ToInt32, "shell32.dll", 0)

                If hIcon <> IntPtr.Zero Then
                    Dim oImage As Bitmap = Bitmap.FromHicon(hIcon)

                    ' The icon is drawn into a fresh 16x16 bitmap that is stored in the row.
                    oDR("Icon") = New Bitmap(16, 16)
                    Dim oGraph As Graphics = Drawing.Graphics.FromImage(oDR("Icon"))

                    oGraph.DrawImage(oImage, 0, 0, 17, 17)

                    ' The handle from ExtractIcon has to be released with DestroyIcon once the
                    ' bitmap has been drawn.
                    mdlGlobalWindowsSystem.DestroyIcon(hIcon)
                End If


                oDocument = Nothing
            End If

        Catch
        End Try
    End Sub

#End Region

#Region " Functions and Subs "

    ''' <summary>
    ''' Public entry point that follows the button state, so callers cannot add a document while no
    ''' object ID is set.
    ''' </summary>
    Public Sub AddDocument()
        If cmdAddDoc.Enabled Then mAddDocument()
    End Sub

    ''' <summary>
    ''' Mode 1: clears the table fields, hides the Objekt column and loads the object's documents.
    ''' Adding is enabled only for positive IDs, so ID 0 shows the links stored under "0" but does
    ''' not allow new ones.
    ''' </summary>
    Public Sub ReSet(ByVal sObjektKlasse As String, ByVal lObjektID As Long)

        '---- Felder rücksetzen
        msObjectClass = sObjektKlasse
        msObjectTable = ""
        msObjectTextField = ""
        msObjectIDField = ""
        msObjectClause = ""
        '---- Objekt
        ugDokumente.DisplayLayout.Bands(0).Columns("Objekt").Hidden = True

        msObjectClass = sObjektKlasse
        msObjectID = CStr(lObjektID)
        moObjectData = goData.oAppData
        miMode = 1

        mEinlesenDaten()
        cmdAddDoc.Enabled = (lObjektID > 0L)
    End Sub


    ''' <summary>
    ''' Mode 2: lists the whole class; adding is always disabled because no single object ID exists.
    ''' </summary>
    Public Sub ReSet(ByVal sObjektKlasse As String, Optional ByVal sObjektTabelle As String = "", Optional ByVal sObjektIDFeld As String = "", Optional ByVal sObjektTextField As String = "", Optional ByVal sObjektClause As String = "")
        msObjectClass = sObjektKlasse
        msObjectTable = sObjektTabelle
        msObjectTextField = sObjektTextField
        msObjectIDField = sObjektIDFeld
        msObjectClause = sObjektClause

        If msObjectIDField = "" Or msObjectTextField = "" Then msObjectTable = ""

        msObjectID = ""
        moObjectData = goData.oAppData
        miMode = 2

        mEinlesenDaten()
        ugDokumente.DisplayLayout.Bands(0).Columns("Objekt").Hidden = (msObjectTable = "")
        cmdAddDoc.Enabled = False

    End Sub

    Public Sub ReSet(ByVal sObjektKlasse As String, ByVal oData As bravovel.globals.[shared].Database.clsDatabaseConnection, ByVal sParamStr As String)
        ' Values are read as key:=value pairs separated by semicolons, for example
        ' "Mode:=1;ObjectID:=42".
        miMode = CInt(GlobalMisc.Nz(GlobalMisc.gsParamStr("Mode", sParamStr, ":=", ";"c, ""), 0))
        msObjectClass = sObjektKlasse
        moObjectData = goData.oAppData

        Select Case miMode
            ' Mode 0 clears the fields and runs no query, so the grid is not reloaded.
            Case 0
                msObjectID = ""
                msObjectTable = ""
                msObjectIDField = ""
                msObjectTextField = ""
                msObjectClause = ""

            Case 1
                msObjectID = GlobalMisc.gsParamStr("ObjectID", sParamStr, ":=", ";"c, "")
                msObjectTable = ""
                msObjectIDField = ""
                msObjectTextField = ""
                msObjectClause = ""

                ' Only a plain integer is kept: "42" stays, while "042" or "4.2" do not equal
                ' their CLng text and are cleared, which also disables adding.
                If Not IsNumeric(msObjectID) OrElse CStr(CLng(msObjectID)) <> msObjectID Then msObjectID = ""

            Case 2
                msObjectID = ""
                msObjectTable = GlobalMisc.gsParamStr("ObjectTable", sParamStr, ":=", ";"c, "")
                msObjectIDField = GlobalMisc.gsParamStr("ObjectIDField", sParamStr, ":=", ";"c, "")
                msObjectTextField = GlobalMisc.gsParamStr("ObjectTextField", sParamStr, ":=", ";"c, "")
                msObjectClause = GlobalMisc.gsParamStr("ObjectClause", sParamStr, ":=", ";"c, "")

            ' Mode 3 keeps the ID as given, without the numeric check of mode 1, so non-numeric
            ' IDs can be used.
            Case 3
                msObjectID = GlobalMisc.gsParamStr("ObjectID", sParamStr, ":=", ";"c, "")
                msObjectTable = ""
                msObjectIDField = ""
                msObjectTextField = ""
                msObjectClause = ""
        End Select
        ' Other mode values leave the grid as it is.
        If miMode >= 1 And miMode <= 3 Then mEinlesenDaten()
        ' Adding is possible only when the chosen mode produced an object ID.
        cmdAddDoc.Enabled = (msObjectID <> "")
    End Sub

    ''' <summary>
    ''' Adding needs both a class and an ID; delete is switched off here and is enabled again by the
    ''' next selection change.
    ''' </summary>
    Public Sub EnableButtons(ByVal bEnable As Boolean)
        cmdAddDoc.Enabled = (bEnable And (msObjectClass <> "" And msObjectID <> ""))
        cmdDelDoc.Enabled = False
    End Sub

    Private Sub ugDokumente_DoubleClickRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.DoubleClickRowEventArgs) Handles ugDokumente.DoubleClickRow
        mOpenDocument()
    End Sub

    ''' <summary>
    ''' On a right-click, sets up the context menu for the point under the cursor. The Excel items
    ''' need at least one row. The row items need a row under the cursor, which is selected first so
    ''' that the menu actions work on it.
    ''' </summary>
    Private Sub ugDokumente_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ugDokumente.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim oPoint As New Point(e.X, e.Y)
            Dim oUIElement As UIElement = ugDokumente.DisplayLayout.UIElement.ElementFromPoint(oPoint)

            If oUIElement Is Nothing Then
                Return
            End If

            mniOpenExcel.Enabled = (ugDokumente.Rows.Count > 0)
            mniExportExcel.Enabled = (ugDokumente.Rows.Count > 0)
            mniPrintExcel.Enabled = (ugDokumente.Rows.Count > 0)

            Dim oRow As UltraGridRow = oUIElement.GetContext(GetType(UltraGridRow))

            If Not oRow Is Nothing Then
                ugDokumente.Selected.Rows.Clear()
                oRow.Selected = True
                mniDokumentSpeichernUnter.Enabled = True
                mniDokumentLoeschen.Enabled = True
                mniDokumentVerweisBearbeiten.Enabled = True
                ' ListIndex maps the grid row back to its data source row, whose Editor cell
                ' decides whether editing is offered.
                mniDokumentBearbeiten.Enabled = (udsDokumente.Rows.Item(oRow.ListIndex).Item("Editor").ToString <> "")
                mniDokumentHinzufuegen.Enabled = cmdAddDoc.Enabled
                mniDokumentOeffnen.Enabled = True
                mniDokumentDrucken.Enabled = True
                mniDokumenteAktualisieren.Enabled = True
            Else
                mniDokumentSpeichernUnter.Enabled = False
                mniDokumentLoeschen.Enabled = False
                mniDokumentHinzufuegen.Enabled = cmdAddDoc.Enabled
                mniDokumentVerweisBearbeiten.Enabled = False
                mniDokumentBearbeiten.Enabled = False
                mniDokumentOeffnen.Enabled = False
                mniDokumentDrucken.Enabled = False
                mniDokumenteAktualisieren.Enabled = True
            End If

            mnuDokumente.Show(ugDokumente, oPoint)
        End If
    End Sub

    ''' <summary>
    ''' Unlinks the first selected document from this object and removes its grid row only when
    ''' unlinking succeeded.
    ''' </summary>
    Private Sub mniAttachmentDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If ugDokumente.Selected.Rows.Count > 0 Then
            Dim oDoc As New clsDocument(CLng(ugDokumente.Selected.Rows(0).Cells("DokID").Value))
            Dim oAttachedDocs As New clsAttachedDocuments(msObjectClass, msObjectID)
            If oAttachedDocs.bRemove(oDoc) Then mDelete(oDoc)
        End If
    End Sub

    Private Sub ugDokumente_AfterSelectChange(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.AfterSelectChangeEventArgs) Handles ugDokumente.AfterSelectChange
        ' Delete requires a selection and is disabled whenever the application database contains a
        ' table named KHKMandanten.
        cmdDelDoc.Enabled = (ugDokumente.Selected.Rows.Count > 0) And goData.oAppData.bExistsTable("KHKMandanten") = False
    End Sub

    Private Sub cmdAddDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddDoc.Click
        mAddDocument()
    End Sub

    Private Sub cmdDelDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelDoc.Click
        mDelDocument()
    End Sub

    ''' <summary>
    ''' After the user confirms, deletes every link of the document and then the document itself.
    ''' The message warns about links when the link count is not zero. The document is deleted only
    ''' when deleting the links succeeded, and the result is False when the user declines or a step
    ''' fails.
    ''' </summary>
    Private Function mbRemove(ByVal oDoc As clsDocument) As Boolean
        Dim sMsg As String
        Dim sSQL As String
        mbRemove = False

        If oDoc.lCountAttached = 0L Then
            sMsg = String.Format(AbkapselungExtensions.Translate("Soll das Dokument ""{0}"" wirklich gelöscht werden?"), oDoc.sTitel)
        Else
            sMsg = String.Format(AbkapselungExtensions.Translate("Wenn Sie das Dokument ""{0}"" löschen, werden auch alle Links auf dieses Dokument gelöscht! Wirklich löschen?"), oDoc.sTitel)
        End If

        If MessageBox.Show(sMsg, AbkapselungExtensions.Translate("Dokument löschen"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            '---- Verweise löschen
            sSQL = "DELETE FROM DAT_DokumenteLinks "
            sSQL = sSQL & "WHERE DokID = " & oDoc.lDokID
            If goData.oAppData.bExecSQL(sSQL) Then
                mbRemove = True
            Else
                MessageBox.Show(AbkapselungExtensions.Translate("Beim Löschen der Verweise ist ein Fehler aufgetreten!"), AbkapselungExtensions.Translate("Dokumentenverweise löschen"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            '---- Dokument löschen
            If mbRemove Then
                mbRemove = oDoc.bRemove
                If Not mbRemove Then MessageBox.Show(AbkapselungExtensions.Translate("Beim Löschen des Dokuments ist ein Fehler aufgetreten!"), AbkapselungExtensions.Translate("Dokument löschen"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Function

    ''' <summary>
    ''' Compares the first column of each data row with the document ID and removes the last match;
    ''' nothing happens when there is no match.
    ''' </summary>
    Private Sub mDelete(ByVal oDoc As clsDocument)
        Dim lPos As Long = -1L

        For Each oDR As UltraDataRow In udsDokumente.Rows
            If oDR(0) = oDoc.lDokID Then lPos = udsDokumente.Rows.IndexOf(oDR)
        Next

        If lPos >= 0L Then udsDokumente.Rows.RemoveAt(lPos)
    End Sub

    ''' <summary>
    ''' Lets the user pick or create a document in frmDokumentNeu and links it to the current
    ''' object. The grid row is added directly instead of reloading the list.
    ''' </summary>
    Private Sub mAddDocument()
        Dim oAttachedDocs As clsAttachedDocuments
        Dim oResult As clsDocument
        Dim oFrm As New frmDokumentNeu(msObjectClass, msObjectID)
        Dim bResult As Boolean = False

        If oFrm.ShowDialog = Windows.Forms.DialogResult.OK Then
            oResult = oFrm.oResult

            If Not oResult Is Nothing Then
                ' Only a document that is both new and valid is saved first; in every other case
                ' it is linked as the dialog returned it.
                If oResult.bNew And oResult.bValid Then
                    If Not oResult.bSave Then
                        MessageBox.Show(AbkapselungExtensions.Translate("Das Dokument konnte nicht in der Applikationsdatenbank gespeichert werden!"), AbkapselungExtensions.Translate("Fehler"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        bResult = True
                    End If
                Else
                    bResult = True
                End If
                If bResult Then
                    oAttachedDocs = New clsAttachedDocuments(msObjectClass, msObjectID)
                    oAttachedDocs.Add(oResult)
                    mInsertDocument(oResult)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the link between the first selected document and the current object, and drops the
    ''' grid row only when that succeeded.
    ''' </summary>
    Private Sub mDelDocument()
        If ugDokumente.Selected.Rows.Count > 0 Then
            Dim oDoc As New clsDocument(CLng(ugDokumente.Selected.Rows(0).Cells("DokID").Value))
            Dim oAttachedDocs As New clsAttachedDocuments(msObjectClass, msObjectID)

            If oAttachedDocs.bRemove(oDoc) Then mDelete(oDoc)
        End If
    End Sub

    ''' <summary>
    ''' Opens the first selected document, loaded again by its ID.
    ''' </summary>
    Private Sub mOpenDocument()

        If ugDokumente.Selected.Rows.Count > 0 Then
            Dim oDoc As New clsDocument(CLng(ugDokumente.Selected.Rows(0).Cells("DokID").Value))

            oDoc.bOpenDocument()
        End If
    End Sub

    ''' <summary>
    ''' Suggests the stored full path when that directory exists on this machine and otherwise just
    ''' the file name. Example filter for type "PDF-Datei" and ".pdf": "PDF-Datei (*.pdf)|*.pdf|Alle
    ''' Dateien (*.*)|*.*".
    ''' </summary>
    Private Sub mSaveAsDocument()

        If ugDokumente.Selected.Rows.Count > 0 Then
            Dim oDoc As New clsDocument(CLng(ugDokumente.Selected.Rows(0).Cells("DokID").Value))

            If System.IO.Directory.Exists(oDoc.sDateiPfad) Then
                SaveFileDialog.FileName = System.IO.Path.Combine(oDoc.sDateiPfad, oDoc.sDateiName)
            Else
                SaveFileDialog.FileName = oDoc.sDateiName
            End If

            '---- Filter aus FileType und Extension:
            SaveFileDialog.Filter = ugDokumente.Selected.Rows(0).Cells("Typ").Value & " (*" _
                & System.IO.Path.GetExtension(oDoc.sDateiName) & ")|*" _
                & System.IO.Path.GetExtension(oDoc.sDateiName) & "|Alle Dateien (*.*)|*.*"
            If SaveFileDialog.ShowDialog = DialogResult.OK Then oDoc.bSaveDocument(SaveFileDialog.FileName)

        End If
    End Sub

    ''' <summary>
    ''' Writes the document to a temporary file that does not exist yet and prints it with
    ''' gFilePrint.
    ''' </summary>
    Private Sub mPrintDocument()

        If ugDokumente.Selected.Rows.Count > 0 Then
            Dim oDoc As New clsDocument(CLng(ugDokumente.Selected.Rows(0).Cells("DokID").Value))
            Dim sSuffix As String = ""
            Dim sTempFile As String

            ' The first candidate uses the plain file name; each later candidate puts an
            ' increasing number between the base name and the extension until the path is free.
            Do
                sTempFile = System.IO.Path.Combine(System.IO.Path.GetTempPath, System.IO.Path.GetFileNameWithoutExtension(oDoc.sDateiName) & sSuffix & System.IO.Path.GetExtension(oDoc.sDateiName))
                sSuffix = CStr(CInt(GlobalMisc.Nz(sSuffix, "0")) + 1)  '-- Wenn Datei vorhanden, dann 0 als Standard, trotzdem eindeutiger FileName
            Loop While System.IO.File.Exists(sTempFile)
            oDoc.bSaveDocument(sTempFile)
            gFilePrint(sTempFile, Nothing)

        End If
    End Sub

#End Region

    Private Sub mniDokumentOeffnen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDokumentOeffnen.Click
        mOpenDocument()
    End Sub

    Private Sub mniDokumentSpeichernUnter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDokumentSpeichernUnter.Click
        mSaveAsDocument()
    End Sub

    Private Sub mniDokumentDrucken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDokumentDrucken.Click
        mPrintDocument()
    End Sub

    Private Sub mniDokumentHinzufuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniDokumentHinzufuegen.Click
        mAddDocument()
    End Sub

    Private Sub mniDokumentLoeschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniDokumentLoeschen.Click
        mDelDocument()
    End Sub

    ''' <summary>
    ''' Runs the query again with the current mode fields.
    ''' </summary>
    Private Sub mniDokumenteAktualisieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDokumenteAktualisieren.Click
        mEinlesenDaten()
    End Sub

    ''' <summary>
    ''' Exports the grid to an .xls file in the temp folder and opens it with gFileOpen.
    ''' </summary>
    Private Sub mniOpenExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniOpenExcel.Click
        '-- es wird eine temporäre Datei angelegt und geöffnet.

        Dim sFileName As String = System.IO.Path.GetTempFileName
        ' Reuses the unique name from GetTempFileName but with an .xls extension in the same
        ' folder.
        sFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFileName), System.IO.Path.GetFileNameWithoutExtension(sFileName) + ".xls")

        xlsExporter.Export(ugDokumente, sFileName)
        gFileOpen(sFileName)

    End Sub

    Private Sub mniExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniExportExcel.Click

        ' Starts at the personal documents folder only while no initial folder is set; after that
        ' the dialog keeps its own value.
        If SaveFileDialogXLS.InitialDirectory = "" Then SaveFileDialogXLS.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        If SaveFileDialogXLS.ShowDialog = Windows.Forms.DialogResult.OK Then
            xlsExporter.Export(ugDokumente, SaveFileDialogXLS.FileName)
        End If

    End Sub

    ''' <summary>
    ''' Runs the same steps as mniOpenExcel_Click: a temporary .xls export followed by gFileOpen.
    ''' </summary>
    Private Sub mniPrintExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniPrintExcel.Click
        '-- es wird eine temporäre Datei angelegt und geöffnet zum starten des Druckes
        Dim sFileName As String = System.IO.Path.GetTempFileName
        sFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(sFileName), System.IO.Path.GetFileNameWithoutExtension(sFileName) + ".xls")

        xlsExporter.Export(ugDokumente, sFileName)
        gFileOpen(sFileName)
    End Sub

    ''' <summary>
    ''' Reads the global editor entries (UserID 0, station '*', root System) of section
    ''' Dokumente\Editoren for the clsDocument class. Each Key is a file extension and each Value an
    ''' editor name that mEditItem looks up among the document applications. A duplicate Key makes
    ''' Hashtable.Add throw, and the exception leaves the constructor.
    ''' </summary>
    Private Sub mEinlesenDokumentEditoren()
        Dim sSQL As String
        sSQL = "SELECT * FROM APP_Registry "
        sSQL = sSQL & "WHERE UserID = 0 "
        sSQL = sSQL & "AND Station = '*' "
        sSQL = sSQL & "AND RootKey = " & bravovel.globals.[shared].Database.gsSQLString("System") & " "
        sSQL = sSQL & "AND Section = 'Dokumente\Editoren' "
        sSQL = sSQL & "AND Class = " & bravovel.globals.[shared].Database.gsSQLString(GetType(clsDocument).Name)

        Dim oDT As DataTable = goData.oAppData.oGetQueryData(sSQL)
        If Not oDT Is Nothing Then
            For Each oDR As DataRow In oDT.Rows
                moEditorenListe.Add(oDR("Key").ToString, oDR("Value").ToString)
            Next
        End If

    End Sub

    Private Sub mniDokumentVerweisBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDokumentVerweisBearbeiten.Click
        mEditVerweis()
    End Sub
    ''' <summary>
    ''' Edits the selected document's data in frmDokumentNeu and, when saving succeeds, reloads the
    ''' whole list so the changed values are shown.
    ''' </summary>
    Private Sub mEditVerweis()
        If ugDokumente.Selected.Rows.Count > 0 Then
            Dim oDoc As New clsDocument(CLng(ugDokumente.Selected.Rows(0).Cells("DokID").Value))

            If oDoc.bValid Then
                Dim oFrm As New frmDokumentNeu(oDoc)

                If oFrm.ShowDialog = DialogResult.OK Then
                    If oFrm.oResult.bSave Then
                        mEinlesenDaten()
                        MessageBox.Show(AbkapselungExtensions.Translate("Die Änderungen wurden erfolgreich gespeichert!"), AbkapselungExtensions.Translate("Verweis bearbeiten"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(AbkapselungExtensions.Translate("Die Änderungen konnten nicht gespeichert werden!"), AbkapselungExtensions.Translate("Verweis bearbeiten"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub mniDokumentBearbeiten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniDokumentBearbeiten.Click

        '-- check if Datei is Selected
        If ugDokumente.Selected.Rows.Count > 0 Then

            ' The selected grid row's ListIndex gives the matching data source row.
            mEditItem(udsDokumente.Rows(ugDokumente.Selected.Rows(0).ListIndex))

        End If
    End Sub

    ''' <summary>
    ''' Opens the document in the application registered for its Editor name; rows without a known
    ''' editor are ignored.
    ''' </summary>
    Private Sub mEditItem(ByVal oUltraRow As UltraDataRow)
        If clsDocumentServices.GetInstance.GetDocumentAppplications.ContainsKey(CStr(GlobalMisc.Nz(oUltraRow("Editor"), ""))) Then
            Dim appOffice As IDocumentApplication = clsDocumentServices.GetInstance.GetDocumentAppplications(CStr(oUltraRow("Editor")))

            ' Removing the handler before adding it keeps repeated edits through the same
            ' application from attaching the handler more than once.
            RemoveHandler appOffice.DocumentClosed, AddressOf mDocument_DocumentClosed
            AddHandler appOffice.DocumentClosed, AddressOf mDocument_DocumentClosed

            ' The application reports the end of editing through DocumentClosed, which starts the
            ' write-back.
            appOffice.gEditDocument(CLng(oUltraRow("DokID")))
        End If
    End Sub

    ''' <summary>
    ''' Hands the wait for the file to a separate thread so that the form stays responsive while the
    ''' editor still holds the file.
    ''' </summary>
    Private Sub mDocument_DocumentClosed(ByVal lDokID As Long, ByVal sFilename As String)
        Debug.WriteLine(AbkapselungExtensions.Translate("Dokument speichern: ") & lDokID & ", " & sFilename)

        Dim oDocumentThread As New clsDocumentThread(lDokID, sFilename)

        Dim oThread As New Thread(AddressOf oDocumentThread.WaitForDocumentClosed)

        ' The name includes the document ID, for example ending in "_Document_17"; the thread is
        ' not a background thread, so it keeps the process alive until it ends.
        oThread.Name = gsApplicationName & "_Document_" & lDokID
        oThread.Start()
    End Sub
    ''' <summary>
    ''' Carries the document ID and file path to the waiting thread.
    ''' </summary>
    Private Class clsDocumentThread
        Private mlDokID As Long
        Private msFilename As String

        ''' <summary>
        '''  Die Klasse wird erweitert um die Funktion zu
        '''  WaitForDocumentClosed
        ''' </summary>
        ''' <param name="lDokID">Dokument ID</param>
        ''' <param name="sFilename">Dokument Pfad</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal lDokID As Long, ByVal sFilename As String)
            mlDokID = lDokID
            msFilename = sFilename


            Debug.WriteLine("Thread erzeugt")
        End Sub

        ''' <summary>
        ''' Checks whether the editor has released the file by repeatedly trying to open it for
        ''' reading. It then stores the file in the database, or shows a timeout warning. A missing
        ''' file ends the method without any message.
        ''' </summary>
        Public Sub WaitForDocumentClosed()
            Dim bStreamOpend As Boolean = False

            If IO.File.Exists(msFilename) Then
                Dim iTimeOutSeconds As Integer
                Dim dtStart As Date

                ' The timeout in seconds comes from the machine registry and defaults to 30.
                iTimeOutSeconds = CInt(GlobalMisc.Nz(gsGetRegistry("Machine", "Dokumente", "Administration", "Timeout", "30"), "30"))
                dtStart = Now

                Do
                    Try
                        Debug.WriteLine("Stream öffnen")

                        Dim oStream As System.IO.FileStream

                        oStream = IO.File.OpenRead(msFilename)
                        bStreamOpend = True
                        oStream.Close()
                    Catch ex As Exception
                        bStreamOpend = False
                    End Try
                Loop Until bStreamOpend Or dtStart.AddSeconds(iTimeOutSeconds) < Now

                If bStreamOpend Then
                    '---- Version auf aktuelles Datum setzen oder hochzählen
                    Dim oDoc As New clsDocument(mlDokID)

                    ' The local file is deleted only after it was stored, so a failed update
                    ' leaves the edited file on disk; a failed delete is ignored.
                    If oDoc.bUpdateFile(msFilename) Then
                        MessageBox.Show(AbkapselungExtensions.Translate("Das Dokument wurde erfolgreich in der Datenbank gespeichert!"), AbkapselungExtensions.Translate("Dokument bearbeiten"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Try
                            IO.File.Delete(msFilename)
                        Catch ex As Exception

                        End Try
                    Else
                        MessageBox.Show(AbkapselungExtensions.Translate("Das Dokument konnte nicht erfolgreich in der Datenbank gespeichert werden!"), AbkapselungExtensions.Translate("Dokument bearbeiten"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    ' On timeout the file is not stored and remains at its path.
                    MessageBox.Show(AbkapselungExtensions.Translate("Timeout beim speichern des Dokuments in der Datenbank!"), AbkapselungExtensions.Translate("Dokument bearbeiten"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If

        End Sub
    End Class

End Class
