Imports System.IO
Imports bravovel.globals.shared.Misc
Imports Xunit

''' <summary>
''' Writes typed values into two sections of an XML config file and reads them back through a second
''' instance on the same path. It then removes a key and a section and checks the result with a
''' third instance. The fresh instances show that each change reaches the file rather than staying
''' in memory. A new GUID names the file in the temp folder, so separate runs do not share it.
''' </summary>
Public Class XmlConfigFileTests

    <Fact>
    Public Sub WriteReadBackSectionsKeysAndRemove()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        Dim cfg As New clsXMLConfigFile(sFile)
        Assert.True(cfg.bWriteString("Datenbank", "Server", "srv1"))
        Assert.True(cfg.bWriteInteger("Datenbank", "Port", 1433))
        Assert.True(cfg.bWriteFloat("Fenster", "Faktor", 1.5))
        Assert.True(cfg.bWriteBoolean("Fenster", "Maximiert", True))

        Dim back As New clsXMLConfigFile(sFile)
        Assert.Equal("srv1", back.sReadString("Datenbank", "Server", ""))
        Assert.Equal(1433, back.nReadInteger("Datenbank", "Port", 0))
        Assert.Equal(1.5, back.nReadFloat("Fenster", "Faktor", 0))
        Assert.True(back.bReadBoolean("Fenster", "Maximiert", False))
        ' A missing key or section yields the passed default instead of an exception.
        Assert.Equal("x", back.sReadString("Datenbank", "Fehlt", "x"))
        Assert.Equal(7, back.nReadInteger("Fehlt", "Port", 7))
        ' Sections and keys are sorted before comparing, so the order in the file does not matter.
        Assert.Equal({"Datenbank", "Fenster"}, back.sGetAllSections().OrderBy(Function(s) s))
        Assert.Equal({"Port", "Server"}, back("Datenbank").OrderBy(Function(s) s))

        Assert.True(back.bRemoveKey("Datenbank", "Port"))
        Assert.True(back.bRemoveSection("Fenster"))
        ' Removing a section that is already gone returns False.
        Assert.False(back.bRemoveSection("Fenster"))

        Dim again As New clsXMLConfigFile(sFile)
        Assert.Equal({"Datenbank"}, again.sGetAllSections())
        Assert.Equal({"Server"}, again("Datenbank"))
        ' The indexer throws for an unknown section, unlike the read methods, which fall back to a
        ' default.
        Assert.Throws(Of ArgumentException)(Function() again("Fenster"))
    End Sub

End Class
