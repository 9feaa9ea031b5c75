Imports System.IO
Imports bravovel.globals.shared.Compression
Imports Xunit

''' <summary>
''' Checks the archive class through creating an archive with a chosen compression method, adding
''' files, and reopening it. It then looks entries up, extracts one or all of them, and removes one.
''' Files go into fresh temp folders whose paths use backslashes and end with one, so names can be
''' appended by plain concatenation. Extraction writes into a subfolder named after the archive
''' without its extension, which is why results are read from "pack\". Some failures are reported
''' through the ZipError event and others as exceptions.
''' </summary>
Public Class ZipFileTests

    ' The archive classes build paths with backslashes (MONO_IOMAP maps them on Linux).
    Private Shared Function NewFolder() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "zip" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        ' Forward slashes from the temp path are replaced, so every path handed to the archive
        ' uses one separator style.
        Return sDir.Replace("/", "\") & "\"
    End Function

    Private Shared Function WriteFile(sDir As String, sName As String, sText As String) As String
        File.WriteAllText(sDir & sName, sText)
        Return sDir & sName
    End Function

    <Theory>
    <InlineData(4)>
    <InlineData(6)>
    Public Sub CreateAddListExtractAndRemove(nMethod As Byte)
        Dim sDir As String = NewFolder()
        ' 500 repeated characters compress well, which the size check on entry 0 relies on.
        Dim sA As String = WriteFile(sDir, "a.txt", New String("a"c, 500) & "Ende A")
        Dim sB As String = WriteFile(sDir, "b.txt", "Inhalt B")
        Dim sZip As String = sDir & "pack.upk"

        Dim oZip As New clsZIPFile(sZip, nMethod, FileMode.Create)
        oZip.oAdd(sA)
        oZip.oAdd(sB)
        Assert.Equal(2, oZip.oEntries.Count)
        Assert.True(oZip.oEntries(0).nCompressedSize < oZip.oEntries(0).nSize)
        oZip.Close()

        oZip = New clsZIPFile(sZip)
        Assert.Equal(nMethod, oZip.nCompressionMethod)
        Assert.Equal(2, oZip.oEntries.Count)
        ' The lookup by full path ignores case and returns the entry index, here 1 for the second
        ' file added; a name not in the archive gives -1.
        Assert.Equal(1, oZip.nCheckFileExists(sB.ToUpper()))
        Assert.Equal(-1, oZip.nCheckFileExists("c.txt"))

        Dim sOut As String = NewFolder()
        ' Extract takes the entry index and a target folder.
        oZip.Extract(1, sOut)
        Assert.Equal("Inhalt B", File.ReadAllText(sOut & "pack\b.txt"))
        oZip.ExtractAll(sOut)
        Assert.Equal(New String("a"c, 500) & "Ende A", File.ReadAllText(sOut & "pack\a.txt"))

        ' Removing entry 0 leaves b.txt, which sits at index 0 after reopening.
        oZip.Remove(0)
        Assert.Equal(1, oZip.oEntries.Count)
        oZip.Close()

        oZip = New clsZIPFile(sZip)
        Assert.Equal(1, oZip.oEntries.Count)
        Dim sOut2 As String = NewFolder()
        oZip.Extract(0, sOut2)
        Assert.Equal("Inhalt B", File.ReadAllText(sOut2 & "pack\b.txt"))
        oZip.Close()
    End Sub

    <Fact>
    Public Sub TheArchiveItselfAndADamagedEntryAreRefused()
        Dim sDir As String = NewFolder()
        Dim sA As String = WriteFile(sDir, "a.txt", "Inhalt A")
        Dim sZip As String = sDir & "pack.upk"
        Dim errors As New List(Of String)

        Dim oZip As New clsZIPFile(sZip, 4, FileMode.Create)
        AddHandler oZip.ZipError, Sub(sender, msg) errors.Add(msg)
        ' Adding the archive to itself is refused: oAdd returns Nothing and raises ZipError
        ' exactly once.
        Assert.Null(oZip.oAdd(sZip))
        Assert.Single(errors)
        oZip.oAdd(sA)
        oZip.Close()

        ' Damage the last byte of the compressed data: the checksum no longer fits.
        Dim bytes As Byte() = File.ReadAllBytes(sZip)
        bytes(bytes.Length - 1) = bytes(bytes.Length - 1) Xor CByte(&HFF)
        File.WriteAllBytes(sZip, bytes)

        oZip = New clsZIPFile(sZip)
        AddHandler oZip.ZipError, Sub(sender, msg) errors.Add(msg)
        Dim sOut As String = NewFolder()
        ' A bad checksum raises ZipError instead of throwing, and no output file is left behind.
        oZip.Extract(0, sOut)
        oZip.Close()
        Assert.Equal("ZipReader: Checksum error", errors.Last())
        Assert.False(File.Exists(sOut & "pack\a.txt"))

        ' A file that is no archive of this format is refused, not read.
        Dim sBad As String = WriteFile(sDir, "bad.upk", "kein Archiv")
        ' A file that is not an archive makes the constructor throw rather than report through
        ' ZipError.
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() New clsZIPFile(sBad))
    End Sub

    <Fact>
    Public Sub AFailedAddAddsNothing()
        Dim sDir As String = NewFolder()
        Dim oZip As New clsZIPFile(sDir & "pack.upk", 4, FileMode.Create)
        oZip.oAdd(WriteFile(sDir, "a.txt", "Inhalt A"))
        ' A missing source file adds no entry, so after reopening only a.txt is present.
        oZip.oAdd(sDir & "fehlt.txt")
        oZip.Close()

        oZip = New clsZIPFile(sDir & "pack.upk")
        Assert.Single(oZip.oEntries)
        Dim sOut As String = NewFolder()
        oZip.ExtractAll(sOut)
        oZip.Close()
        Assert.Equal("Inhalt A", File.ReadAllText(sOut & "pack\a.txt"))
    End Sub

End Class
