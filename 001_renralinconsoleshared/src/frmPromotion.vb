Public Class frmPromotion

#Region "Public methods"

    ''' <summary>
    ''' Translate runs only after InitializeComponent, once every control exists.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Call Me.Translate()

    End Sub

#End Region ' Public methods

End Class
