Imports System.Reflection
Imports System.Security
Imports System.Windows.Forms

Imports bravovel.globals.shared
Imports bravovel.globals.shared.Database

Imports bravovel.globals.win.database

Imports renralin.framework.Database

Namespace database

    ''' <summary>
    ''' Process-wide registry that scans a folder for database connector assemblies, registers the
    ''' connectors with the database engine, and maps each database system name, lowercased, to an
    ''' editor-form type that is loaded only when first requested.
    ''' </summary>
    Public Class clsDatabaseSystems

#Region " Mitgliedsvariablen "

        ''' <summary>
        ''' Single shared instance, created on the first call to GetInstance.
        ''' </summary>
        Private Shared moInstance As clsDatabaseSystems = Nothing


        ''' <summary>
        ''' Keyed by the lowercased database system name, so lookups ignore case.
        ''' </summary>
        Private moDatabaseEditors As Collections.Generic.Dictionary(Of String, clsDatabaseConnectorForms)


#End Region

#Region " Nested Classes "

        ''' <summary>
        ''' Remembers an assembly path and a type name, and creates the editor object only on the
        ''' first request.
        ''' </summary>
        Private Class clsDatabaseConnectorForms

#Region " Instanzvariablen "

            Private msAssemblyPath As String
            Private msTypeName As String

            Private moConnectorForm As IDatabaseConnectorForms

#End Region

#Region " Konstruktor "

            Public Sub New(ByVal AssemblyPath As String, _
                            ByVal TypeName As String)
                msAssemblyPath = AssemblyPath
                msTypeName = TypeName

                moConnectorForm = Nothing
            End Sub

#End Region

#Region " Öffentliche Funktionen "

            Public Function GetConnectorForm() As IDatabaseConnectorForms

                If moConnectorForm Is Nothing Then
                    ' On first use the assembly is loaded with LoadFrom and the instance is
                    ' cached. If CreateInstance finds no such type, the field stays Nothing and
                    ' the next call tries again.
                    Dim oAssembly As [Assembly] = [Assembly].LoadFrom(msAssemblyPath)

                    moConnectorForm = CType(oAssembly.CreateInstance(msTypeName), IDatabaseConnectorForms)
                End If

                Return moConnectorForm
            End Function

#End Region


        End Class

#End Region

#Region " Private Funktionen "

        Private Sub New()
            moInstance = Nothing
            moDatabaseEditors = New Generic.Dictionary(Of String, clsDatabaseConnectorForms)
        End Sub

#End Region

#Region " Shared Members "

        Public Shared Function GetInstance() As clsDatabaseSystems
            If moInstance Is Nothing Then moInstance = New clsDatabaseSystems
            Return moInstance
        End Function

#End Region

#Region " public Accessor Members "

        Public Function GetConnectorForms(ByVal sDatabaseSystem As String) As IDatabaseConnectorForms
            ' The name is lowercased to match the keys added in ExamineEditorAssembly; a system
            ' with no registered editor returns Nothing.
            If moDatabaseEditors.ContainsKey(LCase(sDatabaseSystem)) Then
                Return moDatabaseEditors.Item(LCase(sDatabaseSystem)).GetConnectorForm()
            Else
                Return Nothing
            End If
        End Function

#End Region

#Region " Underlying Members "

        Public Sub RegisterDatabaseConnectors(ByVal oDatabaseEngine As clsFrameworkDatabaseEngine, _
                                                Optional dllPath As String = "")
            Dim oTempDll As Assembly
            Dim sAssemblyFullFileName As String
            Dim sPluginDirectory As String
            Dim sPluginFiles() As String
            Dim oAppDomain As AppDomain

            '*
            '* First of all load database connector assemblythen the connector forms assembly to registry
            '*
            '* Then look for Database connector assemblies...
            If String.IsNullOrEmpty(dllPath) Then
                sPluginDirectory = System.Windows.Forms.Application.StartupPath
            Else
                sPluginDirectory = dllPath
            End If

            ' A temporary domain is used to inspect candidate files; it is unloaded in Finally
            ' whether or not a registration throws.
            oAppDomain = AppDomain.CreateDomain("renralin.temp.dbdomain")
            Try
                ' Connectors are scanned before editors because ExamineEditorAssembly accepts an
                ' editor only when a connector for its database system is already registered.
                sPluginFiles = IO.Directory.GetFiles(sPluginDirectory, "*.shared.database.connectors.*.dll")

                '*
                '* Zunächst die Database-Connectors laden
                '*
                For Each sAssemblyFileName As String In sPluginFiles
                    Try
                        sAssemblyFullFileName = sAssemblyFileName

                        '*
                        '* Load only the lightweight assembly into the separate AppDomain
                        '*
                        oTempDll = oAppDomain.Load(AssemblyName.GetAssemblyName(sAssemblyFullFileName))
                        ' Each file has its own Try, so an assembly that cannot be loaded or
                        ' examined is traced and skipped without stopping the scan.
                        ExamineAssembly(oTempDll, oDatabaseEngine)
                    Catch ex As Exception
                        Diagnostics.Trace.TraceError("Database connector assembly could not be registered: " & sAssemblyFileName & ": " & ex.ToString())
                    End Try
                Next

                '* Then look for Database connector editor assemblies...
                sPluginFiles = IO.Directory.GetFiles(sPluginDirectory, "*.win.database.connectors.*.dll")

                '*
                '* Jetzt die Database-Connector-Editoren laden
                '*
                For Each sAssemblyFileName As String In sPluginFiles
                    Try
                        sAssemblyFullFileName = sAssemblyFileName

                        '*
                        '* Load only the lightweight assembly into the separate AppDomain
                        '*
                        oTempDll = oAppDomain.Load(AssemblyName.GetAssemblyName(sAssemblyFullFileName))
                        ExamineEditorAssembly(oTempDll, oDatabaseEngine)
                    Catch ex As Exception
                        Diagnostics.Trace.TraceError("Database connector editor assembly could not be registered: " & sAssemblyFileName & ": " & ex.ToString())
                    End Try
                Next

            Finally
                ' Runs even if GetFiles throws, for example when the folder does not exist.
                AppDomain.Unload(oAppDomain)
            End Try
        End Sub

        ''' <summary>
        ''' For every public, non-abstract type implementing IDatabaseConnector, registers one
        ''' instance under its sDatabaseSystem name unless that name is already taken.
        ''' </summary>
        Private Sub ExamineAssembly(ByVal oTempDLL As [Assembly], _
                                    ByVal oDatabaseEngine As clsDatabaseEngine)

            Dim oImplements As Type
            Dim oToBeImplemented As Type
            Dim oDatabaseConnector As IDatabaseConnector

            '*
            '* Loop through all public types in this dll
            '*
            For Each oImplements In oTempDLL.GetTypes()
                If oImplements.IsPublic Then
                    '*
                    '* Don't try interfaces or anything abstract because we can't construct them
                    '*
                    If Not (((oImplements.Attributes And TypeAttributes.Abstract) = TypeAttributes.Abstract)) Then
                        ' The interface is matched by simple name, ignoring case, rather than by
                        ' type identity.
                        oToBeImplemented = oImplements.GetInterface(GetType(IDatabaseConnector).Name, True)

                        If Not oToBeImplemented Is Nothing Then
                            ' This instance is created only to read its sDatabaseSystem name.
                            oDatabaseConnector = CType(oTempDLL.CreateInstance(oImplements.FullName), IDatabaseConnector)
                            ' The first connector registered for a database system wins; later
                            ' types reporting the same name are skipped.
                            If oDatabaseEngine.goGetDatabaseConnector(oDatabaseConnector.sDatabaseSystem) Is Nothing Then
                                '*
                                '* Load the assembly
                                '*
                                Dim oAssembly As [Assembly] = [Assembly].LoadFrom(oTempDLL.Location)
                                oDatabaseConnector = CType(oAssembly.CreateInstance(oImplements.FullName), IDatabaseConnector)
                                oDatabaseEngine.RegisterDatabaseSystem(oDatabaseConnector.sDatabaseSystem, oDatabaseConnector)
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' For every public, non-abstract type implementing IDatabaseConnectorForms, records its
        ''' assembly path and type name under the lowercased database system name, provided a
        ''' connector for that system exists.
        ''' </summary>
        Private Sub ExamineEditorAssembly(ByVal oTempDLL As [Assembly], _
                                           ByVal oDatabaseEngine As clsFrameworkDatabaseEngine)

            Dim oImplements As Type
            Dim oToBeImplemented As Type
            Dim oDatabaseEditor As IDatabaseConnectorForms

            '*
            '* Loop through all public types in this dll
            '*
            For Each oImplements In oTempDLL.GetTypes()
                If oImplements.IsPublic Then
                    '*
                    '* Don't try interfaces or anything abstract because we can't construct them
                    '*
                    If Not (((oImplements.Attributes And TypeAttributes.Abstract) = TypeAttributes.Abstract)) Then
                        oToBeImplemented = oImplements.GetInterface(GetType(IDatabaseConnectorForms).Name, True)

                        If Not oToBeImplemented Is Nothing Then
                            ' Created only to read DatabaseSystem; the stored entry builds its own
                            ' instance later, in GetConnectorForm.
                            oDatabaseEditor = CType(oTempDLL.CreateInstance(oImplements.FullName), IDatabaseConnectorForms)

                            '*
                            '* Inserting the connector-form only if a corresponding connector exists
                            '*
                            If Not CType(oDatabaseEngine, clsDatabaseEngine).goGetDatabaseConnector(oDatabaseEditor.DatabaseSystem) Is Nothing Then
                                ' The first editor found for a database system is kept; duplicates
                                ' are ignored.
                                If Not moDatabaseEditors.ContainsKey(LCase(oDatabaseEditor.DatabaseSystem)) Then
                                    moDatabaseEditors.Add(LCase(oDatabaseEditor.DatabaseSystem), New clsDatabaseConnectorForms(oTempDLL.Location, oImplements.FullName))
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End Sub

#End Region


    End Class

End Namespace
