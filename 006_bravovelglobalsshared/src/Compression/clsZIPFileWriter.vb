#Region " Imports "

Imports System
Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography

#End Region

Namespace Compression
#Region "clsZIPFileWriter" 
Friend Class clsZIPFileWriter

#Region " Private variables "

    ''' <summary>
    ''' The compressor for the current Add is created again on each call.
    ''' </summary>
    Private moZipStream As Stream
    Private moBaseStream As Stream
    ''' <summary>
    ''' Holds the position of the compressed-size field in the header just written. mPutNextHeader
    ''' sets it, and mWriteCompressedSizeCRC seeks back to it and then resets it to -1.
    ''' </summary>
    Private nOffset As Int64
    ''' <summary>
    ''' Must be set to 4 (Deflate) or 6 (GZip) through nMethod before calling Add.
    ''' </summary>
    Private mnMethod As Byte
    Private moMD5 As MD5CryptoServiceProvider
    ''' <summary>
    ''' Set by helpers that swallow their exceptions, so that Add can tell whether the header and
    ''' the data were actually written.
    ''' </summary>
    Private mbWriteFailed As Boolean

#End Region

#Region " Constructor "

    Public Sub New(ByVal oFileStream As Stream)
        moBaseStream = oFileStream
        moMD5 = New MD5CryptoServiceProvider
    End Sub

#End Region

    ''' <summary>
    ''' Writes the 3-byte archive header at offset 0 and leaves the stream at offset 3, where the
    ''' first entry belongs. Call it before any Add; CloseHeaders can correct the count later.
    ''' </summary>
    Public Sub WriteSuperHeader(ByVal nNumber As Int16, ByVal nMode As Byte)
        moBaseStream.Seek(0, SeekOrigin.Begin)
        mWriteLeInt16(nNumber)
        moBaseStream.WriteByte(nMode)
    End Sub

    ''' <summary>
    ''' Rewrites only the 2-byte count and then returns to the saved position, so the method byte
    ''' and any entries already written stay unchanged.
    ''' </summary>
    Private Sub mWriteSuperHeader(ByVal nNumber As Int16)
        Try
            Dim nPos As Int64
            nPos = moBaseStream.Position
            moBaseStream.Seek(0, SeekOrigin.Begin)
            mWriteLeInt16(nNumber)
            moBaseStream.Seek(nPos, SeekOrigin.Begin)
        Catch i As IO.IOException
            RaiseEvent ZipWriterError(Me, "An IO error has occured")
        Catch x As ArgumentException
            RaiseEvent ZipWriterError(Me, "Attempted to seek before the beginning")
        End Try
    End Sub

#Region " Private Subs "

    Private Sub mWriteBytes(ByVal value As Byte())
        Dim f As Byte
        For Each f In value
            moBaseStream.WriteByte(f)
        Next
  
    End Sub
    ''' <summary>
    ''' Negative values are mapped to their unsigned 16-bit equivalent so both bytes can be split
    ''' with shifts: -2 becomes 65534 and is written as FE FF, while 4660 is written as 34 12.
    ''' </summary>
    Private Sub mWriteLeInt16(ByVal value As Int16)
        Dim nWord1 As UInt16

        If value < 0 Then
            nWord1 = 2 ^ 16 + value
            moBaseStream.WriteByte(Convert.ToByte(nWord1 And 255))
            moBaseStream.WriteByte(Convert.ToByte(nWord1 >> 8))
        Else
            moBaseStream.WriteByte(Convert.ToByte(value And 255))
            moBaseStream.WriteByte(Convert.ToByte(value >> 8))
        End If
    End Sub
    ''' <summary>
    ''' Writes two 16-bit halves, low half first, to match the reader's mnReadLeInt32. The low half
    ''' is reinterpreted with the same bits: 0x0001FFFF gives 65535, which becomes -1 (FF FF),
    ''' followed by 1 (01 00).
    ''' </summary>
    Private Sub mWriteLeInt32(ByVal value As Int32)
        Dim nWord1 As UInt16 = value And 65535
        Dim TempWord As Int16

        If nWord1 > 2 ^ 15 - 1 Then
            TempWord = -(2 ^ 16 - nWord1)
        Else
            TempWord = nWord1
        End If

        Me.mWriteLeInt16(TempWord)
        Me.mWriteLeInt16(Convert.ToInt16(value >> 16))
    End Sub


#End Region

    Public Event ZipWriterError(ByVal Sender As Object, ByVal sMessage As String)

    ''' <summary>
    ''' The compressed size and the digest are not known yet, so the entry's current values are
    ''' written as placeholders and patched later. The placeholder digest must be 16 bytes long and
    ''' nNameLength must equal the ASCII byte count of the name, or the header will not span 30
    ''' bytes plus the name as the reader expects.
    ''' </summary>
    Private Sub mPutNextHeader(ByVal oEntry As clsZIPFileEntry)
        Try
            mWriteLeInt32(oEntry.nSize)
            nOffset = moBaseStream.Position
            mWriteLeInt32(oEntry.nCompressedSize)
            mWriteBytes(oEntry.nCrc)
            mWriteLeInt32(oEntry.nDosTime)
            mWriteLeInt16(oEntry.nNameLength)
            Dim data As Byte() = mnConvertToArray(oEntry.sName)
            moBaseStream.Write(data, 0, data.Length)
        Catch i As IO.IOException
            RaiseEvent ZipWriterError(Me, "An IO error has occured")
            mbWriteFailed = True
        Catch x As ArgumentException
            RaiseEvent ZipWriterError(Me, "Attempted to seek before the beginning")
            mbWriteFailed = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole source file into memory, compresses it into a buffer, appends the result
    ''' after the header and then patches the header with the compressed length and its MD5.
    ''' </summary>
    Private Sub mWriteCompressedFile(ByVal oStream As FileStream, ByVal entry As clsZIPFileEntry)
        Dim output As New MemoryStream

        Try
            If mnMethod = 4 Then
                ' Passing leaveOpen True keeps output readable after the compressor is closed.
                moZipStream = New DeflateStream(output, CompressionMode.Compress, True)
            ElseIf mnMethod = 6 Then
                moZipStream = New GZipStream(output, CompressionMode.Compress, True)
            End If

            Dim nBuf(oStream.Length - 1) As Byte
            oStream.Read(nBuf, 0, nBuf.Length)
            moZipStream.Write(nBuf, 0, nBuf.Length)
            ' Closing flushes the final compressed block, and output.Length is complete only after
            ' that.
            moZipStream.Close()

            Dim data As Byte() = New Byte(output.Length - 1) {}

            output.Seek(0, SeekOrigin.Begin)
            output.Read(data, 0, data.Length)
            moBaseStream.Write(data, 0, data.Length)
            ' The digest covers the compressed bytes, which is what the reader checks before it
            ' inflates them.
            mWriteCompressedSizeCRC(output.Length, nComputeMD5(data), entry)
        Catch i As IO.IOException
            RaiseEvent ZipWriterError(Me, "An IO error has occured")
            mbWriteFailed = True
        Catch x As ArgumentException
            RaiseEvent ZipWriterError(Me, "Attempted to seek before the beginning")
            mbWriteFailed = True
        Finally
            output.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Needs the nOffset set by mPutNextHeader for this same entry. Seeking to the end afterwards
    ''' lets the next Add append after this entry.
    ''' </summary>
    Private Sub mWriteCompressedSizeCRC(ByVal Value As Int32, ByVal Crc As Byte(), ByVal oEntry As clsZIPFileEntry)
        Try
            oEntry.nCompressedSize = Value
            oEntry.nCrc = Crc
            moBaseStream.Seek(Me.nOffset, System.IO.SeekOrigin.Begin)
            mWriteLeInt32(oEntry.nCompressedSize)
            mWriteBytes(Crc)
            nOffset = -1
            'restores the last position.
            moBaseStream.Seek(0, SeekOrigin.End)
        Catch i As IO.IOException
            RaiseEvent ZipWriterError(Me, "An IO error has occured")
            mbWriteFailed = True
        Catch x As ArgumentException
            RaiseEvent ZipWriterError(Me, "Argument invalid")
            mbWriteFailed = True
        End Try
    End Sub

#Region " Helper functions "

    Private Function mnConvertToArray(ByVal name As String) As Byte()
        Return Text.Encoding.ASCII.GetBytes(name)
    End Function

#End Region

    ''' <summary>
    ''' Call this after the last Add or Remove so that the reader walks the correct number of
    ''' entries.
    ''' </summary>
    Public Sub CloseHeaders(ByVal nFilesCount As Int16)
        mWriteSuperHeader(nFilesCount)
    End Sub

    ''' <summary>
    ''' sName serves both as the path opened on disk and as the name stored in the header.
    ''' mbWriteFailed is reset and then checked after each step, because the helpers report errors
    ''' only through the event.
    ''' </summary>
    Public Sub Add(ByVal oEntry As clsZIPFileEntry)
        Dim oFile As FileStream = Nothing

        If mnMethod <> 4 AndAlso mnMethod <> 6 Then
            RaiseEvent ZipWriterError(Me, "Compression method invalid")
            Return
        End If

        Try
            oFile = File.OpenRead(oEntry.sName)
            oEntry.nSize = CInt(oFile.Length)
            oEntry.dtModifiedDateTime = File.GetLastWriteTime(oEntry.sName)
            mbWriteFailed = False
            ' write file header
            mPutNextHeader(oEntry)
            If mbWriteFailed Then Return
            ' write file data
            mWriteCompressedFile(oFile, oEntry)
            If Not mbWriteFailed Then gsZipStatusMessage = "Added files to the archive."
        Catch xe As ArgumentOutOfRangeException
            RaiseEvent ZipWriterError(Me, "Argument invalid")
        Catch x As ArgumentException
            RaiseEvent ZipWriterError(Me, "Filename invalid")
        Catch y As FileNotFoundException
            RaiseEvent ZipWriterError(Me, "File not found")
        Catch i As IO.IOException
            RaiseEvent ZipWriterError(Me, "An IO error has occured")
        Catch o As OutOfMemoryException
            RaiseEvent ZipWriterError(Me, "Running out of memory")
        Catch z As UnauthorizedAccessException
            RaiseEvent ZipWriterError(Me, "File not found")
        Finally
            If oFile IsNot Nothing Then
                oFile.Close()
            End If
        End Try
    End Sub

    Public Property nMethod() As Byte
        Get
            Return mnMethod
        End Get
        Set(ByVal value As Byte)
            mnMethod = value
        End Set
    End Property

    Public Function nComputeMD5(ByVal input As Byte()) As Byte()
        Return moMD5.ComputeHash(input)
    End Function

    ''' <summary>
    ''' Removes the entry whose header starts at jump by moving everything after it down over it and
    ''' then truncating. With jump 3, a 10-byte name and 100 compressed bytes, 140 bytes are
    ''' removed, the tail starting at 143 moves to 3 and the length shrinks by 140. The header count
    ''' is not changed here.
    ''' </summary>
    Public Sub Remove(ByVal jump As Int64, ByVal oEntry As clsZIPFileEntry)
        Try
            Dim nSize, cFileLength As Int64

            'nSize : total bytes to remove in our local file header
            nSize = 30 + oEntry.nNameLength + oEntry.nCompressedSize
            'seek to the header part
            moBaseStream.Seek(jump + nSize, SeekOrigin.Begin)
            cFileLength = (moBaseStream.Length - nSize) - jump

            ' The whole tail after the entry is held in memory and read with a single Read.
            Dim buffer(cFileLength - 1) As Byte
            moBaseStream.Read(buffer, 0, cFileLength)
            moBaseStream.Seek(jump, SeekOrigin.Begin)
            moBaseStream.Write(buffer, 0, cFileLength)
            moBaseStream.SetLength(moBaseStream.Length - (nSize))
            gsZipStatusMessage = "Removed successfully"

        Catch x As ArgumentException
            RaiseEvent ZipWriterError(Me, "Filename invalid")
        Catch i As IO.IOException
            RaiseEvent ZipWriterError(Me, "An IO error has occured")
        End Try
    End Sub

End Class
#End Region
End Namespace
