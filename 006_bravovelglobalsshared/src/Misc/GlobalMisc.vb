' Shared helpers for null and empty checks, integer and boolean conversion, validating and
' formatting number text, deep cloning, random colors, and a small key-value text format such as
' ID:="4";ZIP:="31234". Every param-string function goes through goSplitParamStr, which parses the
' text into a Dictionary keyed by trimmed lower-case keys. gsCreateParamStr writes such a
' dictionary back out. Lookup, existence, count and replace are built on that pair. The shorter
' overloads only fill in the default delimiter ";"c and the default operator ":=", and each call
' parses the whole string again.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports bravovel.globals.shared.Extensions

Namespace Misc

    Public Module GlobalMisc

#Region "Konvertierungsfunktionen"

        ''' <summary>
        ''' Wandelt einen Null Wert in einen Defaults-Wert um
        ''' </summary>
        ''' <param name="value">Wert der überprüft werden soll</param>
        ''' <param name="default">Default-Wert für no valid Werte</param>
        ''' <returns>No null Wert</returns>
        ''' <remarks>Ist <paramref name="value"/> kein String gilt beides: Wert <value/> oder <see cref="Nothing" /> und System.Dbnull</remarks>
        Public Function Nz(value As Object, [default] As Object) As Object
            ' Wert prüfen
            Dim result As Object = If(value Is Nothing OrElse
                                   value Is DBNull.Value, [default], value)
            ' Result Prüfen
            Return If(TypeOf result Is String,
                   If(result.ToString().IsEmpty(), [default], result), result)
        End Function

        ''' <summary>
        ''' Funktion checkt ab ob eine Variable null bzw. leer ist.
        ''' </summary>
        ''' <returns>Bei Erfolg True</returns>
        Public Function IsNull(value As Object) As Boolean

            ' Null / DbNull behandeln
            If (value Is Nothing OrElse value Is DBNull.Value) Then Return True

            ' Leerwert behandeln
            If (TypeOf value Is String AndAlso value.ToString().IsEmpty()) Then Return True

            ' Any value that is not Nothing, DBNull or an empty string counts as filled, including
            ' 0 and False.
            Return False
        End Function

        ''' <summary>
        ''' Accepts both 1 and the VB True value -1 as True; every other integer, including 2, gives
        ''' False.
        ''' </summary>
        Public Function gbIntToBool(ByVal value As Integer) As Boolean

            Return (value = 1 OrElse
                    value = -1)

        End Function

        ''' <summary>
        ''' Returns True for Nothing; otherwise it reads the named public instance property by
        ''' reflection and compares its value with trueResult through Equals. The property must
        ''' exist and must not hold Nothing, or a NullReferenceException follows.
        ''' </summary>
        Public Function IsNullOR(ByVal value As [Object], ByVal propertyName As String, ByVal trueResult As [Object]) As Boolean
            Return (value Is Nothing OrElse
                    value.[GetType]().GetProperty(propertyName).GetValue(value, Nothing).Equals(trueResult))
        End Function

        ''' <summary>
        ''' Returns -1 for True, the VB convention, so gbIntToBool(gnBoolToInt(x)) gives back x.
        ''' </summary>
        Public Function gnBoolToInt(ByVal value As Boolean) As Integer

            Return If(value, -1, 0)

        End Function


        ''' <summary>
        ''' Checks that text is an Integer within minimum..maximum inclusive and returns True;
        ''' otherwise it throws an ArgumentException whose message says whether the text was no
        ''' number or out of range. Empty text passes. When minimum and maximum are both 0 there is
        ''' no range check: "250" is out of 0..0 but still leaves result at 0.
        ''' </summary>
        Public Function gbCheckTextIntValue(ByVal text As String, Optional ByVal minimum As Integer = 0, Optional ByVal maximum As Integer = 0, Optional ByVal caption As String = "Eingabe", Optional ByVal errorBounds As String = "Der Wert liegt außerhalb des gültigen Bereichs!") As Boolean


            ' Result codes: 0 valid, 1 out of range, -1 not convertible. -1 is also the starting
            ' value.
            Dim result As Integer = -1

            If text.IsEmpty() Then Return True

            Try

                ' CType throws when the text cannot be converted to Integer, including numbers too
                ' large for Integer, and the Catch turns that into -1.
                If CType(text, Integer) < minimum OrElse
                   CType(text, Integer) > maximum Then

                    If minimum = 0 And maximum = 0 Then
                        result = 0
                    Else
                        result = 1
                    End If

                Else
                    result = 0
                End If

            Catch
                result = -1
            End Try

            If result = 0 Then
                Return True
            Else
                ' The message for -1 is fixed; errorBounds is used only for input that is out of
                ' range.
                Throw New ArgumentException(If(result = -1, "Sie haben keinen gültigen Zahlwert eingegeben!", errorBounds))
            End If

        End Function

        ''' <summary>
        ''' Trims value and reformats it as a Double with the given .NET format string. For example,
        ''' " 3.5 " with "0.00" gives "3.50" where the culture uses '.' as its decimal separator. If
        ''' IsFilled reports the trimmed text as not filled, that text is returned unchanged.
        ''' Non-numeric input gives String.Empty, and Nothing throws at Trim.
        ''' </summary>
        Public Function gsFormatText(value As String, format As String) As String

            Dim value2 As String = value.Trim()

            ' empty?
            If Not value2.IsFilled() Then Return value2

            ' check numeric
            Dim number As Double = 0

            ' check and return
            Return If(Double.TryParse(value2, number), number.ToString(format), String.Empty)
        End Function

#Region "Objektfunktionen"


        ''' <summary>
        ''' Only Nothing counts here; unlike IsNull, DBNull and empty strings give False.
        ''' </summary>
        Public Function gbNull(ByVal value As Object) As Boolean

            Return (value Is Nothing)

        End Function

        ''' <summary>
        ''' Deep-copies an object graph by serializing it into memory and reading it back, so every
        ''' object in the graph must be serializable or Serialize throws. The Clone streaming
        ''' context tells serialization callbacks that the copy is made for cloning.
        ''' </summary>
        Public Function goCloneObject(ByVal [object] As Object) As Object


            Dim oFormatter As New BinaryFormatter(Nothing, New System.Runtime.Serialization.StreamingContext(System.Runtime.Serialization.StreamingContextStates.Clone))

            Using oStream As New System.IO.MemoryStream()

                oFormatter.Serialize(oStream, [object])
                ' Rewinds to the first byte; without this the stream stays at its end and
                ' Deserialize has nothing to read.
                oStream.Seek(0, System.IO.SeekOrigin.Begin)
                Return oFormatter.Deserialize(oStream)

            End Using

        End Function

        ''' <summary>
        ''' liefert eine zufälligen Farbwert
        ''' </summary>
        ''' <returns>ARGB</returns>
        Public Function goGetRandomColor() As Color

            Dim oRand As New Random()
            ' Random.Next(255) returns 0 to 254, so no color channel reaches 255. Alpha is fixed
            ' at 255, which makes the color fully opaque.
            Return Color.FromArgb(255, oRand.Next(255), oRand.Next(255), oRand.Next(255))

        End Function

        ''' <summary>
        ''' Returns the value stored under sParamElement, matched without regard to case or
        ''' surrounding spaces, or sDefault when the key is absent. For example, "zip" in
        ''' ID:="4";ZIP:="31234" gives 31234 without its quotes.
        ''' </summary>
        Public Function gsParamStr(ByVal sParamElement As String, ByVal sParamStr As String, Optional ByVal sOpStr As String = ":=", Optional ByVal sDelimChar As Char = ";"c, Optional sDefault As String = "") As String


            Dim cWertListe As Dictionary(Of String, String) = goSplitParamStr(sParamStr, sDelimChar, sOpStr)
            Dim sKey As String

            ' Normalized the same way goSplitParamStr stores its keys, so the key can be given in
            ' any case.
            sKey = sParamElement.Trim.ToLower

            If cWertListe.ContainsKey(sKey) Then
                Return cWertListe(sKey)
            Else
                Return sDefault
            End If


        End Function

        ''' <summary>
        ''' Always uses ";"c as the delimiter; only the operator can be changed here.
        ''' </summary>
        Public Function gbIsParamStr(ByVal sParamElement As String,
                                     ByVal sParamStr As String, Optional ByVal sOpStr As String = ":=") As Boolean
            Return gbIsParamStrElement(sParamElement, sParamStr, ";"c, sOpStr)
        End Function

        Public Function gbIsParamStrElement(ByVal sParamElement As String,
                                            ByVal sParamStr As String) As Boolean
            Return gbIsParamStrElement(sParamElement, sParamStr, ";"c, ":=")
        End Function

        ''' <summary>
        ''' A Char argument such as ","c binds to this delimiter overload, while a String such as
        ''' "," binds to the operator overload below. The argument type therefore decides which part
        ''' of the syntax changes; the same holds for glParamCount, gsReplaceParamStrElement and
        ''' gsCreateParamStr.
        ''' </summary>
        Public Function gbIsParamStrElement(ByVal sParamElement As String, ByVal sParamStr As String, ByVal sDelimChar As Char) As Boolean
            Return gbIsParamStrElement(sParamElement, sParamStr, sDelimChar, ":=")
        End Function

        Public Function gbIsParamStrElement(ByVal sParamElement As String, ByVal sParamStr As String, ByVal sOpStr As String) As Boolean
            Return gbIsParamStrElement(sParamElement, sParamStr, ";"c, sOpStr)
        End Function

        ''' <summary>
        ''' prüft ob ein Wertekey in einem ParamString existiert
        ''' </summary>
        ''' <param name="sParamElement">zu prüfender Wertekey</param>
        ''' <param name="sParamStr">Wertestring mit bis zu n Wertekeys und Werten</param>
        ''' <returns>Bei Erfolg 'True'</returns>
        ''' <remarks>Beispiel für einen gültigen ParamString: ID:="4";ZIP:="31234";NAME:="Tester"</remarks>
        Public Function gbIsParamStrElement(ByVal sParamElement As String,
                                                ByVal sParamStr As String, ByVal sDelimChar As Char, ByVal sOpStr As String) As Boolean


            ' Errors from goSplitParamStr, such as unbalanced quotes or a repeated key, surface as
            ' exceptions rather than as False.
            Dim cWertListe As Dictionary(Of String, String) = goSplitParamStr(sParamStr, sDelimChar, sOpStr)

            If cWertListe.ContainsKey(sParamElement.Trim.ToLower) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Counts distinct keys. For example, "a:=1;b:=2;" gives 2, because the empty text after
        ''' the final delimiter adds no entry.
        ''' </summary>
        Public Function glParamCount(ByVal sParamStr As String) As Long
            Return glParamCount(sParamStr, ";"c, ":=")
        End Function

        Public Function glParamCount(ByVal sParamStr As String, ByVal sDelimChar As Char) As Long
            Return glParamCount(sParamStr, sDelimChar, ":=")
        End Function

        Public Function glParamCount(ByVal sParamStr As String, ByVal sOpStr As String) As Long
            Return glParamCount(sParamStr, ";"c, sOpStr)
        End Function

        ''' <summary>
        ''' zählt die Wertekeys eines ParamStrings
        ''' </summary>
        ''' <param name="sParamStr">Wertestring mit bis zu n Wertekeys und Werten</param>
        ''' <returns>Anzahl Wertekeys aus dem ParamString</returns>
        Public Function glParamCount(ByVal sParamStr As String, ByVal sDelimChar As Char, ByVal sOpStr As String) As Long
            Return goSplitParamStr(sParamStr, sDelimChar, sOpStr).Count
        End Function

        Public Function gsReplaceParamStrElement(ByVal sParamElement As String,
                                                      ByVal sParamStr As String, ByVal sValue As String) As String
            Return gsReplaceParamStrElement(sParamElement, sParamStr, sValue, ";"c, ":=")
        End Function

        Public Function gsReplaceParamStrElement(ByVal sParamElement As String,
                                                           ByVal sParamStr As String, ByVal sValue As String, ByVal sDelimChar As Char) As String
            Return gsReplaceParamStrElement(sParamElement, sParamStr, sValue, sDelimChar, ":=")
        End Function


        Public Function gsReplaceParamStrElement(ByVal sParamElement As String,
                                                    ByVal sParamStr As String, ByVal sValue As String, ByVal sOpStr As String) As String
            Return gsReplaceParamStrElement(sParamElement, sParamStr, sValue, ";"c, sOpStr)
        End Function

        ''' <summary>
        ''' Ersetzt den Wert eines Wertekeys aus einem ParamString
        ''' </summary>
        ''' <param name="sParamElement">Wertekey</param>
        ''' <param name="sParamStr">Wertestring mit bis zu n Wertekeys und Werten</param>
        ''' <param name="sValue">neuer Wert für den WerteKey <paramref name="sParamElement" /></param>
        ''' <returns>neu erzeugter ParamString, oder der unveränderte ParamString wenn der Wertekey fehlt</returns>
        ''' <remarks>Beispiel für einen gültigen ParamString: ID:="4";ZIP:="31234";NAME:="Tester"</remarks>
        Public Function gsReplaceParamStrElement(ByVal sParamElement As String, ByVal sParamStr As String, ByVal sValue As String, ByVal sDelimChar As Char, ByVal sOpStr As String) As String


            ' The result is rebuilt from the parsed dictionary, so it comes out normalized: keys
            ' in lower case, quotes kept only around values that contain the delimiter, and a
            ' trailing delimiter added. For example, replacing ZIP in ID:="4";ZIP:="31234" with
            ' "1" gives id:=4;zip:=1;.
            Dim cWertListe As Dictionary(Of String, String) = goSplitParamStr(sParamStr, sDelimChar, sOpStr)
            Dim sKey As String

            sKey = sParamElement.ToLower.Trim

            ' A missing key returns the original text untouched, so this function never adds a new
            ' key.
            If Not cWertListe.ContainsKey(sKey) Then Return sParamStr

            cWertListe(sKey) = sValue

            Return gsCreateParamStr(cWertListe, sDelimChar, sOpStr)

        End Function


        Public Function gsCreateParamStr(ByVal oList As Dictionary(Of String, String)) As String
            Return gsCreateParamStr(oList, ";"c, ":=")
        End Function

        Public Function gsCreateParamStr(ByVal oList As Dictionary(Of String, String), ByVal sDelimChar As Char) As String
            Return gsCreateParamStr(oList, sDelimChar, ":=")
        End Function

        Public Function gsCreateParamStr(ByVal oList As Dictionary(Of String, String), ByVal sOpStr As String) As String
            Return gsCreateParamStr(oList, ";"c, sOpStr)
        End Function

        ''' <summary>
        ''' erzeugt einen Parameter-String aus einer Liste
        ''' </summary>
        ''' <param name="oList">Liste mit den Parametern als Key-Items</param>
        ''' <returns>erzeugter ParamString</returns>
        Public Function gsCreateParamStr(ByVal oList As Dictionary(Of String, String), ByVal sDelimChar As Char, ByVal sOpStr As String) As String

            ' Every pair, including the last, ends with the delimiter; when the text is parsed
            ' again, the empty remainder after it adds no entry. An empty dictionary gives an
            ' empty string.
            Dim sAusgabeParamstring As String = ""

            For Each sItem As String In oList.Keys

                ' A value containing the delimiter is written in quotes, as goSplitParamStr reads it.
                sAusgabeParamstring = sAusgabeParamstring & sItem & sOpStr & If(InStr(oList(sItem), sDelimChar) > 0, """" & oList(sItem) & """", oList(sItem)) & sDelimChar

            Next

            Return sAusgabeParamstring

        End Function

        ''' <summary>
        ''' Works as a character-by-character state machine: bIsKey selects key or value mode, and
        ''' bStringStart marks an open quoted value. Keys are stored trimmed and lower-cased; values
        ''' are stored exactly as read, minus their enclosing quotes. Empty input gives an empty
        ''' dictionary, and a repeated key makes Dictionary.Add throw an ArgumentException.
        ''' </summary>
        Public Function goSplitParamStr(ByVal sParamStr As String, ByVal sDelimChar As Char, ByVal sOpStr As String) As Dictionary(Of String, String)

            Dim sKey As String
            Dim sWert As String
            Dim bIsKey As Boolean
            Dim bStringStart As Boolean
            Dim nX As Integer
            Dim cParamStr As Dictionary(Of String, String)

            sKey = ""
            sWert = ""
            bIsKey = True
            bStringStart = False

            cParamStr = New Dictionary(Of String, String)()

            ' Trace for ID:="4"; : "ID" collects as the key, ":=" is skipped, the quote opens
            ' string mode, 4 becomes the value, and the closing quote is followed by ";", which
            ' stores id -> 4.
            For nX = 0 To sParamStr.Length - 1

                If bIsKey Then

                    ' The first operator character must match exactly; after that the whole
                    ' operator is compared without regard to case.
                    If sParamStr(nX) = sOpStr(0) AndAlso LCase(sParamStr.Substring(nX, sOpStr.Length)) = LCase(sOpStr) Then

                        ' Übergang zum Wert in den Stringstatus setzen
                        bIsKey = False

                        ' Moves to the last character of the operator, so the For loop's increment
                        ' lands on the first value character.
                        nX = nX + sOpStr.Length - 1

                        ' prüfen ob Wert gesetzt ist, bzw ob Stringerweiterung erfolgen kann
                        If nX + 1 < sParamStr.Length Then

                            ' A quote directly after the operator opens a quoted value, in which
                            ' the delimiter is kept as data. The quote itself is skipped.
                            If sParamStr(nX + 1) = """" Then
                                ' ja, Stringerweiterung
                                bStringStart = True
                                nX = nX + 1
                            End If

                        End If

                    Else
                        ' Every character before the operator, spaces included, goes into the key;
                        ' the spaces are trimmed only when the key is stored.
                        sKey = sKey & sParamStr(nX)
                    End If

                Else

                    If sParamStr(nX) = sDelimChar And Not bStringStart Then

                        ' Trennzeichen bedeutet Übergang zum Key , Wert speichern

                        cParamStr.Add(Trim(LCase(sKey)), sWert)

                        ' Reset
                        sKey = ""
                        sWert = ""
                        bIsKey = True

                    ElseIf sParamStr(nX) = """" And bStringStart Then

                        ' Stringende
                        ' ist es das letzte Zeichen des Strings?
                        If nX < sParamStr.Length - 1 Then

                            ' nein ,also die nächsten Zeichen prüfen und jumpen
                            Dim nZ As Integer

                            nZ = 1
                            ' Skips whitespace after the closing quote; the loop stops at the last
                            ' character, so nX + nZ stays inside the string.
                            Do While nX + nZ < sParamStr.Length - 1 AndAlso Trim(sParamStr(nX + nZ)) = "" : nZ = nZ + 1 : Loop

                            ' irgendetwas komisch vergessene schließende Stringklammer
                            If nX + nZ < sParamStr.Length Then
                                ' Only the delimiter may follow a closing quote, so text such as
                                ' "a"b; is rejected.
                                If sParamStr(nX + nZ) <> sDelimChar Then
                                    Throw New ArgumentException("Werte müssen immer vollständig in Anführungszeichen geklammert werden!")
                                End If
                            End If

                            ' Leaves nX just before the delimiter, so the next iteration handles
                            ' it in the delimiter branch.
                            nX = nX + (nZ - 1)

                        End If

                        ' Also reached when the closing quote is the last character, which ends
                        ' the value there.
                        bStringStart = False

                    Else
                        ' Any other character is added to the value, including a quote inside a
                        ' value that did not start with one.
                        sWert = sWert & CType(sParamStr(nX), String)
                    End If


                End If

            Next

            ' Unbalancierte Anführungszeichen
            If bStringStart Then Throw New ArgumentException("Fehlendes Anführungszeichem am Ende des Wertestrings!")

            ' ist ein letztes Dictionary-Item hinzuzufügen ?
            If sKey <> "" Then
                ' Stores the last pair when no delimiter follows it. A key without an operator
                ' gets an empty value, so "a:=1;flag" stores flag -> "".
                cParamStr.Add(Trim(LCase(sKey)), sWert)
            End If

            Return cParamStr

        End Function

#End Region

#End Region

    End Module

End Namespace
