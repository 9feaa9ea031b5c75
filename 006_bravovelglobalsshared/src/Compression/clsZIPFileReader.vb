#Region " Imports "

Imports System
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography

#End Region

Namespace Compression
#Region "clsZIPFileReader"


Friend Class clsZIPFileReader

#Region " Private variables "

    Private moZipStream As Stream
    Private msZipName As String
    Private moBaseStream As Stream
    ''' <summary>
    ''' mnFilesCount and mnMethod are read together from the 3-byte header by ReadSuperHeader and
    ''' are shared by oGetAllEntries and mWriteUncompressedFile.
    ''' </summary>
    Private mnFilesCount As Int16
    Private mnMethod As Byte
    ''' <summary>
    ''' Hashes the compressed bytes of each entry so the result can be compared with the 16-byte
    ''' digest stored in the entry header.
    ''' </summary>
    Private moMD5 As MD5CryptoServiceProvider

#End Region

#Region " Constructor "

    Public Sub New(ByVal oFileStream As Stream, ByVal sName As String)
        msZipName = sName
        moBaseStream = oFileStream
        ' -1 here and 255 below mark the header as not yet read; oGetAllEntries checks for these
        ' values before it reads the header.
        mnFilesCount = -1
        mnMethod = 255
        moMD5 = New MD5CryptoServiceProvider
    End Sub

#End Region

#Region " Private functions "

    ''' <summary>
    ''' The archive starts with a little-endian Int16 entry count and one method byte, 4 for Deflate
    ''' or 6 for GZip. The stream must be at offset 0. Any other method throws
    ''' ArgumentOutOfRangeException, and oGetAllEntries does not catch it, so it reaches the caller.
    ''' </summary>
    Private Sub ReadSuperHeader()
        mnFilesCount = mnReadLeInt16()
        mnMethod = mnReadLeByte()
        If mnMethod <> 4 AndAlso mnMethod <> 6 Then
            Throw New ArgumentOutOfRangeException
        End If
    End Sub

    ''' <summary>
    ''' Returns the count that Stream.Read delivered, which can be less than nLength near the end of
    ''' the stream.
    ''' </summary>
    Private Function mnReadBuf(ByVal nOutBuf() As Byte, ByVal nLength As Integer) As Integer
        mnReadBuf = moBaseStream.Read(nOutBuf, 0, nLength)
    End Function

    ''' <summary>
    ''' ReadByte returns -1 at end of stream, and masking with 255 turns that into 255, so reads
    ''' past the end give FF bytes instead of failing.
    ''' </summary>
    Private Function mnReadLeByte() As Byte
        mnReadLeByte = Convert.ToByte(moBaseStream.ReadByte() And 255)
    End Function

    ''' <summary>
    ''' Joins two bytes, low byte first, in an Int16, so the result is signed: bytes 34 12 give 4660
    ''' and bytes FF FF give -1.
    ''' </summary>
    Private Function mnReadLeInt16() As Int16
        Dim nByte1 As Int16
        Dim nByte2 As Int16

        nByte1 = mnReadLeByte()
        nByte2 = mnReadLeByte()
        mnReadLeInt16 = nByte1 Or (nByte2 << 8)
    End Function

    Private Function mnReadLeInt32() As Int32
        Dim nWord1 As Int32
        Dim nWord2 As Int32

        nWord1 = mnReadLeInt16()
        nWord2 = mnReadLeInt16()
        ' The low half is raised back to its unsigned value so that Or cannot spread sign bits
        ' into the high half, while the high half keeps its sign. Bytes FF FF 01 00 give 65535 Or
        ' 65536 = 131071, and four FF bytes give -1.
        If nWord1 < 0 Then
            nWord1 = 2 ^ 16 + nWord1
        End If
        mnReadLeInt32 = nWord1 Or (nWord2 << 16)
    End Function

    Private Function ConvertToString(ByVal nData() As Byte) As String
        ' Names are decoded as ASCII, the same encoding the writer uses in mnConvertToArray.
        Return Text.Encoding.ASCII.GetString(nData, 0, nData.Length)
    End Function

#End Region

    ''' <summary>
    ''' Most failures in this reader are reported through this event and swallowed instead of
    ''' thrown.
    ''' </summary>
    Public Event ZipReaderError(ByVal Sender As Object, ByVal sMessage As String)

    ''' <summary>
    ''' Reads one header from the current position: size, compressed size, 16-byte digest, DOS time,
    ''' name length and name, which is 30 fixed bytes plus the name. It leaves the stream at the
    ''' start of the compressed data. After a caught exception it returns Nothing.
    ''' </summary>
    Private Function moGetNextEntry() As clsZIPFileEntry
        Dim nCompressedSize As Int32
        Dim nSize As Int32
        Dim nDosTime As Int32
        Dim nNameLength As Int16
        Dim nCrc(15) As Byte
        Dim nBuf() As Byte
        Dim sName As String
        Dim oEntry As clsZIPFileEntry = Nothing

        Try
            ' We are expecting a local file header here
            nSize = mnReadLeInt32()
            ' At end of stream the four bytes read as FF and join to -1, so -1 ends the walk and
            ' yields an entry with an empty name.
            If nSize = -1 Then
                Return New clsZIPFileEntry(String.Empty)
            End If

            nCompressedSize = mnReadLeInt32
            mnReadBuf(nCrc, nCrc.Length)

            nDosTime = mnReadLeInt32()
            nNameLength = mnReadLeInt16()
            ' The upper bound nNameLength - 1 gives exactly nNameLength bytes; a length of 0 gives
            ' an empty array and an empty name.
            ReDim nBuf(nNameLength - 1)
            mnReadBuf(nBuf, nNameLength)
            sName = ConvertToString(nBuf)
            oEntry = New clsZIPFileEntry(sName)

            oEntry.nSize = nSize
            oEntry.nCompressedSize = nCompressedSize
            oEntry.nCrc = nCrc
            oEntry.nDosTime = nDosTime
        Catch x As ArgumentException
            RaiseEvent ZipReaderError(Me, "Argument invalid")
        Catch y As ObjectDisposedException
            RaiseEvent ZipReaderError(Me, "Stream already closed")
        End Try

        Return oEntry
    End Function

    ''' <summary>
    ''' Takes the compressed bytes at the current position, checks their digest, inflates them in
    ''' memory and writes the file into sPath. sPath must end with a separator because the file name
    ''' is appended to it directly. Afterwards the stream is left at the next header, which
    ''' ExtractAll relies on.
    ''' </summary>
    Private Sub mWriteUncompressedFile(ByVal oEntry As clsZIPFileEntry, ByVal sPath As String)
        Dim oInput As New MemoryStream
        Dim oOutput As FileStream
        Dim nBuf() As Byte

        Try
            nBuf = New Byte(oEntry.nCompressedSize - 1) {}
            moBaseStream.Read(nBuf, 0, oEntry.nCompressedSize)
            ' On a mismatch nothing is written, but the compressed bytes have already been
            ' consumed, so the stream still moves past this entry.
            If Not mbCheckCRC(oEntry.nCrc, nBuf) Then
                RaiseEvent ZipReaderError(Me, "Checksum error")
                Return
            End If
            oInput.Write(nBuf, 0, nBuf.Length)
            ' Rewinds the buffer so the decompressor starts at the first compressed byte.
            oInput.Seek(0, SeekOrigin.Begin)

            If mnMethod = 4 Then
                ' Passing leaveOpen False means that closing the decompressor in Finally also
                ' closes oInput.
                moZipStream = New DeflateStream(oInput, CompressionMode.Decompress, False)
            ElseIf mnMethod = 6 Then
                moZipStream = New GZipStream(oInput, CompressionMode.Decompress, False)
            End If

            Dim nPos As Int32
            Dim sFile As String

            ' Only the name after the last separator, "\" or "/", is joined to the target folder.
            nPos = oEntry.sName.LastIndexOfAny({"\"c, "/"c})
            ' For "dir\a.txt" the last separator is at 3, so the name is "a.txt"; a name with no
            ' separator gives -1 and is used whole.
            sFile = sPath + oEntry.sName.Substring(nPos + 1)

            ' FileMode.Create overwrites any existing file with the same name.
            oOutput = New FileStream(sFile, FileMode.Create)
            nBuf = New Byte(oEntry.nSize - 1) {}
            ' A single Read may return fewer bytes than asked, so reading goes on until the entry
            ' is complete or the stream ends.
            Dim nRead As Int32 = 0
            Do While nRead < oEntry.nSize
                Dim nCount As Int32 = moZipStream.Read(nBuf, nRead, oEntry.nSize - nRead)
                If nCount = 0 Then Exit Do
                nRead += nCount
            Loop
            oOutput.Write(nBuf, 0, oEntry.nSize)
            oOutput.Close()
        Catch i As IO.IOException
            RaiseEvent ZipReaderError(Me, "An IO error has occured")
        Catch x As ArgumentException
            RaiseEvent ZipReaderError(Me, "Argument invalid")
        Finally
            moZipStream?.Close()
            oInput.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Seeks past the 3-byte header and reads each entry in place, so the list must hold every
    ''' entry in archive order, as oGetAllEntries returns them. A missing or reordered entry shifts
    ''' every later read.
    ''' </summary>
    Public Sub ExtractAll(ByVal oZipEntries As List(Of clsZIPFileEntry), ByVal sPath As String)
        Dim file As clsZIPFileEntry
        Dim nStart As Int32
        Dim soFolder As IO.DirectoryInfo
        Dim sPathname As String
        Dim nOffset As Int32
        Dim sDirectory As String
        Try
            soFolder = New IO.DirectoryInfo(sPath + msZipName)
            If Not soFolder.Exists Then
                soFolder.Create()
            End If

            'do a zipentry file read.
            nStart = 3
            moBaseStream.Seek(nStart, SeekOrigin.Begin)

            For Each file In oZipEntries
                nOffset = file.sName.IndexOf("\")
                Dim nOffset1 As Integer = file.sName.LastIndexOf("\")
                ' The directory is the text after the first backslash up to and including the last
                ' one. "C:\data\sub\a.txt" gives indexes 2 and 11 and the result "data\sub\"; a
                ' name with no backslash gives Substring(0, 0), which is empty.
                sDirectory = file.sName.Substring(nOffset + 1, nOffset1 - nOffset)
                ' A leading backslash puts the first index at 0, and the subfolder part is then
                ' dropped.
                If (nOffset = 0) Then
                    sDirectory = String.Empty
                End If

                If Not sDirectory.Length = 0 Then
                    soFolder.CreateSubdirectory(sDirectory)
                End If

                ' Skips the 30-byte fixed header and the name, counting from the current position,
                ' which lands on the compressed data.
                nStart = 30 + file.nNameLength
                moBaseStream.Seek(nStart, SeekOrigin.Current)

                ' sDirectory is either empty or ends in a backslash, so the path always ends with
                ' a separator as mWriteUncompressedFile requires.
                sPathname = sPath + msZipName + "\" + sDirectory
                mWriteUncompressedFile(file, sPathname)
            Next
            gsZipStatusMessage = String.Format((System.Threading.Thread.CurrentThread.CurrentUICulture), "Extracted files to {0} successfully.", (sPath + msZipName + "\"))
        Catch i As IO.IOException
            RaiseEvent ZipReaderError(Me, "An IO error has occured")
        Catch o As OutOfMemoryException
            RaiseEvent ZipReaderError(Me, "Running out of memory")
        End Try
    End Sub

    ''' <summary>
    ''' Extracts a single entry whose header starts at the absolute offset jump, so it does not
    ''' depend on the earlier stream position. Folders are derived the same way as in ExtractAll.
    ''' </summary>
    Public Sub Extract(ByVal oEntry As clsZIPFileEntry, ByVal jump As Int64, ByVal sPath As String)
        Try
            Dim sPathname As String
            Dim nOffset As Int32
            Dim sDirectory As String

            Dim soFolder As New System.IO.DirectoryInfo(sPath + msZipName)
            If Not soFolder.Exists Then
                soFolder.Create()
            End If

            nOffset = oEntry.sName.IndexOf("\")
            Dim nOffset1 As Integer = oEntry.sName.LastIndexOf("\")
            sDirectory = oEntry.sName.Substring(nOffset + 1, nOffset1 - nOffset)
            If (nOffset = 0) Then
                sDirectory = String.Empty
            End If

            If Not sDirectory.Length = 0 Then
                soFolder.CreateSubdirectory(sDirectory)
            End If

            moBaseStream.Seek(jump, SeekOrigin.Begin)
            ' jump is reused here as a relative skip past the fixed header and the name.
            jump = 30 + oEntry.nNameLength
            moBaseStream.Seek(jump, SeekOrigin.Current)

            sPathname = sPath + msZipName + "\" + sDirectory
            mWriteUncompressedFile(oEntry, sPathname)
            gsZipStatusMessage = String.Format((System.Threading.Thread.CurrentThread.CurrentUICulture), "Extracted files to {0} successfully.", (sPath + msZipName + "\"))
        Catch i As IO.IOException
            RaiseEvent ZipReaderError(Me, "An IO error has occured")
        Catch o As OutOfMemoryException
            RaiseEvent ZipReaderError(Me, "Running out of memory")
        End Try
    End Sub

    ''' <summary>
    ''' Reads the header on first use, then walks the entries from offset 3, reading each header and
    ''' skipping its data. The entries come back in archive order.
    ''' </summary>
    Public Function oGetAllEntries() As List(Of clsZIPFileEntry)
        Dim nCounter As Int32
        Dim oEntry As clsZIPFileEntry

        Dim oEntries As List(Of clsZIPFileEntry) = Nothing

        Try
            'initial seek of the header.
            If mnMethod = 255 OrElse mnFilesCount = -1 Then
                moBaseStream.Seek(0, SeekOrigin.Begin)
                ReadSuperHeader()
            End If

            oEntries = New List(Of clsZIPFileEntry)(mnFilesCount)
            moBaseStream.Seek(3, SeekOrigin.Begin)
            While nCounter < mnFilesCount
                oEntry = moGetNextEntry()
                oEntries.Add(oEntry)
                ' moGetNextEntry stops at the start of the data, so this seek is needed to reach
                ' the next header.
                moBaseStream.Seek(oEntry.nCompressedSize, SeekOrigin.Current)
                nCounter = nCounter + 1

            End While
        Catch i As IO.IOException
            RaiseEvent ZipReaderError(Me, "An IO error has occured")
        End Try

        Return oEntries
    End Function

    ''' <summary>
    ''' The method byte from the header stays 255 until oGetAllEntries has read the header.
    ''' </summary>
    Public ReadOnly Property nMethod() As Byte
        Get
            Return mnMethod
        End Get
    End Property

#Region " CRC check "

    ''' <summary>
    ''' Compares the stored bytes with the MD5 of data byte by byte and stops at the first
    ''' difference. Only crc.Length bytes are compared, which is 16 for headers read by
    ''' moGetNextEntry.
    ''' </summary>
    Private Function mbCheckCRC(ByVal crc As Byte(), ByVal data As Byte()) As Boolean
        Dim output As Byte() = moMD5.ComputeHash(data)

        Dim i As Int32 = 0

        While i < crc.Length

            If Not crc(i) = output(i) Then
                Return False
            End If

            i = i + 1

        End While

        Return True
    End Function

#End Region

End Class
#End Region
End Namespace
