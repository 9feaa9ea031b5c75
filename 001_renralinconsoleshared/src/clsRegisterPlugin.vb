Imports System.Collections.ObjectModel

Imports renralin.console.plugins.[interface]

''' <summary>
''' Adapter for older callers: every registration is forwarded to a PluginRegistrator, and errors
''' from the Boolean overloads are kept for ErrorMessages.
''' </summary>
<Obsolete("Benutzen sie die Klasse PluginRegistrator.")>
Public Class clsRegisterPlugin
    Implements IPluginRegistrator

    Private Shared moInstance As clsRegisterPlugin
    Private moErrorMessages As System.Collections.Generic.List(Of String)

    ''' <summary>
    ''' Created on first use through NonObsoleteRegistrator and reused for every later call on this
    ''' instance.
    ''' </summary>
    Private mNonObsoleteRegistrator As IPluginRegistrator
    Private ReadOnly Property NonObsoleteRegistrator As IPluginRegistrator
        Get
            If mNonObsoleteRegistrator Is Nothing Then
                mNonObsoleteRegistrator = New PluginRegistrator()
            End If

            Return mNonObsoleteRegistrator
        End Get
    End Property

    Public Sub New()
        moErrorMessages = New System.Collections.Generic.List(Of String)()
    End Sub

    Public Shared Function GetInstance() As clsRegisterPlugin
        If moInstance Is Nothing Then
            moInstance = New clsRegisterPlugin
        End If

        Return moInstance
    End Function

    ''' <summary>
    ''' Returns the registrator's status directly and leaves ErrorMessages untouched. ToList copies
    ''' the sequence into a list, and a null dependingFiles throws ArgumentNullException there.
    ''' </summary>
    Public Function CompatibilityRegister(ByVal plugin As clsAvailablePlugin, ByVal dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus

        Return Me.NonObsoleteRegistrator.RegisterPlugin(plugin, dependingFiles.ToList())
    End Function

    ''' <summary>
    ''' The interface members are implemented privately, so they are reachable only through an
    ''' IPluginRegistrator reference. They simply route to CompatibilityRegister.
    ''' </summary>
    Private Function RegisterPlugin(ByVal plugin As clsAvailablePlugin, ByVal dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus Implements IPluginRegistrator.RegisterPlugin
        Return CompatibilityRegister(plugin, dependingFiles)
    End Function

    Public Function CompatibilityRegister(ByVal pluginFileName As String, ByVal dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus

        Return Me.NonObsoleteRegistrator.RegisterPlugin(pluginFileName, dependingFiles.ToList())
    End Function

    Private Function RegisterPlugin(ByVal pluginFileName As String, ByVal dependingFiles As IEnumerable(Of String)) As IPluginRegistrationStatus Implements IPluginRegistrator.RegisterPlugin
        Return CompatibilityRegister(pluginFileName, dependingFiles)
    End Function

    Public Function RegisterPlugin(ByVal pluginFileName As String, ByVal dependingFiles As System.Collections.Generic.List(Of String)) As Boolean

        Dim status = Me.NonObsoleteRegistrator.RegisterPlugin(pluginFileName, dependingFiles)
        ' Replaces the stored list with a copy of this call's messages, so ErrorMessages reflects
        ' only the latest Boolean-returning registration.
        moErrorMessages = status.ErrorMessages.ToList()

        Return status.Successful
    End Function

    Public Function RegisterPlugin(ByVal Plugin As clsAvailablePlugin, ByVal DependingFiles As System.Collections.Generic.List(Of String)) As Boolean

        Dim status = Me.NonObsoleteRegistrator.RegisterPlugin(Plugin, DependingFiles)
        moErrorMessages = status.ErrorMessages.ToList()

        Return status.Successful
    End Function

    Public ReadOnly Property ErrorMessages() As ReadOnlyCollection(Of String)
        Get
            ' AsReadOnly wraps the current list. A wrapper obtained earlier keeps showing the old
            ' messages after a later registration replaces the list.
            Return moErrorMessages.AsReadOnly
        End Get
    End Property

End Class
