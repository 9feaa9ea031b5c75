Imports System.Data
Imports System.IO
Imports renralin.framework
Imports bravovel.globals.[shared].Database
Imports bravovel.globals.[shared].Misc
Imports bravovel.globals.win.Misc

''' <summary>
''' One row of DAT_Dokumente with its metadata and stored file. A DokID of 0 means the document has
''' not been saved yet.
''' </summary>
Public Class clsDocument

    ''' <summary>
    ''' Zero until a load or an insert sets it. mbSaveData draws it from glGetTAN and sets it back
    ''' to 0 if the insert fails. Every statement in this class selects its row by this value.
    ''' </summary>
    Private mlDokID As Long
    Private msTitel As String
    Private msBeschreibung As String
    Private msDokNr As String
    ''' <summary>
    ''' Version and Revision are free text stored as given; nothing here checks or increments them.
    ''' </summary>
    Private msVersion As String
    Private msRevision As String
    Private msAutor As String
    ''' <summary>
    ''' Typed as Object so that Nothing can mean no date. Otherwise it holds a Date, which is
    ''' written on save as NULL or through gsSQLDateTimeString.
    ''' </summary>
    Private mdtGueltigAb As Object
    Private mdtErstelltAm As Object
    Private msDateiName As String
    Private msDateiPfad As String
    ''' <summary>
    ''' Stored and reloaded with the other metadata, but not used for file access in this class.
    ''' </summary>
    Private msDocumentTreePath As String
    Private mbIstVorlage As Boolean
    ''' <summary>
    ''' Read through bValid only while DokID is above 0. It is set from the load result and set to
    ''' True after a successful bSave.
    ''' </summary>
    Private mbValid As Boolean
    ''' <summary>
    ''' Set by every property setter and cleared by a successful load or bSave. While it is False,
    ''' bSave returns True without touching the database.
    ''' </summary>
    Private mbChanged As Boolean
    '------------------------------------------------------
    Public Sub New()
        ' Gives an unsaved document with DokID 0 and empty fields, to be filled through the
        ' setters before bSave inserts it.
        mClearData()
    End Sub
    '------------------------------------------------------
    Public Sub New(ByVal lDocID As Long)
        mClearData()
        ' If no row is found, DokID stays 0, and bValid then falls back to the title-and-file
        ' check.
        mbValid = mbLoadData(lDocID)
    End Sub
    '------------------------------------------------------
    Public ReadOnly Property lDokID() As Long
        Get
            ' Zero for a document that is unsaved or was not found.
            Return mlDokID
        End Get
    End Property
    '------------------------------------------------------
    Public ReadOnly Property lCountAttached() As Long
        Get
            ' Runs a COUNT query on every read, so the value reflects the link table at that
            ' moment and nothing is cached.
            Return mlCountAttached()
        End Get
    End Property
    '------------------------------------------------------
    Public ReadOnly Property bValid() As Boolean
        Get
            ' A saved document reports its load or save result. An unsaved one is valid only with
            ' a non-blank title and an existing source file at DateiPfad plus DateiName.
            If mlDokID > 0 Then
                Return mbValid
            Else
                ' VB's And evaluates both sides, so File.Exists runs even for a blank title.
                ' Path.Combine with an empty DateiPfad yields the bare DateiName, for example
                ' "a.pdf", which File.Exists resolves against the current directory.
                Return (Trim(msTitel) <> "" And IO.File.Exists(IO.Path.Combine(msDateiPfad, msDateiName)))
            End If
        End Get
    End Property
    '------------------------------------------------------
    Public ReadOnly Property bNew() As Boolean
        Get
            ' Any DokID of 0 or below counts as new.
            Return mlDokID <= 0
        End Get
    End Property
    '------------------------------------------------------
    Public ReadOnly Property bChanged() As Boolean
        Get
            Return mbChanged
        End Get
    End Property
    '------------------------------------------------------
    Public Property sTitel() As String
        Get
            Return msTitel
        End Get
        Set(ByVal Value As String)
            ' Every setter marks the object changed, even when the value is unchanged, so the next
            ' bSave writes to the database.
            msTitel = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sBeschreibung() As String
        Get
            Return msBeschreibung
        End Get
        Set(ByVal Value As String)
            msBeschreibung = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sDokNr() As String
        Get
            Return msDokNr
        End Get
        Set(ByVal Value As String)
            msDokNr = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sVersion() As String
        Get
            Return msVersion
        End Get
        Set(ByVal Value As String)
            msVersion = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sRevision() As String
        Get
            Return msRevision
        End Get
        Set(ByVal Value As String)
            msRevision = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sAutor() As String
        Get
            Return msAutor
        End Get
        Set(ByVal Value As String)
            msAutor = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property dtGueltigAb() As Object
        Get
            Return mdtGueltigAb
        End Get
        Set(ByVal Value As Object)
            ' Nothing means no date and is saved as NULL. Any other value must convert with CDate,
            ' or the setter throws.
            If Value Is Nothing Then
                mdtGueltigAb = Value
            Else
                ' CDate converts strings and other values to Date, so the field then holds a Date
                ' rather than the object that was passed.
                mdtGueltigAb = CDate(Value)
            End If
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property dtErstelltAm() As Object
        Get
            Return mdtErstelltAm
        End Get
        Set(ByVal Value As Object)
            If Value Is Nothing Then
                mdtErstelltAm = Value
            Else
                mdtErstelltAm = CDate(Value)
            End If
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sDateiPfad() As String
        Get
            Return msDateiPfad
        End Get
        Set(ByVal Value As String)
            msDateiPfad = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sDocumentTreePath() As String
        Get
            Return msDocumentTreePath
        End Get
        Set(ByVal Value As String)
            msDocumentTreePath = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property sDateiName() As String
        Get
            Return msDateiName
        End Get
        Set(ByVal Value As String)
            msDateiName = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Property bIstVorlage() As Boolean
        Get
            Return mbIstVorlage
        End Get
        Set(ByVal Value As Boolean)
            mbIstVorlage = Value
            mbChanged = True
        End Set
    End Property
    '------------------------------------------------------
    Public Function bSave() As Boolean
        ' An unchanged object returns True, so callers can call bSave unconditionally.
        Dim bSaved As Boolean = True

        If mbChanged Then
            ' Only exactly 0 leads to an insert. Any other DokID, including negative values that
            ' bNew reports as new, goes to an update.
            If mlDokID = 0 Then
                ' mbSaveData returns False when the source file at DateiPfad plus DateiName is
                ' missing, and mbChanged then stays True.
                bSaved = mbSaveData()
            Else
                bSaved = mbUpdateData()
            End If
            If bSaved Then
                mbChanged = False
                mbValid = True
            End If
        End If
        Return bSaved
    End Function
    '------------------------------------------------------
    Public Function bSaveDocument(ByVal sDocumentFile As String) As Boolean
        Dim bSaved As Boolean = False
        Dim sMessage As String

        ' The prompt text is prepared before the check but shown only when the target file exists.
        ' Answering No clears the path, so nothing is written and the result is False.
        sMessage = String.Format(AbkapselungExtensions.Translate("Die Datei ""{0}"" existiert bereits! Soll sie überschrieben werden?"), sDocumentFile)
        If File.Exists(sDocumentFile) Then
            If MessageBox.Show(sMessage, AbkapselungExtensions.Translate("Dokument speichern"), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                sDocumentFile = ""
            End If
        End If
        If sDocumentFile <> "" Then
            ' mbSave writes the content stored in the database, not the source file named by
            ' DateiPfad and DateiName.
            bSaved = mbSave(sDocumentFile)
        End If
        Return bSaved
    End Function
    '------------------------------------------------------
    Public Function bSaveDocumentTemp(ByRef sFileName As String) As Boolean
        Dim sTempFile As String

        ' The temp copy gets the prefix abx_ and, through gsGetValidFileName, a numbered name if
        ' that file already exists, so no file in the temp folder is overwritten.
        sTempFile = gsGetValidFileName(Path.Combine(Path.GetTempPath, "abx_" & msDateiName))
        Dim bSaved = mbSave(sTempFile)
        If bSaved Then
            ' The ByRef argument is set only on success, so on failure the caller's value is left
            ' as it was.
            sFileName = sTempFile
        End If
        Return bSaved
    End Function
    '------------------------------------------------------
    Public Function bSaveDocumentAs() As Boolean
        Dim bSaved As Boolean = False
        Dim dlgSave As New SaveFileDialog

        With dlgSave
            .CheckPathExists = True
            .InitialDirectory = msDateiPfad
            .FileName = msDateiName
            ' The dialog itself asks before overwriting, so this method shows no prompt of its
            ' own.
            .OverwritePrompt = True
            .Title = AbkapselungExtensions.Translate("Dokument speichern unter")
            If .ShowDialog = DialogResult.OK Then
                ' The file name picked in the dialog is passed as given, including an existing
                ' file the user agreed to overwrite.
                bSaved = mbSave(.FileName)
            End If
        End With
        Return bSaved
    End Function
    '------------------------------------------------------
    Public Function bRestoreDocument() As Boolean
        Dim bSaved As Boolean = False
        Dim sFileName As String

        ' An empty DateiPfad returns False without writing. Otherwise the file goes back to its
        ' recorded folder, but if DateiName already exists there, gsGetValidFileName picks a
        ' numbered name, so an existing report.pdf gives report(1).pdf and the existing file is
        ' kept.
        sFileName = msDateiPfad
        If sFileName <> "" Then
            sFileName = gsGetValidFileName(Path.Combine(sFileName, msDateiName))
            bSaved = mbSave(sFileName)
        End If
        Return bSaved
    End Function
    '------------------------------------------------------
    Public Function bOpenDocument() As Boolean
        ' Returns False when the content cannot be written to the temp folder, and the file is
        ' opened only after a successful write.
        Dim bSaved As Boolean = False
        Dim bOpened As Boolean
        Dim sFileName As String
        Dim e As Exception

        ' Uses the plain DateiName in the temp folder, without the abx_ prefix of
        ' bSaveDocumentTemp.
        sFileName = gsGetValidFileName(Path.Combine(Path.GetTempPath, msDateiName))
        bSaved = mbSave(sFileName)
        If bSaved Then
            ' A result above 32 counts as opened. Otherwise Process.Start is tried, and an
            ' exception there leaves the result False.
            bOpened = gFileOpen(sFileName, "", Nothing) > 32
            If Not bOpened Then
                Try
                    ' Process.Start opens the file with its associated program. Its exception is
                    ' caught, so the method returns False instead of throwing.
                    Process.Start(sFileName)
                    bOpened = True
                Catch e
                End Try
            End If
        End If
        Return bOpened
    End Function
    '------------------------------------------------------
    Public Function bRemove() As Boolean
        Dim sSQL As String

        ' Deletes only the DAT_Dokumente row and leaves the link rows to the caller, as
        ' clsAttachedDocuments deletes them before calling this. The object's fields, DokID
        ' included, keep their values.
        sSQL = "DELETE FROM DAT_Dokumente "
        sSQL &= "WHERE DokID = " & mlDokID
        Return goData.oAppData.bExecSQL(sSQL)
    End Function
    '------------------------------------------------------
    Private Sub mClearData()
        mlDokID = 0
        msTitel = ""
        msBeschreibung = ""
        msDokNr = ""
        msVersion = ""
        msRevision = ""
        msAutor = ""
        mdtGueltigAb = Nothing
        mdtErstelltAm = Nothing
        msDateiName = ""
        msDateiPfad = ""
        msDocumentTreePath = ""
        ' A fresh object counts as valid and unchanged until a load or a setter says otherwise.
        mbValid = True
        mbChanged = False
    End Sub
    '------------------------------------------------------
    Private Function mbLoadData(ByVal lDocID As Long) As Boolean
        ' Returns True only when a row is found and every column is read without an exception. No
        ' row, or a Nothing table, leaves all fields as they were cleared.
        Dim sSQL As String = ""
        Dim oTable As DataTable
        Dim oRow As DataRow
        Dim bLoaded As Boolean = False

        sSQL = "SELECT DokID, Titel, Beschreibung, DokNr, Version, Revision, Autor, GueltigAb, ErstelltAm, "
        sSQL &= "DateiName, DateiPfad, DocumentTreePath, IstVorlage "
        sSQL &= "FROM DAT_Dokumente "
        sSQL &= "WHERE DokID = " & CStr(lDocID)
        oTable = goData.oAppData.oGetQueryData(sSQL)
        If Not oTable Is Nothing Then
            If oTable.Rows.Count > 0 Then
                oRow = oTable.Rows(0)
                Try
                    ' DokID is set before the other fields, so an exception on a later column
                    ' leaves the object with this DokID but a False load result, and bValid then
                    ' reports False.
                    mlDokID = lDocID
                    ' ToString turns a NULL text column into an empty string.
                    msTitel = oRow("Titel").ToString
                    msBeschreibung = oRow("Beschreibung").ToString
                    msDokNr = oRow("DokNr").ToString
                    msVersion = oRow("Version").ToString
                    msRevision = oRow("Revision").ToString
                    msAutor = oRow("Autor").ToString
                    ' Nz turns database NULL into Nothing, so unset dates stay Nothing rather than
                    ' DBNull.
                    mdtGueltigAb = Nz(oRow("GueltigAb"), Nothing)
                    mdtErstelltAm = Nz(oRow("ErstelltAm"), Nothing)
                    msDateiName = oRow("DateiName").ToString
                    msDateiPfad = oRow("DateiPfad").ToString
                    msDocumentTreePath = oRow("DocumentTreePath").ToString
                    ' A NULL IstVorlage reads as False.
                    mbIstVorlage = gbIntToBool(CInt(Nz(oRow("IstVorlage"), gnBoolToInt(False))))
                    mbChanged = False
                    bLoaded = True
                Catch ex As Exception
                End Try
            End If
        End If
        Return bLoaded
    End Function
    '------------------------------------------------------
    Private Function mbSaveData() As Boolean
        Dim sSQL As String
        Dim sFileName As String
        Dim bSaved As Boolean = False

        ' The source file must exist. Otherwise no DokID is drawn, nothing is written and the
        ' result is False.
        sFileName = Path.Combine(msDateiPfad, msDateiName)
        If File.Exists(sFileName) Then
            ' A new number is drawn on every insert attempt, because a failed insert resets DokID
            ' to 0 below.
            mlDokID = glGetTAN("DAT_Dokumente")
            'Dokument in DB speichern
            sSQL = "INSERT INTO DAT_Dokumente "
            sSQL &= "(DokID, Titel, Beschreibung, DokNr, Version, Revision, Autor, GueltigAb, "
            sSQL &= "ErstelltAm, DateiName, DateiPfad, DocumentTreePath, IstVorlage, Datei) VALUES ("
            sSQL &= CStr(mlDokID) & ", "
            sSQL &= gsSQLString(msTitel) & ", " & gsSQLString(msBeschreibung) & ", "
            sSQL &= gsSQLString(msDokNr) & ", " & gsSQLString(msVersion) & ", "
            sSQL &= gsSQLString(msRevision) & ", " & gsSQLString(msAutor) & ", "
            If mdtGueltigAb Is Nothing Then
                sSQL &= "NULL, "
            Else
                sSQL &= gsSQLDateTimeString(CDate(mdtGueltigAb)) & ", "
            End If
            If mdtErstelltAm Is Nothing Then
                sSQL &= "NULL, "
            Else
                sSQL &= gsSQLDateTimeString(CDate(mdtErstelltAm)) & ", "
            End If
            sSQL &= gsSQLString(msDateiName) & ", " & gsSQLString(msDateiPfad) & ", "
            sSQL &= gsSQLString(msDocumentTreePath) & ", "
            sSQL &= CStr(gnBoolToInt(mbIstVorlage)) & ", "
            ' The file content goes in as a binary parameter rather than as text in the statement.
            sSQL &= "@Datei)"
            ' The read is not inside a Try, so an IO error here propagates out of bSave and leaves
            ' DokID holding the number drawn above.
            Dim oReader As New FileStream(sFileName, FileMode.Open, FileAccess.Read)
            ' The upper bound is Length - 1, so the buffer matches the file exactly. A 1,000-byte
            ' file gives abData(999), which is 1,000 elements, and an empty file gives a
            ' zero-length array. Files of 2 GB or more overflow CInt and throw.
            Dim abData(CInt(oReader.Length - 1)) As Byte
            oReader.Read(abData, 0, abData.Length)
            oReader.Close()
            Dim oDBParameter As Data.Common.DbParameter
            oDBParameter = goData.oAppData.oDatabaseInterface.oCreateParamter
            oDBParameter.ParameterName = "@Datei"
            oDBParameter.DbType = Data.DbType.Binary
            oDBParameter.Size = abData.Length
            oDBParameter.Value = abData
            Dim oError As Exception = Nothing
            bSaved = goData.oAppData.bExecSQL(sSQL, {oDBParameter}, oError)
            If Not bSaved Then
                ' Reset to 0 so that after a failed insert the object counts as new again and the
                ' next bSave retries the insert.
                mlDokID = 0
            End If
        End If
        Return bSaved
    End Function
    '------------------------------------------------------
    Public Function bUpdateFile(ByVal sFile As String) As Boolean
        Dim bUpdated As Boolean = False

        ' Replaces only the stored file content of the row with the current DokID, leaving
        ' metadata, DateiName and mbChanged untouched. A missing file, or any exception while
        ' reading or executing, returns False.
        If File.Exists(sFile) Then

            Dim sSQL As String
            Dim abData() As Byte
            Dim oReader As FileStream
            Dim oParameter As Data.Common.DbParameter

            sSQL = "UPDATE DAT_Dokumente "
            sSQL &= "SET Datei = @Datei "
            sSQL &= "WHERE DokID = " & CStr(mlDokID)

            Try
                oReader = New FileStream(sFile, FileMode.Open, FileAccess.Read)
                ' The sizing matches mbSaveData: Length - 1 as the upper bound gives exactly
                ' Length bytes.
                ReDim abData(CInt(oReader.Length - 1))
                oReader.Read(abData, 0, abData.Length)
                oReader.Close()
                oParameter = goData.oAppData.oDatabaseInterface.oCreateParamter
                oParameter.ParameterName = "@Datei"
                oParameter.DbType = DbType.Binary
                oParameter.Size = abData.Length
                oParameter.Value = abData
                Dim oError As Exception = Nothing
                bUpdated = goData.oAppData.bExecSQL(sSQL, {oParameter}, oError)
            Catch ex As Exception

            End Try
        End If
        Return bUpdated
    End Function
    '------------------------------------------------------
    Private Function mbUpdateData() As Boolean
        Dim sSQL As String

        ' Rewrites every metadata column but not Datei, so changing DateiPfad or DateiName through
        ' bSave does not replace the stored content; bUpdateFile does that.
        sSQL = "UPDATE DAT_Dokumente SET "
        sSQL &= "Titel = " & gsSQLString(msTitel) & ", "
        sSQL &= "Beschreibung = " & gsSQLString(msBeschreibung) & ", "
        sSQL &= "DokNr = " & gsSQLString(msDokNr) & ", "
        sSQL &= "Version = " & gsSQLString(msVersion) & ", "
        sSQL &= "Revision = " & gsSQLString(msRevision) & ", "
        If mdtGueltigAb Is Nothing Then
            sSQL &= "GueltigAb = NULL, "
        Else
            sSQL &= "GueltigAb = " & gsSQLDateTimeString(CDate(mdtGueltigAb)) & ", "
        End If
        If mdtErstelltAm Is Nothing Then
            sSQL &= "ErstelltAm = NULL, "
        Else
            sSQL &= "ErstelltAm = " & gsSQLDateTimeString(CDate(mdtErstelltAm)) & ", "
        End If
        sSQL &= "DateiPfad = " & gsSQLString(msDateiPfad) & ", "
        sSQL &= "DateiName = " & gsSQLString(msDateiName) & ", "
        sSQL &= "DocumentTreePath = " & gsSQLString(msDocumentTreePath) & ", "
        sSQL &= "IstVorlage = " & CStr(gnBoolToInt(mbIstVorlage)) & ", "
        ' sAutor is the property getter, which returns msAutor.
        sSQL &= "Autor = " & gsSQLString(sAutor) & " "
        sSQL &= "WHERE DokID = " & mlDokID
        Return goData.oAppData.bExecSQL(sSQL)
    End Function
    '------------------------------------------------------
    Private Function mbSave(ByVal sFileName As String) As Boolean
        ' Writes the Datei column of the current DokID row to sFileName through bWriteBLOB. The
        ' target folder must exist. A bare file name gives an empty GetDirectoryName,
        ' Directory.Exists is False for it, and the result is False without any database access.
        Dim bSaved As Boolean = False

        If Directory.Exists(Path.GetDirectoryName(sFileName)) Then
            bSaved = goData.oAppData.bWriteBLOB("DAT_Dokumente", "Datei", "DokID = " & mlDokID, sFileName)
        End If
        Return bSaved
    End Function
    '------------------------------------------------------
    Public Function gsGetValidFileName(ByVal sFileName As String) As String
        ' Each candidate is built from the original name, so suffixes do not stack: with
        ' report.pdf and report(1).pdf present, the result is report(2).pdf. A name that does not
        ' exist is returned unchanged.
        Dim iCounter As Integer = 1
        Dim sValidFileName As String

        sValidFileName = sFileName
        While File.Exists(sValidFileName)
            sValidFileName = Path.Combine(Path.GetDirectoryName(sFileName), Path.GetFileNameWithoutExtension(sFileName) & "(" & iCounter & ")" & Path.GetExtension(sFileName))
            iCounter += 1
        End While
        Return sValidFileName
    End Function
    '------------------------------------------------------
    Private Function mlCountAttached() As Long
        Dim sSQL As String
        Dim lCount As Long

        ' Counts the link rows of every record for this DokID. A document linked from two records
        ' gives 2, which makes clsAttachedDocuments.bRemove show the wording for several links.
        sSQL = "SELECT Count(DokID) " &
               "FROM DAT_DokumenteLinks " &
               "WHERE DokID = " & CStr(mlDokID)
        ' The scalar is converted with CInt and then widened to Long.
        lCount = CInt(goData.oAppData.oExecScalar(sSQL, 0))
        Return lCount
    End Function
End Class
