Imports System.Windows.Forms

''' <summary>
''' Represents a widget panel available in the main window.
''' </summary>
Public Interface IGadgetForm
    ''' <summary>
    ''' Typed as ContainerControl, so a UserControl or a Form can serve as the gadget.
    ''' </summary>
    ReadOnly Property Panel() As ContainerControl
    ReadOnly Property DisplayName() As String
    ReadOnly Property Key() As String

    Event GadgetContentChanged(ByVal sender As IGadgetForm, ByVal paramStr As String)

    Sub InitializeContent(ByVal ParamStr As String)
    Sub UpdateContent()
End Interface
