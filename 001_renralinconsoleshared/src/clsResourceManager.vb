' Extends ComponentResourceManager so that form designer texts can be overridden by translations
' stored in the SYS_SprachenControls table. An instance loads two dictionaries for its form on
' first use, one for the current culture key and one for the "(none)" key. GetString and
' ApplyResources look a key up in the culture dictionary, then in the "(none)" dictionary, and
' last take the designer value. The shared methods ReApplyResources, ReApplyItemResources and
' ApplyAllResources re-translate a form that is already built. They work through
' clsResourceReader, walk the form's de-DE resource set and set control properties by reflection
' through oGetObj.
Imports System.Globalization
Imports System.Threading
Imports System.ComponentModel
Imports System.Resources
Imports renralin.framework

Public Class clsResourceManager
    Inherits ComponentResourceManager

    Private moManager As clsResourceManager = Nothing
    ''' <summary>
    ''' Full type name of the form; used as the Form filter in the queries of
    ''' LoadResourceStringDict.
    ''' </summary>
    Private msForm As String
    Private moLocalResource As ResourceManager
    ''' <summary>
    ''' De-DE resource set whose keys decide which entries ApplyResources translates; reloaded if it
    ''' is Nothing.
    ''' </summary>
    Private moResourceSet As ResourceSet
    ''' <summary>
    ''' Both dictionaries map a resource key such as "btnOk.Text" to its text and stay Nothing until
    ''' LoadResourceStringDict runs.
    ''' </summary>
    Private mResourceStringDict As Dictionary(Of String, String)
    Private mResourceStringDictDefault As Dictionary(Of String, String)
    ''' <summary>
    ''' Empty until the first load; after that it is read once and kept for the lifetime of the
    ''' instance.
    ''' </summary>
    Private msCultureKey As String = String.Empty


    Public Sub New(ByVal oType As Type)
        MyBase.New(oType)
        msForm = oType.FullName
        moLocalResource = New ResourceManager(oType)
        ' CreateIfNotExists and tryParents are both True, so the parent or neutral resources are
        ' returned when no de-DE resources exist.
        moResourceSet = moLocalResource.GetResourceSet(New CultureInfo("de-DE"), True, True)
    End Sub

    Public Overrides Function [GetString](ByVal name As String) As String
        ' Uses the thread's CurrentUICulture, which clsResourceReader's culture setters assign.
        Return Me.GetString(name, Thread.CurrentThread.CurrentUICulture)
    End Function


    ''' <summary>
    ''' Get the Value of the corresponding Resource and fallback on the Designer generated ressources
    ''' </summary>
    Public Overrides Function [GetString](ByVal name As String, culture As CultureInfo) As String
        Dim sResult As String = ""
        ' Liefert primär die Ressourcen für die Designer Ebenen
        Dim objString As String

        ' The designer value is fetched first because it is the final fallback and the whole
        ' result when there is no database.
        objString = MyBase.GetString(name, culture)

        If goData.oDatabases.Count = 0 Then Return objString

        ' The dictionaries are loaded once per instance, so a later culture change does not
        ' refresh them.
        If mResourceStringDict Is Nothing Then
            LoadResourceStringDict(culture)
        End If

        If moResourceSet Is Nothing Then
            moResourceSet = moLocalResource.GetResourceSet(New CultureInfo("de-DE"), True, True)
        End If


        ' Lookup order, for example for "btnOk.Text": a culture row "Save" wins; with no culture
        ' row, a "(none)" row is used; with neither, the designer text from MyBase is returned.
        If mResourceStringDict.ContainsKey(name) Then
            sResult = mResourceStringDict(name).ToString
        Else
            If mResourceStringDictDefault.ContainsKey(name) Then
                sResult = mResourceStringDictDefault(name).ToString
            Else
                sResult = objString
            End If
        End If

        Return sResult

    End Function

    ''' <summary>
    ''' Redo the Language translation
    ''' </summary>
    Public Shared Sub ReApplyResources(ByVal oForm As System.Windows.Forms.Form, ByVal culture As CultureInfo)
        Dim objProperty As Reflection.PropertyInfo
        Dim resources As List(Of ResourceSettings)
        Dim objResourcesFilterd As List(Of ResourceSettings)
        Dim culKey As String = ""

        ' Loads every row for this form under the reader's current culture key; the form is
        ' identified by its full type name, as in msForm.
        resources = clsResourceReader.GetInstance.gsGetAllResourceStrings(oForm.[GetType]().FullName, clsResourceReader.GetInstance().sCultureKey)

        ' With no rows, ApplyAllResources sets texts from the database or designer defaults and
        ' seeds missing rows; the loops below then find no matching rows.
        If resources.Count = 0 Then
            ApplyAllResources(oForm, culture)
        End If

        '' first we handle the Form itself
        Dim oCtrl As Control
        Dim rm As ResourceManager = New ResourceManager(oForm.[GetType]())
        Dim resourceSet As ResourceSet = rm.GetResourceSet(New CultureInfo("de-DE"), True, True)
        ' Keys of the enumeration have the form "controlName.Property".
        Dim em As IDictionaryEnumerator = resourceSet.GetEnumerator()

        em.Reset()

        While em.MoveNext()
            ' Only string entries are handled; keys starting with ">>" or "Appearance" are
            ' skipped.
            If Not CStr(em.Key).StartsWith(">>") And Not CStr(em.Key).StartsWith("Appearance") And em.Value.[GetType]().Equals(GetType(String)) Then
                ' Keeps the rows whose Property equals the full resource key.
                objResourcesFilterd = resources.Where(Function(res) res.PropertyName = em.Key).Select(Function(res) res).ToList()


                If oForm.Controls.Find(CStr(em.Key), True).Count > 0 Then
                    oCtrl = oForm.Controls.Find(CStr(em.Key), True).First
                    For Each objResourceItem As ResourceSettings In objResourcesFilterd
                        Try
                            ' oGetObj drops the first key segment and resolves the rest as a
                            ' property path on the control; any failure is swallowed so the
                            ' remaining rows are still applied.
                            objProperty = oGetObj(oCtrl, em.Key.ToString())
                            objProperty.SetValue(oCtrl, objResourceItem.Value, Nothing)
                        Catch ex As Exception

                        End Try
                    Next objResourceItem
                End If
            End If
        End While

        ' Only the direct child controls of the form get their Items and Groups translated here.
        For Each oCtrl In oForm.Controls
            ReApplyItemResources(oCtrl, resources)
        Next
    End Sub

    ''' <summary>
    ''' Translates the elements of a control's Items and Groups collections; each element needs a
    ''' Name property, read late-bound. A row matches when the first segment of its Property starts
    ''' with that name. For example, item "barItem1" matches "barItem1.Caption" and, because this is
    ''' a prefix test, also "barItem10.Caption".
    ''' </summary>
    Public Shared Sub ReApplyItemResources(ByVal control As Control, ByVal resources As List(Of ResourceSettings))
        Dim objProperty As Reflection.PropertyInfo
        Dim objResourcesFilterd As List(Of ResourceSettings)
        Dim oListKey As String

        If Not oGetObj(control, "Items") Is Nothing Then
            For Each oDevExItem In oGetObj(control, "Items").GetValue(control, Nothing)
                oListKey = oDevExItem.Name
                objResourcesFilterd = resources.Where(Function(x) x.PropertyName.Split(".").First.StartsWith(oListKey)).Select(Function(res) res).ToList
                For Each objResourceItem As ResourceSettings In objResourcesFilterd
                    Try
                        ' For "barItem1.Caption", oGetObj drops "barItem1" and returns the Caption
                        ' property of the item.
                        objProperty = oGetObj(oDevExItem, objResourceItem.PropertyName)
                        objProperty.SetValue(oDevExItem, objResourceItem.Value, Nothing)
                    Catch ex As Exception

                    End Try
                Next objResourceItem
            Next
        End If


        ' Same matching and assignment as for Items, applied to the Groups collection.
        If Not oGetObj(control, "Groups") Is Nothing Then
            For Each oDevExItem In oGetObj(control, "Groups").GetValue(control, Nothing)
                oListKey = oDevExItem.Name
                objResourcesFilterd = resources.Where(Function(x) x.PropertyName.Split(".").First.StartsWith(oListKey)).Select(Function(res) res).ToList
                For Each objResourceItem As ResourceSettings In objResourcesFilterd
                    Try
                        objProperty = oGetObj(oDevExItem, objResourceItem.PropertyName)
                        objProperty.SetValue(oDevExItem, objResourceItem.Value, Nothing)
                    Catch ex As Exception

                    End Try
                Next objResourceItem
            Next
        End If
    End Sub

    ''' <summary>
    ''' For every string entry of the de-DE resource set, it asks clsResourceReader for the stored
    ''' text, passing the designer text as the default. It then sets that text on the control named
    ''' by the key's first segment. The reader inserts a new row holding the designer text when none
    ''' exists, so one run seeds the table for the form.
    ''' </summary>
    Public Shared Sub ApplyAllResources(ByVal oForm As System.Windows.Forms.Form, ByVal culture As CultureInfo)
        Dim resources As List(Of String) = New List(Of String)()
        Dim sControl As String
        Dim sDesignerText As String
        Dim sResourceText As String = ""
        Dim oCtrl As Object
        Dim rm As ResourceManager = New ResourceManager(oForm.[GetType]())
        Dim resourceSet As ResourceSet = rm.GetResourceSet(New CultureInfo("de-DE"), True, True)
        Dim em As IDictionaryEnumerator = resourceSet.GetEnumerator()

        em.Reset()


        While em.MoveNext()
            If Not CStr(em.Key).StartsWith(">>") And Not CStr(em.Key).StartsWith("Appearance") And em.Value.[GetType]().Equals(GetType(String)) Then
                ' The designer text is the default and the inserted value.
                sDesignerText = CStr(em.Value)
                ' Control name is the text before the first dot, e.g. "lblName.Text" gives
                ' "lblName".
                sControl = em.Key.ToString.Substring(0, em.Key.ToString.IndexOf("."))
                ' FirstOrDefault yields Nothing for a missing control; the SetValue below then
                ' fails inside the Try and the entry is skipped.
                oCtrl = oForm.Controls.Find(sControl, True).FirstOrDefault()
                sResourceText = clsResourceReader.GetInstance().gsGetResourceString(oForm.[GetType]().FullName, CStr(em.Key), clsResourceReader.GetInstance().sCultureKey, sDesignerText)
                Try
                    oGetObj(oCtrl, em.Key.ToString()).SetValue(oCtrl, sResourceText, Nothing)
                Catch ex As Exception

                End Try
            End If
        End While
    End Sub

    ''' <summary>
    ''' Designer code calls this once per component with its name. MyBase applies the designer
    ''' values first. Then the first string key starting with objectName plus "." is replaced by the
    ''' stored text, and the method exits after that key, so at most one property per component is
    ''' overridden.
    ''' </summary>
    Public Overrides Sub ApplyResources(ByVal value As Object, ByVal objectName As String, ByVal culture As CultureInfo)
        Dim resources As New List(Of String)()
        Dim sDesignerText As String
        Dim sResourceText As String = ""

        MyBase.ApplyResources(value, objectName, culture)

        ' Without a database, only the designer values applied by MyBase remain.
        If goData.oDatabases.Count = 0 Then Exit Sub

        If mResourceStringDict Is Nothing Then
            LoadResourceStringDict(culture)
        End If

        If moResourceSet Is Nothing Then
            moResourceSet = moLocalResource.GetResourceSet(New CultureInfo("de-DE"), True, True)
        End If

        ' Always enumerates the de-DE set from the constructor, whatever culture is passed in.
        Dim em As IDictionaryEnumerator = moResourceSet.GetEnumerator()

        em.Reset()

        While em.MoveNext()
            Try
                ' The trailing dot keeps "btn" from matching keys of "btnOk".
                If em.Key.ToString.StartsWith(objectName & ".") Then
                    If Not em.Value Is Nothing Then
                        If Not CStr(em.Key).StartsWith(">>") AndAlso Not CStr(em.Key).StartsWith("Appearance") AndAlso em.Value.[GetType]().Equals(GetType(String)) Then
                            sDesignerText = CStr(em.Value)

                            ' Same three-step lookup as GetString: culture dictionary, "(none)"
                            ' dictionary, designer text.
                            If mResourceStringDict.ContainsKey(CStr(em.Key)) Then
                                sResourceText = mResourceStringDict(CStr(em.Key)).ToString
                            Else
                                If mResourceStringDictDefault.ContainsKey(CStr(em.Key)) Then
                                    sResourceText = mResourceStringDictDefault(CStr(em.Key)).ToString
                                Else
                                    sResourceText = sDesignerText
                                End If
                            End If

                            Try


                                ' Dispatches on the runtime type name; the property assignments
                                ' below are late-bound on Object.
                                Select Case value.GetType.Name
                                    Case "SharedProps"
                                        ' An empty stored text leaves the designer caption in
                                        ' place.
                                        If sResourceText <> "" Then
                                            value.Caption = sResourceText
                                        End If
                                    Case "ColumnHeader"
                                        If sResourceText <> "" Then
                                            ' A column header gets the text both on its column's
                                            ' header caption and on its own caption.
                                            value.Column.Header.Caption = sResourceText
                                            value.Caption = sResourceText
                                        End If
                                    Case Else
                                        ' Other objects get the text through the property path
                                        ' resolved from the full key.
                                        Dim obj As Object = Me.oGetObj(value, em.Key.ToString)
                                        obj.SetValue(value, sResourceText, Nothing)
                                End Select

                            Catch ex As Exception

                            End Try
                            Exit Sub
                        End If
                    End If
                End If
            Catch
            End Try
        End While

    End Sub

    ''' <summary>
    ''' Resolves a dotted resource key to a PropertyInfo. The first segment is always dropped as the
    ''' object's own name. For "btn.Font.Size", the path "Font.Size" still contains a dot, so the
    ''' Font value becomes the new parent and the call recurses with "Font.Size", which drops "Font"
    ''' and returns Font's "Size" property. A key without a dot is used whole, because IndexOf
    ''' returns -1 and Substring starts at 0. An unknown final name yields Nothing from GetProperty.
    ''' </summary>
    Private Shared Function oGetObj(ByVal oParent As Object, ByVal sPath As String) As Reflection.PropertyInfo
        Dim oPropInfo As Reflection.PropertyInfo = Nothing
        Dim sComponentPath As String = sPath.Substring(sPath.IndexOf(".") + 1)
        Dim sComponentName As String = ""

        If sComponentPath.Contains(".") Then
            sComponentName = sComponentPath.Substring(0, sComponentPath.IndexOf("."))
            ' The rest of the path is resolved on the object that the property holds.
            If sComponentName = "SharedPropsInternal" Then
                oPropInfo = oGetObj(oParent.GetType.GetProperty("Caption").GetValue(oParent, Nothing), sComponentPath)
            Else
                oPropInfo = oGetObj(oParent.GetType.GetProperty(sComponentName).GetValue(oParent, Nothing), sComponentPath)
            End If
        Else
            oPropInfo = oParent.GetType.GetProperty(sComponentPath)
        End If

        Return oPropInfo

    End Function

    ''' <summary>
    ''' Fills both dictionaries with parameterized queries on the shared application connection,
    ''' which must already be open, because ExecuteReader is called without opening it. The culture
    ''' argument is not used; the key comes from msCultureKey. Two rows with the same Property make
    ''' Dictionary.Add throw.
    ''' </summary>
    Private Sub LoadResourceStringDict(culture As CultureInfo)
        Dim sSQL As String
        Dim oReader As SqlClient.SqlDataReader

        If goData.oDatabases.Count = 0 Then Exit Sub

        If CStr(msCultureKey) = "" Then
            ' The culture key is read once through gsGetRegistry for the current user.
            msCultureKey = gsGetRegistry(goUserData.UserID, , "System", "UserGrundlagen", "Sprache", "CultureKey")
        End If

        Me.mResourceStringDict = New Dictionary(Of String, String)
        sSQL = " select Property, Value from SYS_SprachenControls "
        sSQL = sSQL & " where  Form=@Form and CultureKey=@CultureKey order by Form, Property, CultureKey "

        Using cmd As New SqlClient.SqlCommand(sSQL, goData.oAppData.oConnection)
            cmd.Parameters.AddWithValue("@Form", If(msForm, String.Empty))
            cmd.Parameters.AddWithValue("@CultureKey", If(msCultureKey, String.Empty))
            oReader = cmd.ExecuteReader
            Do While oReader.Read
                Me.mResourceStringDict.Add(CStr(oReader.Item("Property")), CStr(oReader.Item("Value")))
            Loop
            oReader.Close()
        End Using

        Me.mResourceStringDictDefault = New Dictionary(Of String, String)()
        sSQL = " select Property, Value from SYS_SprachenControls "
        ' "(none)" is the same key clsResourceReader uses when no culture mapping exists, so these
        ' rows serve as language-neutral defaults.
        sSQL = sSQL & " where  Form=@Form and CultureKey='(none)' order by Form, Property, CultureKey "

        Using cmd As New SqlClient.SqlCommand(sSQL, goData.oAppData.oConnection)
            cmd.Parameters.AddWithValue("@Form", If(msForm, String.Empty))
            oReader = cmd.ExecuteReader
            Do While oReader.Read
                Me.mResourceStringDictDefault.Add(CStr(oReader.Item("Property")), CStr(oReader.Item("Value")))
            Loop
            oReader.Close()
        End Using

    End Sub

End Class
