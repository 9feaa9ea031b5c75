' Holds three independent classes: an alpha-hue-saturation-brightness color that converts to and
' from System.Drawing.Color, a list entry pairing display text with data, and a vCard model. The
' color class stores clamped channels and rebuilds an RGB Color on every read of Color or
' Luminance, so edits through the setters or the Modify methods show up immediately. The vCard
' class keeps a flat list of Item entries, each holding a property name, parameters and ';'-split
' values. It fills that list either from constructor arguments or by parsing a stream, and lookups
' search the list by upper-case name.
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Namespace Misc
	''' <summary>
	''' Hue is in degrees 0..360, and Saturation and Brightness are 0..1. Brightness holds the
	''' (max+min)/2 lightness from Color.GetBrightness, and FromHSB turns it back with the matching
	''' HSL formula.
	''' </summary>
	Public Class clsHSBColor
		Private miA As Integer
		Private mnH As Single
		Private mnS As Single
		Private mnB As Single

		Public Sub New()
			' Black gives A=255 and H=S=B=0.
			Me.New(Color.Black)
		End Sub

		Public Sub New(ByVal h As Single, ByVal s As Single, ByVal b As Single)
			Me.New(255, h, s, b)
		End Sub

		''' <summary>
		''' Hue, saturation and brightness are clamped here, but alpha is stored as given; only the
		''' A setter clamps it to 0..255.
		''' </summary>
		Public Sub New(ByVal a As Integer, ByVal h As Single, ByVal s As Single, ByVal b As Single)
			miA = a
			mnH = Math.Min(Math.Max(h, 0), 360)
			mnS = Math.Min(Math.Max(s, 0), 1)
			mnB = Math.Min(Math.Max(b, 0), 1)
		End Sub

		Public Sub New(ByVal KnownColor As KnownColor)
			Me.New(Color.FromKnownColor(KnownColor))
		End Sub

		Public Sub New(ByVal Color As Color)
			' Color.GetHue returns 0 for any grey, so greys always get Hue 0 and Saturation 0.
			Dim HSBColor As clsHSBColor = FromColor(Color)
			Me.miA = HSBColor.A
			Me.mnH = HSBColor.Hue
			Me.mnS = HSBColor.Saturation
			Me.mnB = HSBColor.Brightness
		End Sub

		Public Property A() As Integer
			Get
				Return miA
			End Get
			Set(ByVal value As Integer)
				' Each setter clamps to its range instead of throwing, so out-of-range arithmetic
				' in the Modify methods is absorbed here.
				miA = Math.Min(Math.Max(value, 0), 255)
			End Set
		End Property

		Public Property Hue() As Single
			Get
				Return mnH
			End Get
			Set(ByVal value As Single)
				mnH = Math.Min(Math.Max(value, 0), 360)
			End Set
		End Property

		Public Property Saturation() As Single
			Get
				Return mnS
			End Get
			Set(ByVal value As Single)
				mnS = Math.Min(Math.Max(value, 0), 1)
			End Set
		End Property

		Public Property Brightness() As Single
			Get
				Return mnB
			End Get
			Set(ByVal value As Single)
				mnB = Math.Min(Math.Max(value, 0), 1)
			End Set
		End Property

		Public ReadOnly Property Luminance() As Single
			Get
				Dim oColor As Color = Me.Color
				' The weights sum to 100, so the result runs from 0 to 100, not 0 to 255. For
				' example, white gives 100, black 0 and pure red (255,0,0) gives 30.
				' GetComplementaryColor compares against its Threshold and its 50 split in these
				' units.
				Return CSng((30 * oColor.R + 59 * oColor.G + 11 * oColor.B) / 255)
			End Get
		End Property

		Public ReadOnly Property Color() As Color
			Get
				Return FromHSB(Me)
			End Get
		End Property

		''' <summary>
		''' GetComplementaryColor changes the Hue, Saturation and Brightness of the object it
		''' receives, and this passes Me, so the instance itself is altered unless its Hue is 0.
		''' </summary>
		Public Function Complementary() As clsHSBColor
			Return GetComplementaryColor(Me)
		End Function

		Public Function Complementary(ByVal Threshold As Integer) As clsHSBColor
			Return GetComplementaryColor(Me, Threshold)
		End Function

		Public Sub ModifyHue(ByVal Hue As Single)
			' Multiplies rather than adds, then the setter clamps: Hue 200 with factor 2 gives
			' 400, which is stored as 360.
			Me.Hue *= Hue
		End Sub
		Public Sub ModifySaturation(ByVal Saturation As Single)
			Me.Saturation *= Saturation
		End Sub
		Public Sub ModifyBrightness(ByVal Brightness As Single)
			Me.Brightness *= Brightness
		End Sub


		''' <summary>
		''' Accepts clsHSBColor, Color or KnownColor on either side, turning KnownColor into Color
		''' first. Two plain Colors, or any other types, give False.
		''' </summary>
		Public Overloads Shared Function Equals(ByVal objA As Object, ByVal objB As Object) As Boolean
			Dim equal As Boolean = False
			If TypeOf objA Is KnownColor Then objA = Color.FromKnownColor(CType(objA, System.Drawing.KnownColor))
			If TypeOf objB Is KnownColor Then objB = Color.FromKnownColor(CType(objB, System.Drawing.KnownColor))

			If TypeOf objA Is clsHSBColor And TypeOf objB Is clsHSBColor Then
				' Exact Single comparison of all four channels; And evaluates every operand.
				equal = CType(objA, clsHSBColor).Hue = CType(objB, clsHSBColor).Hue And CType(objA, clsHSBColor).Saturation = CType(objB, clsHSBColor).Saturation And CType(objA, clsHSBColor).Brightness = CType(objB, clsHSBColor).Brightness And CType(objA, clsHSBColor).A = CType(objB, clsHSBColor).A

			ElseIf TypeOf objA Is Color And TypeOf objB Is clsHSBColor Then
				' objB is typed Object, so .Color is resolved by late binding at run time; the HSB
				' side is converted to RGB and compared with Color.Equals.
				equal = objB.Color.Equals(objA)

			ElseIf TypeOf objA Is clsHSBColor And TypeOf objB Is Color Then
				equal = objA.Color.Equals(objB)

			End If

			Return equal
		End Function

		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			' Resolves to the shared two-argument overload above.
			Return Equals(Me, obj)
		End Function

		Public Overrides Function ToString() As String
			' Produces "A;H;S;B", with the numbers formatted by the default string conversion.
			Return miA & ";" & mnH & ";" & mnS & ";" & mnB
		End Function

		Public Shared Function FromHSB(ByVal HSBColor As clsHSBColor) As Color
			'A 1% rounding error in each channel can lead to a completely different color
			'(especially because the starting color is grey this error can not be avoided).
			Dim rgb As Color = Color.FromArgb(HSBColor.A, CInt((HSBColor.Brightness * 255)), CInt((HSBColor.Brightness * 255)), CInt((HSBColor.Brightness * 255)))

			' With zero saturation the grey built above is kept: every channel is Brightness*255.
			If HSBColor.Saturation <> 0 Then
				Dim fMax As Single, fMin As Single

				' HSL helper values: fMax is the largest channel and fMin the smallest, both 0..1.
				' For H=0, S=1, B=0.5 this gives fMax=1 and fMin=0.
				fMax = IIf(HSBColor.Brightness <= 0.5, HSBColor.Brightness * (1 + HSBColor.Saturation), HSBColor.Brightness + HSBColor.Saturation - HSBColor.Brightness * HSBColor.Saturation)
				fMin = 2 * HSBColor.Brightness - fMax

				Dim iHue As Single = HSBColor.Hue / 360


				' Offsets of +1/3, 0 and -1/3 turn for red, green and blue. Each is wrapped into
				' 0..1 and then mapped by the piecewise ramp below.
				Dim T As Double() = New Double() {iHue + (1 / 3), iHue, iHue - (1 / 3)}
				Dim RGB2 As Double() = New Double(2) {}
				Dim i As Integer = 0
				Do While i <= 2
					If T(i) < 0 Then
						T(i) += 1
					End If

					If T(i) > 1 Then
						T(i) -= 1
					End If

					' Rising, flat-top, falling and flat-bottom segments. For pure red, T = {1/3,
					' 0, 2/3} gives red = fMax = 1, green = fMin + 0 = 0 and blue = fMin = 0, so
					' the result is (255,0,0).
					If T(i) < (1 / 6) Then
						RGB2(i) = fMin + (((fMax - fMin) * 6) * T(i))
					ElseIf T(i) < 0.5 Then
						RGB2(i) = fMax
					ElseIf T(i) < (2 / 3) Then
						RGB2(i) = fMin + (((fMax - fMin) * 6) * ((2 / 3) - T(i)))
					Else
						RGB2(i) = fMin
					End If
					i += 1
				Loop

				rgb = Color.FromArgb(HSBColor.A, Convert.ToInt32(RGB2(0) * 255), Convert.ToInt32(RGB2(1) * 255), Convert.ToInt32(RGB2(2) * 255))
			End If

			Return rgb
		End Function
		Public Shared Function FromColor(ByVal Color As Color) As clsHSBColor
			' Alpha comes from the Color, unlike FromKnownColor, which always uses 255.
			Return New clsHSBColor(Color.A, Color.GetHue(), Color.GetSaturation(), Color.GetBrightness())
		End Function
		Public Shared Function FromKnownColor(ByVal KnownColor As KnownColor) As clsHSBColor
			' Uses the three-argument constructor, so alpha is 255 whatever the known color's own
			' alpha is.
			Return New clsHSBColor(Color.FromKnownColor(KnownColor).GetHue(), Color.FromKnownColor(KnownColor).GetSaturation(), Color.FromKnownColor(KnownColor).GetBrightness())
		End Function

		''' <summary>
		''' Each shared Set and Modify helper converts to HSB, changes one channel through its
		''' clamping setter, and converts back to RGB.
		''' </summary>
		Public Shared Function SetHue(ByVal Color As Color, ByVal Hue As Single) As Color
			Dim HSBColor As clsHSBColor = FromColor(Color)
			HSBColor.Hue = Hue
			Return HSBColor.Color
		End Function
		Public Shared Function ModifyHue(ByVal Color As Color, ByVal Hue As Single) As Color
			Dim HSBColor As clsHSBColor = FromColor(Color)
			HSBColor.Hue *= Hue
			Return HSBColor.Color
		End Function
		Public Shared Function SetSaturation(ByVal Color As Color, ByVal Saturation As Single) As Color
			Dim HSBColor As clsHSBColor = FromColor(Color)
			HSBColor.Saturation = Saturation
			Return HSBColor.Color
		End Function
		Public Shared Function ModifySaturation(ByVal Color As Color, ByVal Saturation As Single) As Color
			Dim HSBColor As clsHSBColor = FromColor(Color)
			HSBColor.Saturation *= Saturation
			Return HSBColor.Color
		End Function
		Public Shared Function SetBrightness(ByVal Color As Color, ByVal Brightness As Single) As Color
			Dim HSBColor As clsHSBColor = FromColor(Color)
			HSBColor.Brightness = Brightness
			Return HSBColor.Color
		End Function
		Public Shared Function ModifyBrightness(ByVal Color As Color, ByVal Brightness As Single) As Color
			Dim HSBColor As clsHSBColor = FromColor(Color)
			HSBColor.Brightness *= Brightness
			Return HSBColor.Color
		End Function

		Public Shared Function GetComplementaryColor(ByVal Color As Color) As clsHSBColor
			Return GetComplementaryColor(FromColor(Color))
		End Function
		Public Shared Function GetComplementaryColor(ByVal Color As Color, ByVal Threshold As Integer) As clsHSBColor
			Return GetComplementaryColor(FromColor(Color), Threshold)
		End Function
		Public Shared Function GetComplementaryColor(ByVal HSBColor As clsHSBColor) As clsHSBColor
			' The default threshold is 30 luminance points on the 0..100 scale.
			Return GetComplementaryColor(HSBColor, 30)
		End Function
		Public Shared Function GetComplementaryColor(ByVal HSBColor As clsHSBColor, ByVal Threshold As Integer) As clsHSBColor
			Dim temp As Color

			' Greys, and any color whose hue is exactly 0 such as pure red, take this branch: dark
			' inputs get white and the rest get black, with alpha kept.
			If HSBColor.Hue = 0 Then
				If HSBColor.Brightness < 0.5 Then
					temp = Color.FromArgb(HSBColor.A, 255, 255, 255)
				Else
					temp = Color.FromArgb(HSBColor.A, 0, 0, 0)
				End If
			Else
				' Luminance is measured before the hue rotation, so the loop compares the new
				' color against the original one.
				Dim luminance As Single = HSBColor.Luminance

				' Rotates to the opposite hue: 300 becomes 120, and 90 becomes 270.
				HSBColor.Hue = (HSBColor.Hue + 180) Mod 360

				' Runs at most 20 adjustments and stops as soon as the luminance gap reaches
				' Threshold.
				For i As Integer = 1 To 20
					If Math.Abs(HSBColor.Luminance - luminance) < Threshold Then
						' A dark original is pushed lighter and less saturated; a light original
						' is pushed darker and more saturated.
						If luminance <= 50 Then
							HSBColor.Saturation -= 0.05
							If HSBColor.Saturation < 0 Then HSBColor.Saturation += 0.05
							HSBColor.Brightness += 0.1
							If HSBColor.Brightness > 1 Then HSBColor.Brightness = 1
						Else
							HSBColor.Saturation += 0.05
							If HSBColor.Saturation > 1 Then HSBColor.Saturation = 1
							HSBColor.Brightness -= 0.05
							' Brightness never drops below 0.1 here: 0.12 minus 0.05 gives 0.07,
							' which is raised to 0.1.
							If HSBColor.Brightness < 0.1 Then HSBColor.Brightness = 0.1
						End If
					Else
						Exit For
					End If
				Next
				temp = HSBColor.Color
			End If

			' Going through the Color constructor recomputes all four channels from the RGB
			' result.
			Return New clsHSBColor(temp)
		End Function
	End Class

	''' <summary>
	''' A display entry whose text is shown via ToString, with ItemData and Tag carrying arbitrary
	''' attached objects.
	''' </summary>
	Public Class clsListItem
		Private moItemData As Object
		Private msItemText As String
		Private moTag As Object

		''' <summary>Initialisiert eine neue Instanz des clsListItem-Objekts</summary>
		Public Sub New()
			moItemData = Nothing
			msItemText = ""
			moTag = Nothing
		End Sub

		''' <summary>Initialisiert eine neue Instanz des clsListItem-Objekts</summary>
		Public Sub New(ByVal sItemText As String)
			moItemData = Nothing
			msItemText = sItemText
			moTag = Nothing
		End Sub

		''' <summary>Initialisiert eine neue Instanz des clsListItem-Objekts</summary>
		Public Sub New(ByVal oItemData As Object)
			moItemData = oItemData
			msItemText = ""
			moTag = Nothing
		End Sub

		''' <summary>Initialisiert eine neue Instanz des clsListItem-Objekts</summary>
		Public Sub New(ByVal sItemText As String, ByVal oItemData As Object)
			' Tag is left at its default Nothing.
			moItemData = oItemData
			msItemText = sItemText
		End Sub

		''' <summary>Gibt die Daten des Eintrags zurück oder legt sie fest</summary>
		Public Property ItemData() As Object
			Get
				ItemData = moItemData
			End Get
			Set(ByVal Value As Object)
				moItemData = Value
			End Set
		End Property

		''' <summary>Gibt den Text des Eintrags zurück oder legt ihn fest</summary>
		Public Property ItemText() As String
			Get
				ItemText = msItemText
			End Get
			Set(ByVal Value As String)
				msItemText = Value
			End Set
		End Property

		''' <summary>Gibt das Tag zurück oder legt es fest</summary>
		Public Property Tag() As Object
			Get
				Tag = moTag
			End Get
			Set(ByVal Value As Object)
				moTag = Value
			End Set
		End Property

		''' <summary>Gibt eine Zeichenfolge zurück, die das aktuelle Objekt darstellt.</summary>
		Public Overrides Function ToString() As String
			' When no text was given, the attached data's own ToString is shown instead.
			If msItemText.Equals(String.Empty) Then
				ToString = moItemData.ToString
			Else
				ToString = msItemText
			End If
		End Function
	End Class


	''' <summary>
	''' Read-only accessors over a list of vCard properties. Each accessor returns "" when its
	''' property is missing.
	''' </summary>
	Public Class clsVCard

		''' <summary>
		''' Filled by one of the constructors and only read afterwards; names inside are stored
		''' upper case.
		''' </summary>
		Private items As ICollection(Of Item)

		Public ReadOnly Property FormattedName() As String
			Get
				If getItem("FN") IsNot Nothing Then Return getItem("FN").Value
				Return ""
			End Get
		End Property

		Public ReadOnly Property FamilyName() As String
			Get
				' "N" is written as "family;given", so index 0 is the family name.
				If getItem("N") IsNot Nothing Then Return getItem("N").Values(0)
				Return ""
			End Get
		End Property

		Public ReadOnly Property GivenName() As String
			Get
				Dim name As Item = getItem("N")

				' Joins the given name and, if present, the next component with a space.
				If name IsNot Nothing AndAlso name.Values.GetUpperBound(0) >= 1 Then
					Dim s As String = name.Values(1)
					If name.Values.GetUpperBound(0) >= 2 Then s &= " " & name.Values(2)
					Return s
				End If

				Return ""
			End Get
		End Property

		Public ReadOnly Property AddressExtended() As String
			Get
				Dim adress As Item = getItem("ADR")
				' Requires at least seven components, matching the layout that the constructor
				' writes.
				If adress IsNot Nothing AndAlso adress.Values.GetLength(0) >= 7 Then
					Return adress.Values(1)
				End If
				Return ""
			End Get
		End Property

		Public ReadOnly Property AddressStreet() As String
			Get
				Dim adress As Item = getItem("ADR")
				If adress IsNot Nothing AndAlso adress.Values.GetLength(0) >= 7 Then
					Return adress.Values(2)
				End If
				Return ""
			End Get
		End Property

		Public ReadOnly Property AddressCity() As String
			Get
				Dim adress As Item = Me.getItem("ADR")
				If adress IsNot Nothing AndAlso adress.Values.GetLength(0) >= 7 Then
					Return adress.Values(3)
				End If
				Return ""
			End Get
		End Property

		Public ReadOnly Property AddressZipCode() As String
			Get
				Dim adress As Item = getItem("ADR")
				If adress IsNot Nothing AndAlso adress.Values.GetLength(0) >= 7 Then
					Return adress.Values(5)
				End If
				Return ""
			End Get
		End Property

		Public ReadOnly Property AddressCountry() As String
			Get
				Dim adress As Item = getItem("ADR")
				If adress IsNot Nothing AndAlso adress.Values.GetLength(0) >= 7 Then
					Return adress.Values(6)
				End If
				Return ""
			End Get
		End Property

		Public ReadOnly Property Email() As String
			Get
				If getItem("EMAIL") IsNot Nothing Then Return getItem("EMAIL").Value
				Return ""
			End Get
		End Property

		Public ReadOnly Property Url() As String
			Get
				If getItem("URL") IsNot Nothing Then Return getItem("URL").Value
				Return ""
			End Get
		End Property

		Public ReadOnly Property Telephone() As String
			Get
				' getItem prefers a "TEL" entry tagged PREF, which is the tel argument when the
				' first constructors are used.
				If getItem("TEL") IsNot Nothing Then Return getItem("TEL").Value
				Return ""
			End Get
		End Property

		Public ReadOnly Property Fax() As String
			Get
				' Matches only an entry whose parameters contain exactly "FAX", so a parsed
				' parameter such as "TYPE=FAX" is not found.
				Dim itm As Item = getItem("TEL", "FAX")
				If itm IsNot Nothing Then Return itm.Value
				Return ""
			End Get
		End Property

		Public ReadOnly Property MobilePhone() As String
			Get
				Dim itm As Item = Me.getItem("TEL", "CELL")
				If itm IsNot Nothing Then
					Return itm.Value
				End If
				Return ""
			End Get
		End Property

		Public ReadOnly Property Note() As String
			Get
				Dim itm As Item = getItem("NOTE")
				If itm IsNot Nothing Then Return itm.Value
				Return ""
			End Get
		End Property

		Public Sub New(ByVal givenName As String, ByVal familyName As String, ByVal extendedName As String, ByVal street As String, ByVal city As String, ByVal zipCode As String, ByVal country As String, ByVal tel As String, ByVal fax As String, ByVal mail As String, ByVal mobile As String, ByVal url As String)
			Me.New(givenName, familyName, extendedName, street, city, zipCode, country, tel, fax, mail, mobile, url, "")
		End Sub

		Public Sub New(ByVal givenName As String, ByVal familyName As String, ByVal extendedName As String, ByVal street As String, ByVal city As String, ByVal zipCode As String, ByVal country As String, ByVal tel As String, ByVal fax As String, ByVal mail As String, ByVal mobile As String, ByVal url As String, ByVal note As String)
			items = New List(Of Item)()

			Dim fn As String
			' The formatted name is "given family", or the family name alone when no given name is
			' passed.
			If Not givenName.Equals("") Then
				fn = givenName & " " & familyName
			Else
				fn = familyName
			End If

			Me.addItem("FN", "", fn)
			Me.addItem("N", "", familyName & ";" & givenName)
			' For example, ext "c/o", street "Main 1", city "Town", zip "123", country "X" gives
			' ";c/o;Main 1;Town;;123;X". Split on ';', that is seven parts, and the Address
			' accessors use indexes 1, 2, 3, 5 and 6.
			Me.addItem("ADR", "", ";" & extendedName & ";" & street & ";" & city & ";;" & zipCode & ";" & country)
			Me.addItem("EMAIL", "", mail)
			Me.addItem("URL", "", url)
			Me.addItem("TEL", "PREF", tel)
			Me.addItem("TEL", "FAX", fax)
			Me.addItem("TEL", "CELL", mobile)
			' Line breaks in the note are written by Item.save as "=0D=0A=" soft breaks, which the
			' stream constructor joins back together.
			Me.addItem("NOTE", "ENCODING=QUOTED-PRINTABLE", note)
		End Sub

		Private Sub addItem(ByVal name As String, ByVal params As String, ByVal values As String)
			Dim itm As New Item(name, params, values)
			items.Add(itm)
		End Sub

		Public Sub New(ByVal inStream As System.IO.Stream)
			items = New List(Of Item)()

			' A modal dialog asks the user, so this constructor needs an interactive UI thread.
			' Answering Yes reads the stream as code page 1252.
			Dim vcardFromOutlook As DialogResult = MessageBox.Show("Ist diese VCard aus Microsoft Outlook exportiert worden?", "Zeichensatz bestimmen", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			Dim winWestEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
			Dim reader As System.IO.StreamReader

			If vcardFromOutlook = DialogResult.Yes Then
				reader = New System.IO.StreamReader(inStream, winWestEncoding)
			Else
				' Otherwise the encoding comes from a byte-order mark, with UTF-8 when none is
				' present.
				reader = New System.IO.StreamReader(inStream, True)
			End If

			Try
				Dim line As String = reader.ReadLine()

				' Text before the card's start marker is skipped, with case ignored.
				While line IsNot Nothing AndAlso Not line.ToUpper().Equals("BEGIN:VCARD")
					line = reader.ReadLine()
				End While

				' Without a start marker the card stays empty. Finally still runs and closes the
				' reader, which also closes inStream.
				If line Is Nothing Then Exit Sub
				line = reader.ReadLine()

				' Reading stops at the first end marker, so only the first card in the stream is
				' loaded.
				While line IsNot Nothing AndAlso Not line.ToUpper().Equals("END:VCARD")
					Dim prop As String = line
					line = reader.ReadLine()
					' Lines starting with a space or tab continue the previous property and are
					' appended together with their leading whitespace, as does the line after the
					' quoted-printable soft line break that save writes.
					While line IsNot Nothing AndAlso (line.StartsWith(" ") Or line.StartsWith(vbTab) Or prop.EndsWith("=0D=0A="))
						prop &= line
						line = reader.ReadLine()
					End While
					' A line that Item cannot parse, such as one without ':', throws, and the
					' exception is swallowed so that line is dropped.
					Try
						items.Add(New Item(prop))
					Catch ex As Exception
					End Try
				End While
			Finally
				reader.Close()
			End Try
		End Sub

		Public Sub save(ByVal s As System.IO.Stream)
			' The outer writer and each Item's own writer share the stream. Flushing after every
			' write keeps the bytes in order: marker, items, end marker.
			Dim writer As New System.IO.StreamWriter(s)
			writer.WriteLine("BEGIN:VCARD")
			writer.Flush()

			Dim itm As Item
			For Each itm In items
				' Each Item writes through its own StreamWriter and only flushes it, because
				' closing it would close s before the end marker is written.
				itm.save(s)
			Next
			s.Flush()

			writer.WriteLine("END:VCARD")
			writer.Flush()
			' Closing the writer also closes s.
			writer.Close()
		End Sub

		Private Function getItems(ByVal name As String) As ICollection(Of Item)
			' Item names are stored upper case, so the lookup name is uppercased to match
			' case-insensitively.
			name = name.ToUpper()
			Dim result As New List(Of Item)()
			For Each itm As Item In items
				If itm.Name.Equals(name.ToUpper()) Then
					result.Add(itm)
				End If
			Next
			Return result
		End Function

		Private Function getItem(ByVal name As String, ByVal requiredParam As String) As Item
			For Each itm As Item In getItems(name)
				' Exact, case-sensitive match against the stored parameters; parsed parameters are
				' uppercased, so requiredParam should be upper case too.
				If Array.IndexOf(itm.Parameters, requiredParam) >= 0 Then
					Return itm
				End If
			Next
			Return Nothing
		End Function

		''' <summary>
		''' Returns the first entry tagged PREF, otherwise the first entry with that name, otherwise
		''' Nothing.
		''' </summary>
		Private Function getItem(ByVal name As String) As Item
			Dim items As ICollection(Of Item) = getItems(name)
			For Each itm As Item In items
				If Array.IndexOf(itm.Parameters, "PREF") >= 0 Then
					Return itm
				End If
			Next
			Dim iter As IEnumerator(Of Item) = items.GetEnumerator()
			If iter.MoveNext() Then
				Return iter.Current
			End If
			Return Nothing
		End Function

		Public Overrides Function ToString() As String
			Dim sb As New System.Text.StringBuilder()
			Dim itm As Item
			For Each itm In items
				' Lists the entries in the Item debug format, one per line, not as vCard text.
				sb.Append(itm.ToString()).AppendLine()
			Next
			Return sb.ToString()
		End Function

		''' <summary>
		''' One vCard property line: an optional group, a name, parameters and ';'-split values.
		''' </summary>
		Private Class Item

			Private fGroup As String = Nothing
			Private fName As String = Nothing
			Private fParams As String() = New String() {}
			Private fValues As String() = New String() {}

			Public ReadOnly Property Group() As String
				Get
					Return fGroup
				End Get
			End Property

			Public ReadOnly Property Name() As String
				Get
					Return fName
				End Get
			End Property

			Public ReadOnly Property Parameters() As String()
				Get
					Return fParams
				End Get
			End Property

			Public ReadOnly Property Value() As String
				Get
					Return String.Join(";", fValues)
				End Get
			End Property

			Public ReadOnly Property Values() As String()
				Get
					Return fValues
				End Get
			End Property

			''' <summary>
			''' An empty or Nothing params or values gives an empty array, so Value is "" and Values
			''' has no elements.
			''' </summary>
			Public Sub New(ByVal name As String, ByVal params As String, ByVal values As String)
				fName = name.ToUpper
				If params Is Nothing OrElse params.Equals("") Then
					fParams = New String() {}
				Else
					fParams = params.Split(";")
				End If
				If values Is Nothing OrElse values.Equals("") Then
					fValues = New String() {}
				Else
					fValues = values.Split(";")
				End If
			End Sub

			Public Sub New(ByVal s As String)
				s = s.Trim()

				' Splits at the first ':', so colons inside the value are kept. For example,
				' "HOME.TEL;CELL:123" gives group HOME, name TEL, parameters {CELL} and values
				' {123}.
				Dim p0 As String = s.Substring(0, s.IndexOf(":"))
				Dim val As String = s.Substring(s.IndexOf(":") + 1)
				' Turns the soft-break marker written by save back into real line breaks before
				' the value is split.
				val = val.Replace("=0D=0A=", vbCrLf)
				fValues = val.Split(";")

				' A group prefix counts only when the dot is not the first character.
				If p0.IndexOf(".") > 0 Then
					fGroup = p0.Substring(0, p0.IndexOf(".")).ToUpper()
					p0 = p0.Substring(p0.IndexOf(".") + 1)
				End If

				If p0.IndexOf(";") >= 0 Then
					fName = p0.Substring(0, p0.IndexOf(";")).ToUpper()
					p0 = p0.Substring(p0.IndexOf(";") + 1)
					fParams = p0.Split(";")

					For i As Integer = 0 To fParams.Length - 1
						fParams(i) = fParams(i).ToUpper()
					Next
				Else
					fParams = New String() {}
					fName = p0.ToUpper()
				End If
			End Sub

			Public Sub save(ByVal s As System.IO.Stream)
				Dim writer As New System.IO.StreamWriter(s)
				' Writes "group.name;params:values", leaving out the group and the parameter part
				' when they are empty.
				If fGroup IsNot Nothing AndAlso Not fGroup.Equals("") Then writer.Write(fGroup & ".")
				writer.Write(fName)
				If fParams.Length > 0 Then

					writer.Write(";")
					writer.Write(String.Join(";", fParams))
				End If

				writer.Write(":")
				Dim v As String = String.Join(";", fValues)
				' Every CRLF in the value becomes "=0D=0A=" followed by a line break, so the
				' stream constructor can rejoin the lines. For example, "a\r\nb" is written as
				' "a=0D=0A=" on one line and "b" on the next.
				v = v.Replace(vbCrLf, "=0D=0A=" & vbCrLf)
				writer.WriteLine(v)
				writer.Flush()
			End Sub

			Public Overrides Function ToString() As String
				' Labels are German: Gruppe for group; group, name, params and values follow.
				Return String.Format("Gruppe: {0}, Name: {1}, Params: {2}, Values: {3}", fGroup, fName, String.Join(";", fParams), Value)
			End Function
		End Class

	End Class

End Namespace
