' Opens or creates a ZIP archive on disk and keeps an in-memory list of its entries in sync with
' the file. A single FileStream is shared by a writer that adds, removes and rewrites headers, and
' a reader that lists and extracts entries. Entry positions are not stored; they are recomputed
' from the list by summing each earlier entry's 30-byte local header, name length and compressed
' size after a 3-byte archive header. Reader and writer errors are forwarded through ZipError with
' a prefix naming their source.
Imports System.Globalization
Imports System.IO
Imports System.Threading


Namespace Compression
''' <summary>
''' A complete ZIP file on disk
''' </summary>
Public Class clsZIPFile

    ''' <summary>
    ''' Both helpers are created over the same moBaseStream, so each moves the other's file
    ''' position.
    ''' </summary>
    Private WithEvents moReader As clsZIPFileReader
    Private WithEvents moWriter As clsZIPFileWriter

    ''' <summary>
    ''' Entries are kept in file order; Remove, Extract and mnGetOffset rely on this order to
    ''' compute byte offsets.
    ''' </summary>
    Private moEntries As List(Of clsZIPFileEntry)
    Private moBaseStream As Stream
    Private sZipName As String

    Public Event ZipError(ByVal Sender As Object, ByVal sMessage As String)

    Public Sub moReader_ZipReaderError(ByVal Sender As Object, ByVal sMessage As String) Handles moReader.ZipReaderError
        RaiseEvent ZipError(Me, "ZipReader: " + sMessage)
    End Sub

    Public Sub moWriter_ZipWriterError(ByVal Sender As Object, ByVal sMessage As String) Handles moWriter.ZipWriterError
        RaiseEvent ZipError(Me, "ZipWriter: " + sMessage)
    End Sub

    ''' <summary>
    ''' The archive header is written with zero entries before the reader is created over the same
    ''' stream, so the entry list starts from that header.
    ''' </summary>
    Public Sub New(ByVal sName As String, ByVal nMethod As Byte, ByVal nMode As FileMode)
        Try
            'Create a new Zip stream
            sZipName = sName
            moBaseStream = New FileStream(sZipName, nMode)
            moWriter = New clsZIPFileWriter(moBaseStream)
            moWriter.nMethod = nMethod
            moWriter.WriteSuperHeader(0, nMethod)
            Dim nExtend As Integer = sZipName.LastIndexOf(".")
            Dim nStart As Integer = sZipName.LastIndexOf("\")
            ' Passes the part of the path from the last backslash up to, but not including, the
            ' last dot.
            moReader = New clsZIPFileReader(moBaseStream, sZipName.Substring(nStart, nExtend - nStart))
            moEntries = moReader.oGetAllEntries
            gsZipStatusMessage = String.Format(Thread.CurrentThread.CurrentUICulture, "Opened new archive {0} for editing", sName)
        Catch ioEx As IOException
            ' On an IO failure the stream is closed before rethrowing, so the file handle is not
            ' left open.
            RaiseEvent ZipError(Me, "An IO error has occured")
            If moBaseStream IsNot Nothing Then moBaseStream.Close()
            Throw

        Catch argEx As ArgumentOutOfRangeException
            ' Range errors here close the stream and rethrow without raising ZipError.
            If moBaseStream IsNot Nothing Then moBaseStream.Close()
            Throw

        End Try

    End Sub

    Public Sub New(ByVal name As String)
        Try
            'Open the Zip stream
            sZipName = name
            moBaseStream = New FileStream(sZipName, FileMode.Open)
            'Create a ZipWriter object
            moWriter = New clsZIPFileWriter(moBaseStream)
            'Create a ZipReader object
            Dim nExtend As Integer = sZipName.LastIndexOf(".")
            Dim nStart As Integer = sZipName.LastIndexOf("\")
            moReader = New clsZIPFileReader(moBaseStream, sZipName.Substring(nStart, nExtend - nStart))
            'Create a list of Entries
            moEntries = moReader.oGetAllEntries
            ' New entries are written with the compression method read from the existing archive.
            moWriter.nMethod = moReader.nMethod
            If gsZipStatusMessage = Nothing Or gsZipStatusMessage <> String.Empty Then gsZipStatusMessage = String.Format(Thread.CurrentThread.CurrentUICulture, "Opened archive {0} for editing", name)

        Catch ioEx As IOException
            RaiseEvent ZipError(Me, "Error opening the file")
            If moBaseStream IsNot Nothing Then moBaseStream.Close()
            Throw

        Catch argException As ArgumentOutOfRangeException
            RaiseEvent ZipError(Me, "Trying to read a corrupted xip file")
            If moBaseStream IsNot Nothing Then moBaseStream.Close()
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Adds an entry to this ZipFile
    ''' </summary>
    ''' <param name="sFileName"></param>
    ''' <returns></returns>
    Public Function oAdd(ByVal sFileName As String) As clsZIPFileEntry
        'Check that this isn't the current upk file we're trying to compress..
        Dim oEntry As clsZIPFileEntry = Nothing
        Dim info As CultureInfo = Thread.CurrentThread.CurrentUICulture

        ' The comparison ignores case under the UI culture, so the archive cannot be added to
        ' itself under a differently-cased path.
        If sFileName.ToLower(info).Equals(sZipName.ToLower(info)) Then
            RaiseEvent ZipError(Me, "Cannot add the current upk file")
            gsZipStatusMessage = String.Empty
        Else
            oEntry = New clsZIPFileEntry(sFileName)
            ' The status message is cleared before Add, and a non-empty message afterwards is the
            ' only condition under which the entry is listed and the headers are rewritten.
            gsZipStatusMessage = String.Empty
            moWriter.Add(oEntry)
            'Write this entry to listing
            If Not (gsZipStatusMessage.Length = 0) Then
                moEntries.Add(oEntry)
                moWriter.CloseHeaders(moEntries.Count)

            End If
        End If

        Return oEntry
    End Function

    Public Sub Remove(ByVal nIndex As Integer)

        ' Entry data starts after a 3-byte archive header; each earlier entry then takes 30 bytes
        ' plus its name and compressed data, as in mnGetOffset.
        Dim lStartPos As Long = 3 'End of Zip header

        For iIndex As Integer = 0 To nIndex - 1
            lStartPos += (30 + moEntries(iIndex).nNameLength + moEntries(iIndex).nCompressedSize)
        Next

        'Calculated stream size
        moWriter.Remove(lStartPos, moEntries(nIndex))

        ' The entry is removed from the list only after the writer has used it, since lStartPos
        ' depends on the entries before it.
        moEntries.RemoveAt(nIndex)

        If Not (gsZipStatusMessage.Length = 0) Then
            moWriter.CloseHeaders(moEntries.Count)

        End If

    End Sub

    ''' <summary>
    ''' Extracts this Entry
    ''' </summary>
    ''' <param name="nIndex">Integer index from 0 to number of entries-1</param>
    ''' <param name="sPath">Path of file to extract the file to</param>
    ''' <remarks></remarks>
    Public Sub Extract(ByVal nIndex As Integer, ByVal sPath As String)

        ' An out-of-range index raises ZipError instead of throwing.
        If nIndex < 0 OrElse nIndex >= moEntries.Count Then
            RaiseEvent ZipError(Me, "Argument out of rangeexception")

        Else
            ' mnGetOffset takes a 1-based position, hence nIndex + 1.
            moReader.Extract(moEntries(nIndex), mnGetOffset(nIndex + 1), sPath)

        End If

    End Sub

    ''' <summary>
    ''' Extracts the whole Zip File
    ''' </summary>
    ''' <param name="sPath">Path of file to extract the file to</param>
    ''' <remarks></remarks>
    Public Sub ExtractAll(ByVal sPath As String)

        moReader.ExtractAll(moEntries, sPath)

    End Sub

    Public Sub Close()

        If moBaseStream Is Nothing = False Then moBaseStream.Close()

    End Sub

#Region "Properties"

    Public ReadOnly Property oEntries() As List(Of clsZIPFileEntry)
        Get
            Return moEntries
        End Get

    End Property

    Public ReadOnly Property nCompressionMethod() As Byte
        Get
            Return moWriter.nMethod
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the index of the first entry whose name matches, ignoring case under the UI culture,
    ''' or -1 when none does.
    ''' </summary>
    Public Function nCheckFileExists(ByVal sFileName As String) As Integer
        Dim info As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Dim nEntry As Integer = -1
        For Each oEntry As clsZIPFileEntry In moEntries
            nEntry += 1
            If oEntry.sName.ToLower(info).Equals(sFileName.ToLower(info)) Then
                Return nEntry
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Takes a 1-based position and returns the start of that entry, or -1 past the end; for two
    ''' entries each with an 8-character name and 100 compressed bytes, position 2 gives 3 + 30 + 8
    ''' + 100 = 141.
    ''' </summary>
    Private Function mnGetOffset(ByVal index As Integer) As Long
        If index > moEntries.Count Then
            Return -1
        Else
            Dim lOffset As Long = 3

            ' The loop stops at index - 2, so only entries before the requested one are summed;
            ' position 1 returns 3.
            For nIndex As Integer = 0 To index - 2
                Dim oEntry As clsZIPFileEntry = moEntries.Item(nIndex)
                'the Signature + variable data for that file entry
                lOffset += (30 + oEntry.nNameLength + oEntry.nCompressedSize)

            Next

            Return lOffset
        End If
    End Function

End Class
End Namespace
