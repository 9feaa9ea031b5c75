Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports bravovel.globals.shared.Misc
Imports bravovel.globals.win.Misc
Imports Xunit

Public Class MiscHelperTests

    <Fact>
    Public Sub VCardWrittenAndReadBack()
        ' The note contains a line break, so the round trip checks that a note of several lines is
        ' kept.
        Dim card As New clsVCard("Anna", "Muster", "c/o Firma", "Hauptstr. 1", "Berlin", "10115", "Deutschland",
                                 "030 1234", "030 5678", "anna@example.org", "0171 999", "http://example.org", "Zeile 1" & vbCrLf & "Zeile 2")
        Dim ms As New MemoryStream()
        card.save(ms)
        Dim text As String = System.Text.Encoding.UTF8.GetString(ms.ToArray())
        Assert.StartsWith("BEGIN:VCARD", text)
        Assert.Contains("END:VCARD", text)

        ' Reading asks whether the card comes from Outlook: the answer No is given on screen.
        Dim answer As New Timer With {.Interval = 100}
        ' Setting DialogResult on a modal form closes it with No.
        AddHandler answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If f.Modal Then f.DialogResult = DialogResult.No
                                    Next
                                End Sub
        ' Started before the reading constructor shows its question; Finally stops it even if
        ' reading throws.
        answer.Start()
        Dim back As clsVCard
        Try
            ' A new stream over the bytes, since the stream written above is positioned at its
            ' end.
            back = New clsVCard(New MemoryStream(ms.ToArray()))
        Finally
            answer.Stop()
        End Try
        ' The formatted name is the given and family name joined with a space.
        Assert.Equal("Anna Muster", back.FormattedName)
        Assert.Equal("Zeile 1" & vbCrLf & "Zeile 2", back.Note)
        Assert.Equal("Muster", back.FamilyName)
        Assert.Equal("Anna", back.GivenName)
        Assert.Equal("Hauptstr. 1", back.AddressStreet)
        Assert.Equal("Berlin", back.AddressCity)
        Assert.Equal("10115", back.AddressZipCode)
        Assert.Equal("Deutschland", back.AddressCountry)
        Assert.Equal("anna@example.org", back.Email)
        Assert.Equal("030 1234", back.Telephone)
        Assert.Equal("030 5678", back.Fax)
        Assert.Equal("0171 999", back.MobilePhone)
    End Sub

    <Fact>
    Public Sub HsbColorConvertsBothWaysAndGivesTheComplement()
        ' For 200, 40, 40 the red channel is the highest, so the hue is 0; the round trip gives
        ' back the same ARGB value.
        Dim hsb As New clsHSBColor(Color.FromArgb(255, 200, 40, 40))
        Assert.Equal(0.0F, hsb.Hue, 1)
        Dim back As Color = clsHSBColor.FromHSB(hsb)
        Assert.Equal(Color.FromArgb(255, 200, 40, 40).ToArgb(), back.ToArgb())
        ' Reds and greys (hue 0) get black or white, other hues move by half the circle.
        Assert.Equal(Color.Black.ToArgb(), clsHSBColor.GetComplementaryColor(Color.Red).Color.ToArgb())
        Assert.Equal(Color.White.ToArgb(), clsHSBColor.GetComplementaryColor(Color.DimGray).Color.ToArgb())
        ' Blue has hue 240; adding 180 gives 420, which wraps to 60, yellow.
        Assert.Equal(Color.Yellow.ToArgb(), clsHSBColor.GetComplementaryColor(Color.Blue).Color.ToArgb())
    End Sub

    ''' <summary>
    ''' A public class with public settable properties and a default constructor, as XML
    ''' serialisation needs.
    ''' </summary>
    Public Class Sample
        Public Property Name As String
        Public Property Zahl As Integer
    End Class

    <Fact>
    Public Sub FileHelpers()
        ' The ampersand and umlaut check that escaping survives the round trip.
        Dim xml As String = gsXMLSerialize(New Sample With {.Name = "Ä & B", .Zahl = 42})
        Dim back As Sample = CType(gsXMLDeSerialize(GetType(Sample), xml), Sample)
        Assert.Equal("Ä & B", back.Name)
        Assert.Equal(42, back.Zahl)

        ' A Guid name gives a file that no other run uses.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        ' The empty middle line must come back as an empty entry, not be dropped.
        Assert.True(gbWriteArrayListToFile(New ArrayList From {"eins", "", "drei"}, sFile))
        Assert.Equal(New ArrayList From {"eins", "", "drei"}, goReadArrayListFromFile(sFile))
        ' A missing file returns Nothing instead of throwing.
        Assert.Null(goReadArrayListFromFile(sFile & ".fehlt"))
        ' Writing into a folder that does not exist returns False instead of throwing.
        Assert.False(gbWriteArrayListToFile(New ArrayList, Path.Combine(sFile & ".dir", "x.txt")))

        Dim sTemp As String = gsGetTempFileByExtension(".pdf")
        Assert.EndsWith("tmp.pdf", sTemp)
        Assert.True(File.Exists(sTemp))
    End Sub

    <Fact>
    Public Sub FileOpenReportsTheShellsError()
        ' The Guid name makes sure the file does not exist, so the call returns 2 instead of
        ' opening anything.
        Assert.Equal(2, gFileOpen(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")))
    End Sub

    <Fact>
    Public Sub NullAndBooleanHelpers()
        Assert.Equal(5, Nz(Nothing, 5))
        Assert.Equal(5, Nz(DBNull.Value, 5))
        ' A string of blanks counts as empty and gets the default, but the 0 below is kept.
        Assert.Equal("x", Nz("  ", "x"))
        Assert.Equal(0, Nz(0, 5))
        Assert.True(gbIntToBool(1))
        Assert.True(gbIntToBool(-1))
        ' Only 1 and -1 count as true; 2 is false.
        Assert.False(gbIntToBool(2))
        ' True maps to -1, which reads back as true.
        Assert.Equal(-1, gnBoolToInt(True))
        Assert.Equal(0, gnBoolToInt(False))
        Assert.True(gbIntToBool(gnBoolToInt(True)))

        Assert.True(gbCheckTextIntValue("5", 1, 10))
        ' An empty text and a value with no bounds given both pass.
        Assert.True(gbCheckTextIntValue(""))
        Assert.True(gbCheckTextIntValue("-50"))
        ' The text passed as errorBounds becomes the exception's message.
        Dim ex As ArgumentException = Assert.Throws(Of ArgumentException)(Function() gbCheckTextIntValue("11", 1, 10, errorBounds:="zu groß"))
        Assert.Equal("zu groß", ex.Message)
        Assert.Throws(Of ArgumentException)(Function() gbCheckTextIntValue("abc", 1, 10))
    End Sub

    <Fact>
    Public Sub CloneObjectCopiesTheWholeGraph()
        Dim original As New List(Of List(Of String)) From {New List(Of String) From {"a"}}
        Dim copy As List(Of List(Of String)) = CType(goCloneObject(original), List(Of List(Of String)))
        ' Adding to the copied inner list leaves the original's inner list alone, so the inner
        ' lists were copied too.
        copy(0).Add("b")
        Assert.Single(original(0))
        Assert.Equal({"a", "b"}, copy(0))
    End Sub

End Class
