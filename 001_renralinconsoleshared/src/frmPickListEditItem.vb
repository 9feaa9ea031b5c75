Public Class frmPickListEditItem

    Public Sub New()
        InitializeComponent()
        Me.Translate()
    End Sub

    Public Property Caption As String
        Get
            Return Me.Text
        End Get
        Set(Value As String)
            Me.Text = Value
        End Set
    End Property

    Public Property Message As String
        Get
            Return Me.lblMessage.Text
        End Get
        Set(Value As String)
            Me.lblMessage.Text = Value
        End Set
    End Property

    Private Sub txtItem_ValueChanged(sender As Object, e As EventArgs) Handles txtItem.ValueChanged
        ' Whitespace-only text counts as empty and the tag is never checked. Until either box
        ' changes, OK keeps its designer-set state.
        Me.cmdOK.Enabled = (Trim(Me.txtItem.Text) <> "" And Trim(Me.txtValue.Text) <> "")
    End Sub

    Private Sub txtValue_ValueChanged(sender As Object, e As EventArgs) Handles txtValue.ValueChanged
        ' A read-only item (ItemEqualsValue) follows the value.
        If Me.txtItem.ReadOnly Then Me.txtItem.Text = Me.txtValue.Text
        ' Same rule as for txtItem; keep both handlers identical.
        Me.cmdOK.Enabled = (Trim(Me.txtItem.Text) <> "" And Trim(Me.txtValue.Text) <> "")
    End Sub

End Class
