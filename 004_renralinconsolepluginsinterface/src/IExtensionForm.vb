Imports System.Windows.Forms

''' <summary>
''' Represents an extension panel available in every window tabbed form.
''' </summary>
Public Interface IExtensionForm
    ReadOnly Property HasContent() As Boolean
    ''' <summary>
    ''' Unlike IGadgetForm, the host receives a plain Panel here rather than a ContainerControl.
    ''' </summary>
    ReadOnly Property Panel() As Panel
    ReadOnly Property DisplayName() As String
    ReadOnly Property Key() As String

    Event ExtensionContentChanged(ByVal sender As IExtensionForm, ByVal paramStr As String)

    Sub InitializeContent(ByVal paramStr As String)
    Sub UpdateContent()
End Interface
