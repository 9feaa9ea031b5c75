' Finds plug-in document applications by scanning the DLLs in a "doc" folder next to the
' executable and keeping each public, non-abstract type that implements IDocumentApplication.
' GetInstance hands out one shared object. The property builds the dictionary on its first read
' and returns the cached one after that. Each DLL's types are inspected through a temporary
' AppDomain. Matching types are created from the assembly loaded with LoadFrom and stored under
' their gsInterfaceName.
Imports System.IO

Public Class clsDocumentServices

    Private Shared moInstance As clsDocumentServices
    Private moDocumentApplications As Dictionary(Of String, IDocumentApplication) = Nothing
    '------------------------------------------------------
    Private Sub New()
        MyBase.New()
        moInstance = Nothing
    End Sub
    '------------------------------------------------------
    Public Shared Function GetInstance() As clsDocumentServices
        ' Created on the first call, and every later call returns the same object.
        If moInstance Is Nothing Then
            moInstance = New clsDocumentServices
        End If
        Return moInstance
    End Function
    '------------------------------------------------------
    Public ReadOnly Property GetDocumentAppplications() As Dictionary(Of String, IDocumentApplication)
        Get
            ' Discovery runs only once, so DLLs added to the folder afterwards are not seen.
            If moDocumentApplications Is Nothing Then
                moDocumentApplications = moFindApplications()
            End If
            Return moDocumentApplications
        End Get
    End Property
    '------------------------------------------------------
    Private Function moFindApplications() As Dictionary(Of String, IDocumentApplication)
        Dim aoFound As New Dictionary(Of String, IDocumentApplication)
        Dim oTempDomain As AppDomain
        Dim asFilesToExamine() As String
        Dim iDLL As Integer
        Dim sPlugInFolder As String

        oTempDomain = AppDomain.CreateDomain("app.box.temp.docdomain")
        ' If the folder is missing, the dictionary comes back empty.
        sPlugInFolder = Path.Combine(Application.StartupPath, "doc")
        If Directory.Exists(sPlugInFolder) Then
            asFilesToExamine = System.IO.Directory.GetFiles(sPlugInFolder, "*.dll")
            For iDLL = 0 To asFilesToExamine.Length - 1
                ' Any exception while loading or examining a DLL skips the rest of that DLL and
                ' scanning continues. This includes Add throwing on a duplicate name. Entries
                ' already added from that DLL stay.
                Try
                    Dim oTempDLL As System.Reflection.Assembly = oTempDomain.Load(System.Reflection.AssemblyName.GetAssemblyName(asFilesToExamine(iDLL)))
                    ExamineAssembly(oTempDLL, aoFound)
                Catch ex As Exception
                End Try
            Next
        End If
        ' done with the temp domain  
        AppDomain.Unload(oTempDomain)
        ' return the found interfaces
        Return aoFound
    End Function
    '------------------------------------------------------
    Private Sub ExamineAssembly(ByVal oTempDLL As Reflection.Assembly, ByVal oInterfaces As Dictionary(Of String, IDocumentApplication))
        Dim oCurType As Type
        Dim oInterface As Type
        Dim oNewInterface As IDocumentApplication
        Dim oRealAssembly As System.Reflection.Assembly

        For Each oCurType In oTempDLL.GetTypes()
            If oCurType.IsPublic Then
                ' Excludes abstract types, which cannot be instantiated. Interfaces also carry the
                ' Abstract flag, so they are excluded too.
                If (oCurType.Attributes And System.Reflection.TypeAttributes.Abstract) <> System.Reflection.TypeAttributes.Abstract Then

                    ' Matches on the interface's simple name, ignoring case.
                    oInterface = oCurType.GetInterface(GetType(IDocumentApplication).Name, True)
                    If Not oInterface Is Nothing Then
                        oRealAssembly = Reflection.Assembly.LoadFrom(oTempDLL.Location)
                        oNewInterface = CType(oRealAssembly.CreateInstance(oCurType.FullName), IDocumentApplication)
                        oInterfaces.Add(oNewInterface.gsInterfaceName, oNewInterface)
                    End If
                End If
            End If
        Next oCurType
    End Sub
End Class
