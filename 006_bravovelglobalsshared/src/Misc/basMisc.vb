Imports System.IO
Imports System.IO.Path
Imports System.Text
Imports Microsoft.Win32
Imports System.Xml.Serialization
Imports System.Xml
Imports bravovel.globals.[shared].Database

Namespace Misc
    ''' <summary>
    ''' Kapselt eine Ini-Datei.
    ''' </summary>
    Public Class clsXMLConfigFile
        '--------------------------------------------------------------------------------
        ' Membervariablen
        '--------------------------------------------------------------------------------
        ' Der Name der Datei
        Private msFilename As String = String.Empty
        ' Hashtable für die Sections, die als Key die Sectionnamen und Value eine weitere
        ' Hashtable, die als Key die Namen der einzelnen Keys und als Value die Werte hat
        Private moSections As Hashtable
        ''' <summary>
        ''' Objekt-Konstruktor, bei dem der Pfad/Projektfilename als Parameter zu übergeben ist. 
        ''' Falls die Projektdatei existiert, wird sie geöffnet.
        ''' </summary>
        ''' <param name="sFilename">komplettes Verzeichnis + Dateiname</param>
        Public Sub New(ByVal sFilename As String)
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Objekt-Konstruktor
            '
            ' Parameter:     sFilename - Dateiname
            '
            ' Rückgabewert:  -
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Dateiname in Membervariable übernehmen
            msFilename = sFilename

            ' Hashtable für Sections anlegen
            moSections = New Hashtable

            ' File öffnen
            If File.Exists(sFilename) Then mbOpen(sFilename)

        End Sub
        ''' <summary>
        ''' gibt den momentanen Dateinamen zurück
        ''' </summary>
        ''' <value>Kompletter Dateiname</value>
        ''' <returns>Dateiname</returns>
        Public ReadOnly Property sFilename() As String
            '--------------------------------------------------------------------------------
            ' Beschreibung:  
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  Dateiname
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            Get
                sFilename = msFilename
            End Get
        End Property

        Default Public ReadOnly Property sSectionKeys(ByVal sSection As String) As String()
            Get
                ' Section and key lookups use the Hashtable's default comparison, which is
                ' case-sensitive, so "Main" and "main" are different sections. Unlike the read
                ' methods, this property throws ArgumentException for a missing section instead of
                ' returning a default.
                If moSections.Contains(sSection) Then
                    ' Hashtable mit den Werten der Sectionkeys erzeugen
                    Dim oHash As Hashtable = DirectCast(moSections.Item(sSection), Hashtable)
                    ' Keys als Array zurückgeben
                    Return msGetKeys(oHash)
                Else
                    ' Section existiert nicht, Fehler
                    Throw New System.ArgumentException()
                End If
            End Get
        End Property

        ''' <summary>
        ''' This returns "key=value" strings, not the bare values, for example a key "Size" with
        ''' value "10" gives "Size=10". It throws ArgumentException for a missing section.
        ''' </summary>
        Public ReadOnly Property sSectionValues(ByVal sSection As String) As String()
            Get
                If moSections.Contains(sSection) Then
                    ' Hashtable mit den Werten der Sectionkeys erzeugen
                    Dim oHash As Hashtable = DirectCast(moSections.Item(sSection), Hashtable)
                    ' Werte als Array zurückgeben
                    Return msGetValues(oHash)
                Else
                    ' Section existiert nicht, Fehler
                    Throw New System.ArgumentException()
                End If
            End Get
        End Property

        ''' <summary>
        ''' gibt alle Sections der Ini-Datei als Array zurück
        ''' </summary>
        ''' <returns>Sectionnamen als Array</returns>
        Public Function sGetAllSections() As String()
            '--------------------------------------------------------------------------------
            ' Beschreibung:  
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  Array mit den Sections
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Array in der richtigen Größe dimensionieren
            Dim sRetVal(moSections.Count - 1) As String

            ' Wenn vorhanden, Sections in das Array schreiben
            If moSections.Count > 0 Then moSections.Keys.CopyTo(sRetVal, 0)

            ' Sections als Array zurückgeben
            sGetAllSections = sRetVal
        End Function

        ''' <summary>
        ''' Liest Wert aus der Ini-Datei </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="sDefault">Default-Wert falls nicht vorhanden</param>
        ''' <returns>ausgelesener Wert</returns>
        Public Function sReadString(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
            '--------------------------------------------------------------------------------
            ' Beschreibung: Liefert zu den gegebenen Key und Section den entsprechenden Wert
            '               Falls nicht vorhanden, wird das Default-Wert zurückgegeben
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  Key-Wert
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------

            ' Rückgabewert vorbesetzen
            Dim sRetVal As String = sDefault

            ' Zuerst prüfen ob Section vorhanden ist
            If moSections.Contains(sSection) Then
                ' Hashtable mit den Werten der Sectionkeys erzeugen
                Dim oHash As Hashtable = DirectCast(moSections.Item(sSection), Hashtable)

                ' Prüfen ob Key enthalten ist
                If oHash.Contains(sKey) Then

                    ' Keywert als Rückgabewert setzen
                    sRetVal = Nz(oHash.Item(sKey), sDefault)

                End If

            End If

            ' Keywert oder Default zurückgeben
            sReadString = sRetVal
        End Function

        ''' <summary>
        ''' Liest Ganzzahl-Wert aus der Ini-Datei.
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="nDefault">Default-Wert falls nicht vorhanden</param>
        ''' <returns>ausgelesener Wert</returns>
        Public Function nReadInteger(ByVal sSection As String, ByVal sKey As String, ByVal nDefault As Int32) As Int32
            '--------------------------------------------------------------------------------
            ' Beschreibung: Liefert zu den gegebenen Key und Section den entsprechenden Wert
            '               Falls nicht vorhanden, wird das Default-Wert zurückgegeben
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  Key-Wert
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Rückgabewert vorbesetzen
            Dim nRetVal As Int32 = nDefault

            ' Zuerst prüfen ob Section vorhanden ist
            If moSections.Contains(sSection) Then
                ' Hashtable mit den Werten der Sectionkeys erzeugen
                Dim oHash As Hashtable = DirectCast(moSections.Item(sSection), Hashtable)

                ' Prüfen ob Key enthalten ist
                If oHash.Contains(sKey) Then

                    ' Keywert als Rückgabewert setzen
                    Dim sTmp As String = Nz(oHash.Item(sKey), "")
                    ' The string-to-integer comparison is numeric, so the value must be a whole
                    ' number. "12" and "12.0" give 12, while "12.5" keeps the default. Numeric
                    ' text outside the Int32 range makes CInt throw, and that exception is not
                    ' caught here.
                    If sTmp <> "" AndAlso IsNumeric(sTmp) AndAlso sTmp = CInt(sTmp) Then nRetVal = CInt(sTmp)
                End If

            End If

            ' Keywert oder Default zurückgeben
            nReadInteger = nRetVal
        End Function

        ''' <summary>
        ''' Liest Fließkommazahlwert aus der Ini-Datei.
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="nDefault">Default-Wert falls nicht vorhanden</param>
        ''' <returns>ausgelesener Wert</returns>
        Public Function nReadFloat(ByVal sSection As String, ByVal sKey As String, ByVal nDefault As Double) As Double
            '--------------------------------------------------------------------------------
            ' Beschreibung: Liefert zu den gegebenen Key und Section den entsprechenden Wert
            '               Falls nicht vorhanden, wird das Default-Wert zurückgegeben
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  Key-Wert
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------

            ' Rückgabewert vorbesetzen
            Dim nRetVal As Double = nDefault

            ' Zuerst prüfen ob Section vorhanden ist
            If moSections.Contains(sSection) Then
                ' Hashtable mit den Werten der Sectionkeys erzeugen
                Dim oHash As Hashtable = DirectCast(moSections.Item(sSection), Hashtable)

                ' Prüfen ob Key enthalten ist
                If oHash.Contains(sKey) Then

                    ' Keywert als Rückgabewert setzen
                    Dim sTmp As String = Nz(oHash.Item(sKey), "")
                    ' IsNumeric uses the current culture, but Val always reads "." as the decimal
                    ' separator and stops at the first other character: "1.5" gives 1.5, "1,5" 1.
                    If sTmp <> "" And IsNumeric(sTmp) Then nRetVal = Val(sTmp)

                End If

            End If

            ' Keywert oder Default zurückgeben
            nReadFloat = nRetVal
        End Function

        ''' <summary>
        ''' Liest Booleanwert aus der Ini-Datei.
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="bDefault">Default-Wert falls nicht vorhanden</param>
        ''' <returns>ausgelesener Wert</returns>
        Public Function bReadBoolean(ByVal sSection As String, ByVal sKey As String, ByVal bDefault As Boolean) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung: Liefert zu den gegebenen Key und Section den entsprechenden Wert
            '               Falls nicht vorhanden, wird das Default-Wert zurückgegeben
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  Key-Wert
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------

            ' Rückgabewert vorbesetzen
            Dim bRetVal As Boolean = bDefault

            ' Zuerst prüfen ob Section vorhanden ist
            If moSections.Contains(sSection) Then
                ' Hashtable mit den Werten der Sectionkeys erzeugen
                Dim oHash As Hashtable = DirectCast(moSections.Item(sSection), Hashtable)

                ' Prüfen ob Key enthalten ist
                If oHash.Contains(sKey) Then

                    ' Keywert als Rückgabewert setzen
                    Dim sTmp As String = Nz(oHash.Item(sKey), "")
                    ' Only the exact texts "0" and "1" are recognised, which is what bWriteBoolean
                    ' writes. Texts such as "true", " 1" or "2" keep the default.
                    If sTmp = "0" Then bRetVal = False Else If sTmp = "1" Then bRetVal = True

                End If

            End If

            ' Wert zurückgeben
            bReadBoolean = bRetVal
        End Function

        ''' <summary>
        ''' Schreibt einen Eintrag vom Typ String. 
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="sValue">zugweisender Wert</param>
        ''' <returns>Schreibt eine String-Eintrag und gibt True oder False je nach erfolgreicher Durchführung zurück</returns>
        Public Function bWriteString(ByVal sSection As String, ByVal sKey As String, ByVal sValue As String) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Schreibt einen Eintrag vom Typ String. Gibt False zurück,
            '               falls jemals ein Fehler aufgetreten ist.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Hashtable anlegen
            Dim oHash As Hashtable

            ' Prüfen ob Section vorhanden ist
            If moSections.Contains(sSection) Then
                ' Hashtable holen
                oHash = DirectCast(moSections.Item(sSection), Hashtable)
            Else
                ' Hashtable anlegen und auf Collection aufsetzen
                oHash = New Hashtable
                ' A new section is added to memory before the save, and it stays there even if the
                ' save fails and False is returned.
                moSections.Add(sSection, oHash)
            End If

            ' Prüfen ob Key bereits existiert
            If oHash.Contains(sKey) Then
                ' Key existiert bereits, Wert ändern
                oHash.Item(sKey) = sValue
            Else
                ' Key existiert noch nicht: hinzufügen
                oHash.Add(sKey, sValue)
            End If

            ' Datei speichern
            bWriteString = mbSave(msFilename)
        End Function

        ''' <summary>
        ''' Schreibt einen Eintrag vom Typ Integer
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="nValue">zugweisender Wert</param>
        ''' <returns>Schreibt einen Ganzzahl.Eintrag und gibt True oder False je nach erfolgreicher Durchführung zurück</returns>
        Public Function bWriteInteger(ByVal sSection As String, ByVal sKey As String, ByVal nValue As Int32) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Schreibt einen Eintrag vom Typ Integer. Gibt False zurück,
            '               falls jemals ein Fehler aufgetreten ist.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            Return bWriteString(sSection, sKey, CStr(nValue))

        End Function

        ''' <summary>
        ''' Schreibt einen Eintrag vom Typ Double (fließkommazahl)
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="nValue">zugweisender Wert</param>
        ''' <returns>Schreibt einen Fließkommazahl.Eintrag und gibt True oder False 
        ''' je nach erfolgreicher Durchführung zurück</returns>
        Public Function bWriteFloat(ByVal sSection As String, ByVal sKey As String, ByVal nValue As Double) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Schreibt einen Eintrag vom Typ Double. Gibt False zurück,
            '               falls jemals ein Fehler aufgetreten ist.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            Return bWriteString(sSection, sKey, gsFormatSQLNumString(nValue, ""))
        End Function

        ''' <summary>
        ''' Schreibt einen Eintrag vom Typ Boolean
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <param name="bValue">zugweisender Wert</param>
        ''' <returns>Schreibt eine Boolean-Eintrag und gibt True oder False je nach erfolgreicher Durchführung zurück</returns>
        Public Function bWriteBoolean(ByVal sSection As String, ByVal sKey As String, ByVal bValue As Boolean) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Schreibt einen Eintrag vom Typ Boolean. Gibt False zurück,
            '               falls jemals ein Fehler aufgetreten ist.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            Return bWriteString(sSection, sKey, IIf(bValue, "1", "0"))
        End Function

        ''' <summary>
        ''' speichert die Ini-Datei unter dem Dateiname ab, bessert also einen Dateinamen nach in der Membervariable
        ''' </summary>
        ''' <param name="sNewFilename">neuen Dateinamen angeben</param>
        ''' <returns>gibt an, ob das Wegschreiben erfolgreich war.</returns>
        Public Function bSaveAs(ByVal sNewFilename As String) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Speichert die Ini-Datei unter dem angegebenen Namen.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Speichern
            bSaveAs = mbSave(sNewFilename)

            ' Objekt-Eigenschaft ändern, falls erfolgreich
            If bSaveAs Then msFilename = sNewFilename

        End Function

        ''' <summary>
        ''' speichert die Ini-Datei unter dem Dateiname übergebenen namen ab, bessert aber keinen Dateinamen nach, behält also denalten
        ''' </summary>
        ''' <param name="sNewFilename">neuen Dateinamen angeben</param>
        ''' <returns>gibt an, ob das Wegschreiben erfolgreich war.</returns>
        Public Function bSaveCopyAs(ByVal sNewFilename As String) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Speichert die Ini-Datei unter dem angegebenen Namen.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Speichern
            bSaveCopyAs = mbSave(sNewFilename)

        End Function

        ''' <summary>
        ''' Löscht Section innerhalb der Ini-Datei
        ''' </summary>
        ''' <param name="sSection">Section-Name</param>
        ''' <returns>gibt an, ob das Löschen erfolgreich war</returns>
        Public Function bRemoveSection(ByVal sSection As String) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Entfernt einen Section. Gibt False zurück,
            '               falls jemals ein Fehler aufgetreten ist.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Rückgabewert vorbesetzen
            Dim bRetVal As Boolean = False

            ' Prüfen ob Section vorhanden ist
            If moSections.Contains(sSection) Then
                ' Section entfernen
                moSections.Remove(sSection)

                ' Datei neu speichern
                bRetVal = mbSave(msFilename)

            End If

            ' False covers both a missing section and a failed save, and the caller cannot tell
            ' the two apart. A section that was removed stays removed in memory even if the save
            ' fails.
            bRemoveSection = bRetVal

        End Function

        ''' <summary>
        ''' Löscht einen Key innerhalb einer Section in der Ini-Datei
        ''' </summary>
        ''' <param name="sSection">Section-name</param>
        ''' <param name="sKey">Key-Name</param>
        ''' <returns>gibt an, ob das Löschen erfolgreich war</returns>
        Public Function bRemoveKey(ByVal sSection As String, ByVal sKey As String) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  Entfernt einen Key. Gibt False zurück,
            '               falls jemals ein Fehler aufgetreten ist.
            '
            ' Parameter:     -
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            ' Rückgabewert vorbesetzen
            Dim bRetVal As Boolean = False

            ' Prüfen ob Section vorhanden ist
            If moSections.Contains(sSection) Then
                ' Hashtable holen
                Dim oHash As Hashtable = DirectCast(moSections.Item(sSection), Hashtable)

                ' Prüfen ob Key existiert und entfernen
                If oHash.Contains(sKey) Then
                    ' Key entfernen
                    oHash.Remove(sKey)

                    ' Hashtable neu eintragen
                    moSections.Item(sSection) = oHash

                    ' Datei speichern
                    bRetVal = mbSave(msFilename)

                End If

            End If

            ' As in bRemoveSection, False means either that nothing was found or that the save
            ' failed. The key stays removed in memory in both cases.
            bRemoveKey = bRetVal

        End Function

        ''' <summary>
        ''' speichert die Datei
        ''' </summary>
        ''' <param name="sFile">mittels gesamtem Pfad und Dateinamen</param>
        ''' <returns>gibt an, ob es erfoglreich war</returns>
        Private Function mbSave(ByVal sFile As String) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  
            '
            ' Parameter:     sFile - Datei
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            Dim oHash As Hashtable
            Dim oSections As IDictionaryEnumerator
            Dim oKeys As IDictionaryEnumerator
            Dim bRetVal As Boolean = True
            ' Creating the writer already creates or empties the file, so a failure later in this
            ' method leaves an incomplete file on disk. Because this happens before the Try, a
            ' path that cannot be opened throws to the caller instead of returning False. The
            ' parameterless UTF8Encoding writes no byte order mark.
            Dim oUTFEncoder As New UTF8Encoding()
            ' XML-File schreiben einrichten
            Dim oXMLWriter As New XmlTextWriter(sFile, oUTFEncoder)

            Try
                ' Formatierung aktivieren
                With oXMLWriter
                    .Formatting = Formatting.Indented
                    .Indentation = 4
                    .WriteStartDocument()

                    ' Enumerator für die Sections initialisieren
                    oSections = DirectCast(moSections.Keys.GetEnumerator(), IDictionaryEnumerator)
                    oSections.Reset()

                    Try

                        ' Element INI beginnen
                        .WriteStartElement("Ini")

                        ' Über alle Sections gehen
                        Do While oSections.MoveNext

                            ' oHash einholen
                            oHash = DirectCast(oSections.Value, Hashtable)

                            ' Element Section beginnen
                            .WriteStartElement("Section")
                            ' Sections and keys are written in Hashtable order, not in the order
                            ' they were added, so the file order can change between saves.
                            .WriteAttributeString("Name", CType(oSections.Key, String))

                            ' Alle Keys holen
                            oKeys = DirectCast(oHash.Keys.GetEnumerator(), IDictionaryEnumerator)
                            oKeys.Reset()

                            ' Zum Key gehen
                            Do While oKeys.MoveNext
                                ' Keys in eine Zeile schreiben
                                .WriteStartElement("Key")
                                .WriteAttributeString("Name", CType(oKeys.Key, String))
                                ' CStr turns a Nothing value into an empty attribute, so that key
                                ' reads back as "".
                                .WriteAttributeString("Value", CStr(oKeys.Value))
                                .WriteEndElement()
                            Loop

                            ' Section schließen
                            .WriteFullEndElement()
                        Loop

                        ' Root schließen
                        .WriteFullEndElement()

                        ' XML-Datei schließen
                        .Close()
                    Catch ex As Exception

                        ' XML already written stays in the file after this close, so the file ends
                        ' in the middle of the content.
                        bRetVal = False
                        ' XML-Datei schließen
                        .Close()
                    End Try
                End With
            Catch ex As Exception
                bRetVal = False
            End Try

            ' Rückgabewert setzen
            mbSave = bRetVal
        End Function

        ''' <summary>
        ''' Öffnet einen Projekt aus der übergebenen Datei
        ''' </summary>
        ''' <param name="sFile">als komplettes Pfad+Dateiname</param>
        ''' <returns>gibt an, ob das Öffnen erfolgreich war</returns>
        Private Function mbOpen(ByVal sFile As String) As Boolean
            '--------------------------------------------------------------------------------
            ' Beschreibung:  
            '
            ' Parameter:     sFile - Datei
            '
            ' Rückgabewert:  True oder False
            '
            ' Sonstiges:     -
            '--------------------------------------------------------------------------------
            Dim oXMLReader As XmlReader
            Dim bRetVal As Boolean = True
            Dim sNodeName As String
            Dim sSection As String = ""
            Dim sKey As String = ""
            Dim sValue As String = ""
            Dim oSection As Hashtable = Nothing

            ' XmlReader initialisiren, externe Ressourcen nicht auflösen
            Dim oTextReader As New XmlTextReader(sFile)
            oTextReader.XmlResolver = Nothing
            oXMLReader = oTextReader

            ' Collection leeren
            moSections.Clear()

            ' Versuchen, XML-Datei zu lesen
            Try
                With oXMLReader

                    ' Bei allen Nodes ausser ELEMENT und ENDELEMENT die While-Schleife ohne Aktion verlassen.
                    ' Das sind also Nodes, die in der Datei vorhanden sind, die wir aber nicht behandeln.

                    Do While .Read
                        ' Sollte etwas gefunden werden, was üer ein Element hinausgeht, auf ELEMENT abfragen.
                        Select Case .NodeType
                            ' Only the element names "Section" and "Key" are handled, and these
                            ' names are case-sensitive. The root name and the nesting depth are
                            ' not checked.
                            Case XmlNodeType.Element
                                sNodeName = .Name
                                Select Case sNodeName
                                    Case "Section"

                                        ' Prüfen ob die Section im XML-File angeführt ist
                                        sSection = msGetSectionName(oXMLReader)

                                        ' Nur ausführen, wenn ein Sectionname gefunden wurde
                                        If sSection <> "" Then

                                            ' Prüfen ob die Sction bereits einmal angelegt wurde
                                            ' und dannach wird dieses Element oder ein neues 
                                            ' angelegt
                                            If moSections.Contains(sSection) Then
                                                ' A section name that appears more than once in the
                                                ' file reopens the table already collected, so the
                                                ' entries of both elements are merged. A later value
                                                ' overwrites an earlier one for the same key.
                                                oSection = DirectCast(moSections.Item(sSection), Hashtable)
                                            Else
                                                ' The new table is added to moSections only when the
                                                ' closing Section tag is reached.
                                                oSection = New Hashtable
                                            End If

                                        End If
                                    ' Keys are taken only while a named section is open. A Key
                                    ' with an empty or missing Name is ignored, but an empty Value
                                    ' is stored as an empty string.
                                    Case "Key"
                                        ' Nur ausführen, wenn eine Section aktiv ist
                                        If sSection <> "" Then

                                            ' Key-Name und Value auslesen
                                            mGetKeyAndValue(oXMLReader, sKey, sValue)

                                            ' Wenn Key und Value gefunden, und ein Hashtable bereitgestellt ist, versuchen, den entsprechenden Eintrag zu ändern bzw. hinzuzufügen
                                            If sKey <> "" And Not oSection Is Nothing Then
                                                ' If a key appears twice in the same section, the
                                                ' last value read wins.
                                                If oSection.Contains(sKey) Then
                                                    oSection.Item(sKey) = sValue
                                                Else
                                                    oSection.Add(sKey, sValue)
                                                End If
                                            End If
                                        End If
                                End Select

                            Case XmlNodeType.EndElement
                                sNodeName = .Name

                                ' Auf das Ende des Elements abfragen 
                                Select Case sNodeName
                                    ' A section is only added to moSections when its end tag is
                                    ' read. An empty element such as <Section Name="x"/> produces
                                    ' no EndElement node, so it is never registered. This is why
                                    ' mbSave closes sections with WriteFullEndElement and not
                                    ' WriteEndElement.
                                    Case "Section"

                                        ' Nur ausführen, wenn eine Section aktiv ist
                                        If sSection <> "" And Not oSection Is Nothing Then
                                            ' Section in Collection aufnehmen
                                            If moSections.Contains(sSection) Then moSections.Item(sSection) = oSection Else moSections.Add(sSection, oSection)

                                            ' aktive Section leeren
                                            sSection = ""
                                        End If

                                End Select
                        End Select
                    Loop

                    ' XMLReader schließen
                    .Close()
                End With
            Catch
                ' Sections read before the error stay in moSections, and the constructor ignores
                ' this result. A partly broken file therefore yields the entries that come before
                ' the broken point.
                bRetVal = False
                oXMLReader.Close()
            End Try

            ' Rückgabewert setzen
            mbOpen = bRetVal

        End Function

        ''' <summary>
        ''' holt den Sectionnamen aus dem aktuellen Element
        ''' </summary>
        ''' <param name="oXMLReader">angezogener XML-File. Ein XmlTextReader(gesamter Pfad+Dateiname) muss vorher angelegt worden sein.</param>
        ''' <returns>gibt den Sectionnamen als string retour</returns>
        Private Function msGetSectionName(ByVal oXMLReader As XmlReader) As String

            ' An element without a name attribute returns "", and mbOpen then skips that section
            ' and its keys. The attribute name is matched without regard to case, and if it
            ' appears more than once the last one wins.
            Dim sRetVal As String = ""

            With oXMLReader

                ' Wenn Attribute vorhanden
                If .AttributeCount > 0 Then

                    ' Über alle Attrbutes gehen
                    Do While .MoveToNextAttribute
                        ' Read name
                        If LCase(.Name) = "name" Then sRetVal = .Value
                    Loop
                End If

                msGetSectionName = sRetVal
            End With

        End Function

        ''' <summary>
        ''' holt Key aus dem XML-File
        ''' </summary>
        ''' <param name="oXMLReader">aktiver File. Muss sofort vor dem Aufruf geöffnet worden sein</param>
        ''' <param name="sKey">holt den Key aus der Section-Node</param>
        ''' <param name="sValue">holt value des Key und füllt diesen Wert in die Value aus der Node Key </param>
        Private Sub mGetKeyAndValue(ByVal oXMLReader As XmlReader, ByRef sKey As String, ByRef sValue As String)

            ' Both outputs are reset first so that a Key element without attributes does not reuse
            ' the name or value of the previous element.
            sKey = ""
            sValue = ""

            With oXMLReader

                ' Wenn Attribute vorhanden
                If .AttributeCount > 0 Then

                    ' Über alle Attrbutes gehen
                    Do While .MoveToNextAttribute
                        ' Read name
                        If LCase(.Name) = "name" Then sKey = .Value
                        ' Read value
                        If LCase(.Name) = "value" Then sValue = .Value
                    Loop
                End If

            End With
        End Sub

        ''' <summary>
        ''' gibt die Keys einer Section zurück
        ''' </summary>
        ''' <param name="oSection">übernimmt die Section in Form eines Hashtable</param>
        ''' <returns>gibt die Keys als String-Array zurück</returns>
        Private Function msGetKeys(ByVal oSection As Hashtable) As String()

            ' Array in der richtigen Größe dimensionieren
            Dim sRetVal(oSection.Count - 1) As String

            ' Wenn vorhanden, Keys in das Array schreiben
            If oSection.Count > 0 Then oSection.Keys.CopyTo(sRetVal, 0)

            ' Keys als Array zurückgeben
            msGetKeys = sRetVal

        End Function

        ''' <summary>
        ''' gibt die values einer Section als String-Array zurück
        ''' </summary>
        ''' <param name="oSection">übernimmt die Section in Form eines Hashtable</param>
        ''' <returns>gibt die values der übergebnenen Section als String-Array zurück</returns>
        Private Function msGetValues(ByVal oSection As Hashtable) As String()
            ' Array in der richtigen Größe dimensionieren
            Dim sRetVal(oSection.Count - 1) As String
            Dim iCurrent As Integer = 0

            ' Alle Einträge als Key=Wert in das Array schreiben
            Dim oHash As IDictionaryEnumerator = DirectCast(oSection.Keys.GetEnumerator(), IDictionaryEnumerator)

            oHash.Reset()
            Do While oHash.MoveNext
                ' A key stored with Nothing as its value makes ToString throw here. This can
                ' happen through bWriteString with a Nothing value, but not after a reload,
                ' because mbSave writes Nothing as an empty attribute.
                sRetVal(iCurrent) = oHash.Key & "=" & oHash.Value.ToString()
                iCurrent += 1
            Loop

            ' Werte als Array zurückgeben
            msGetValues = sRetVal
        End Function

    End Class

    Public Module mdlGlobalIO

        ''' <summary>
        ''' gibt die File-Type-Description zur Dateiendung zurück
        ''' </summary>
        ''' <param name="sFileExt">Dateierweiterung</param>
        ''' <returns>Description als string retour</returns>
        Public Function gsGetFileExtDescription(ByVal sFileExt As String) As String
            Dim oKeyRoot As RegistryKey
            Dim oKey As RegistryKey
            Dim sRegName As String
            Dim sRetVal As String = ""

            ' Each lookup opens the extension key, reads its default value as the name of a second
            ' key, and opens that name under the same root. A missing key gives Nothing, and the
            ' following GetValue call throws into the empty Catch, so the fallback text stays.
            oKeyRoot = Registry.ClassesRoot
            oKey = Registry.ClassesRoot

            ' Punkt am Anfang der Dateiendung prüfen
            If Mid(sFileExt, 1, 1) <> "." Then sFileExt = "." & sFileExt

            ' Prepare default value for subkey
            sRetVal = UCase(Mid(sFileExt, 2)) & "-Datei"

            ' Versuchen, die Information auszulesen
            Try
                oKeyRoot = oKeyRoot.OpenSubKey(sFileExt)
                sRegName = CStr(oKeyRoot.GetValue(""))
                oKey = oKey.OpenSubKey(sRegName)
                ' If the second key exists but has no default value, CStr(Nothing) returns "" and
                ' replaces the fallback text.
                sRetVal = CStr(oKey.GetValue(""))
            Catch
            Finally
                mCloseSubKey(oKeyRoot)
                mCloseSubKey(oKey)
            End Try

            ' Retval retour
            gsGetFileExtDescription = sRetVal

        End Function

        ''' <summary>
        ''' gibt das Programm zur Durchführung der Programmerweiterung zurück
        ''' </summary>
        ''' <param name="sFileExt">Dateierweiterung</param>
        ''' <returns>Registrierte Applikation als string retour</returns>
        Public Function gsGetFileExtApplication(ByVal sFileExt As String) As String
            Dim oKeyRoot As RegistryKey
            Dim oKey As RegistryKey
            Dim sRegName As String
            Dim asAppWithParams() As String
            Dim sRetVal As String = ""

            oKeyRoot = Registry.ClassesRoot
            oKey = Registry.ClassesRoot

            ' Punkt am Anfang der Dateiendung prüfen
            If Mid(sFileExt, 1, 1) <> "." Then sFileExt = "." & sFileExt

            ' Versuchen, die Information auszulesen
            Try
                oKeyRoot = oKeyRoot.OpenSubKey(sFileExt)
                sRegName = CStr(oKeyRoot.GetValue(""))
                oKey = oKey.OpenSubKey(sRegName & "\shell\open\command")
                ' The command line is split at the double quotes, and element 1 is the text inside
                ' the first pair. For "\"app.exe\" \"%1\"" this gives app.exe. A command without
                ' quotes has only one element, so index 1 throws and the result stays "".
                asAppWithParams = Split(CStr(oKey.GetValue("")), """")
                sRetVal = asAppWithParams(1)
            Catch
            Finally
                mCloseSubKey(oKeyRoot)
                mCloseSubKey(oKey)
            End Try

            ' Retval retour
            gsGetFileExtApplication = sRetVal

        End Function

        ''' <summary>
        ''' gibt das Icon zur Dateiendung zurück
        ''' </summary>
        ''' <param name="sFileExt">Dateierweiterung</param>
        ''' <param name="nIcon">Icon-Nummer als Integer</param>
        ''' <returns>übergibt den Icon als string retour</returns>
        Public Function gsGetFileExtIcon(ByVal sFileExt As String, ByRef nIcon As Integer) As String
            Dim oKeyRoot As RegistryKey
            Dim oKey As RegistryKey
            Dim sRegName As String
            Dim nPos As Integer
            Dim sRetVal As String = ""

            oKeyRoot = Registry.ClassesRoot
            oKey = Registry.ClassesRoot

            ' Punkt am Anfang der Dateiendung prüfen
            If Mid(sFileExt, 1, 1) <> "." Then sFileExt = "." & sFileExt

            ' Versuchen, die Information auszulesen
            Try
                oKeyRoot = oKeyRoot.OpenSubKey(sFileExt)
                sRegName = CStr(oKeyRoot.GetValue(""))
                oKey = oKey.OpenSubKey(sRegName & "\DefaultIcon")
                sRetVal = CStr(oKey.GetValue(""))

                ' Enthält der Values ein Komma, muss der Iconindex ermittelt werden
                nPos = InStrRev(sRetVal, ",")
                If nPos > 0 Then
                    nIcon = Nz(Trim$(Right$(sRetVal, Len(sRetVal) - nPos)), 0)
                    sRetVal = Trim$(Left$(sRetVal, nPos - 1))
                End If

            Catch
            Finally
                mCloseSubKey(oKeyRoot)
                mCloseSubKey(oKey)
            End Try

            ' Retval retour
            gsGetFileExtIcon = sRetVal

        End Function

        Private Sub mCloseSubKey(ByVal oKey As RegistryKey)
            If oKey IsNot Nothing AndAlso oKey IsNot Registry.ClassesRoot Then oKey.Close()
        End Sub

        ''' <summary>
        ''' gibt einen Namen für ein temp.File retour
        ''' </summary>
        ''' <param name="sFileExt">Dateierweiterung</param>
        ''' <returns>retourniert den Namen als string</returns>
        Public Function gsGetTempFileByExtension(ByVal sFileExt As String) As String
            ' The name is always "tmp" followed by the extension, so the extension must include
            ' its dot ("pdf" gives "tmppdf"). Every call with the same extension returns the same
            ' path, and an existing file is reused as it is.
            Dim sRetVal As String = Combine(GetTempPath(), "tmp" & sFileExt)

            ' Prüfen ob File bereits existiert
            If Not File.Exists(sRetVal) Then

                Try
                    ' File anlegen
                    Dim oSW As StreamWriter

                    oSW = File.CreateText(sRetVal)

                    ' Etwas hineinschreiben. Manche Codecs wollen sonst nicht funktionieren
                    oSW.WriteLine("Test")

                    ' Datei schließen
                    oSW.Close()
                Catch
                    ' An empty string means that the file could not be created.
                    sRetVal = ""
                End Try

            End If

            ' Name retour
            gsGetTempFileByExtension = sRetVal

        End Function

        ''' <summary>
        ''' serialisiert ein Object und wandelt es in einen XML-String um
        ''' </summary>
        ''' <param name="oObj">angegebenes Objekt</param>
        ''' <returns>Übergibt XML-String</returns>
        Public Function gsXMLSerialize(ByVal oObj As Object) As String
            ' A Nothing object throws here, because GetType is called on it.
            Dim oSerializer As XmlSerializer = New XmlSerializer(oObj.GetType())
            Dim sRetVal As String = ""
            Dim oMStream As New MemoryStream()

            ' Serialisierung durchführen
            oSerializer.Serialize(oMStream, oObj)

            ' Stream lesen
            Dim oSR As StreamReader = New StreamReader(oMStream)
            ' Serialize leaves the position at the end of the stream, so it is moved back to the
            ' start before reading.
            oSR.BaseStream.Seek(0, SeekOrigin.Begin)

            sRetVal = oSR.ReadToEnd()
            ' Closing the reader also closes oMStream.
            oSR.Close()

            ' Stream zu
            oMStream.Close()

            ' Daten zurückgeben
            gsXMLSerialize = sRetVal

        End Function

        ''' <summary>
        ''' deserialisiert ein Objekt und erstellt in diesen Prozess ein neues Objekt
        ''' </summary>
        ''' <param name="tObj">übernimmt die Art des Objekts welches dieservorgang durchläuft - Bsp. Typeof(realobjectname)</param>
        ''' <param name="sXML">angegebene XML-String</param>
        ''' <returns>liefert das neue Objekt retour</returns>
        Public Function gsXMLDeSerialize(ByVal tObj As Type, ByVal sXML As String) As Object
            ' The serializer is built outside the Try, so a Nothing type throws to the caller. Any
            ' error inside the Try, such as malformed XML, returns Nothing instead.
            Dim oDeserializer As XmlSerializer = New XmlSerializer(tObj)

            Try
                ' Neuen Stream anlegen
                Dim oStream As New MemoryStream()
                Dim oSW As New StreamWriter(oStream)

                oSW.BaseStream.Seek(0, SeekOrigin.End)

                ' Daten mit Streamwriter in Memorystream kopieren
                oSW.WriteLine(sXML)
                oSW.Close()

                ' Stream neu anlegen und aus dem Buffer lesen
                oStream = New MemoryStream(oStream.ToArray())

                ' Deserialisierung ausführen und Objekt retour geben
                gsXMLDeSerialize = oDeserializer.Deserialize(oStream)

                ' Hintere Stream-Kopie schließen, um System zu entlasten
                oStream.Close()

            Catch
                ' Leeres Objekt im Fehlerfall retour
                gsXMLDeSerialize = Nothing
            End Try

        End Function

        ''' <summary>
        ''' schreibt liste in einen File
        ''' </summary>
        ''' <param name="oList">Arraylist - Liste</param>
        ''' <param name="sFilename">angegebener Dateiname</param>
        ''' <returns>gibt an, ob das Schreiben der Arraylist in die Datei erfolgreich war</returns>
        Public Function gbWriteArrayListToFile(ByVal oList As ArrayList, ByVal sFilename As String) As Boolean
            Dim bRetVal As Boolean = False
            Dim sLine As String

            ' Directory vorhanden?
            If Directory.Exists(GetDirectoryName(sFilename)) Then
                ' FileMode.Create replaces any existing file. This constructor runs outside the
                ' Try, so an access error throws to the caller.
                Dim fs As New FileStream(sFilename, FileMode.Create,
                    FileAccess.Write)
                ' Encoding.Default is the system ANSI code page. goReadArrayListFromFile uses the
                ' same encoding, so text written here reads back the same on the same machine.
                Dim sw As New StreamWriter(fs, Encoding.Default)

                Try
                    ' Each element is converted to String when it is assigned to sLine. An element
                    ' that cannot be converted throws, and the method then returns False with the
                    ' file partly written.
                    For Each sLine In oList
                        sw.WriteLine(sLine)
                    Next
                    ' The Finally block closes only the FileStream, which does not flush the
                    ' StreamWriter's buffer. Without this Flush the last buffered lines would be
                    ' lost. If an exception occurs before this line, the file is left truncated
                    ' and the method returns False.
                    sw.Flush()
                    bRetVal = True
                Catch ex As Exception
                Finally
                    ' File schließen
                    fs.Close()
                End Try

            End If

            ' Rückgabewert zurückreichen
            gbWriteArrayListToFile = bRetVal

        End Function

        ''' <summary>
        ''' holt Inhalt aus dem File und füllt diesen in eine Arraylist
        ''' </summary>
        ''' <param name="sFilename">angegebener Filename. Bsp.: "C:\test.txt"</param>
        ''' <returns>gibt öhne übergabe eine arrayliste zurück</returns>
        Public Function goReadArrayListFromFile(ByVal sFilename As String) As ArrayList
            ' Nothing is returned for a missing file or a read error, and an empty list for an
            ' empty file. Callers must check for Nothing.
            Dim oList As ArrayList = Nothing
            Dim sLine As String

            ' Datei muss vorhanden sein, sonst Nothing retour
            If File.Exists(sFilename) Then
                ' Neuen Output-Buffer (Arraylist) anlegen
                oList = New ArrayList

                ' This constructor runs outside the Try, so a file that exists but cannot be
                ' opened throws to the caller.
                Dim fs As New FileStream(sFilename, FileMode.Open,
                    FileAccess.Read)
                Dim sr As New StreamReader(fs, Encoding.Default)

                Try

                    ' Peek returns -1 at the end of the stream, so every line is read, including
                    ' empty lines.
                    Do While sr.Peek <> -1
                        sLine = sr.ReadLine()
                        oList.Add(sLine)
                    Loop

                Catch ex As Exception
                    ' Buffer setzen
                    oList = Nothing
                Finally
                    ' File schließen, falls erforderlich
                    sr.Close()
                End Try
            End If

            goReadArrayListFromFile = oList
        End Function

        ''' <summary>
        ''' ermittelt die Fileversion der übergebenen Datei ab
        ''' </summary>
        ''' <param name="sFilename">angegebener Dateiname. Bsp: "C:\test.txt"</param>
        ''' <returns>retourniert die Dateiversion</returns>
        Public Function gsGetFileVersion(ByVal sFilename As String) As String
            ' Position 0 returns the full FileVersion text.
            Return gsGetFileVersion(sFilename, 0)
        End Function

        ''' <summary>
        ''' ermittelt die Version einer Datei
        ''' </summary>
        ''' <param name="sFilename">Dateiname</param>
        ''' <param name="iToPosition">0=Auto; 1=Major; 2=Minor; 3=Build; 4=Private</param>
        ''' <returns>gibt die Version der Datei als String zurück</returns>
        Public Function gsGetFileVersion(ByVal sFilename As String, ByVal iToPosition As Integer) _
            As String

            Dim oVersionInfo As FileVersionInfo
            Dim sRetVal As String = ""

            ' A missing file returns "".
            If File.Exists(sFilename) Then
                ' Versionsinfo abholen
                oVersionInfo = FileVersionInfo.GetVersionInfo(sFilename)

                If iToPosition = 0 Then
                    sRetVal = oVersionInfo.FileVersion
                Else
                    ' Major-Version
                    sRetVal = CStr(oVersionInfo.FileMajorPart)
                    If iToPosition >= 2 Then sRetVal = sRetVal & "." & oVersionInfo.FileMinorPart
                    If iToPosition >= 3 Then sRetVal = sRetVal & "." & oVersionInfo.FileBuildPart
                    If iToPosition = 4 Then sRetVal = sRetVal & "." & oVersionInfo.FilePrivatePart

                End If
            End If

            ' Wert retour
            gsGetFileVersion = sRetVal

        End Function

    End Module

End Namespace
