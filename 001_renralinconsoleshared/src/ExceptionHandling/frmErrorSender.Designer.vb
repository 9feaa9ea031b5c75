Namespace ExceptionHandling

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmErrorSender
        Inherits System.Windows.Forms.Form

        'Form overrides dispose to clean up the component list.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.lblName = New System.Windows.Forms.Label()
            Me.txtName = New System.Windows.Forms.TextBox()
            Me.lblDescription = New System.Windows.Forms.Label()
            Me.txtDescription = New System.Windows.Forms.TextBox()
            Me.cmdSend = New System.Windows.Forms.Button()
            Me.cmdCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'lblName
            '
            Me.lblName.AutoSize = True
            Me.lblName.Location = New System.Drawing.Point(12, 10)
            Me.lblName.Name = "lblName"
            Me.lblName.Size = New System.Drawing.Size(58, 17)
            Me.lblName.TabIndex = 0
            Me.lblName.Text = "Ihr Name:"
            '
            'txtName
            '
            Me.txtName.Location = New System.Drawing.Point(12, 28)
            Me.txtName.Name = "txtName"
            Me.txtName.Size = New System.Drawing.Size(400, 20)
            Me.txtName.TabIndex = 1
            '
            'lblDescription
            '
            Me.lblDescription.AutoSize = True
            Me.lblDescription.Location = New System.Drawing.Point(12, 58)
            Me.lblDescription.Name = "lblDescription"
            Me.lblDescription.Size = New System.Drawing.Size(165, 17)
            Me.lblDescription.TabIndex = 2
            Me.lblDescription.Text = "Was haben Sie zuletzt getan?"
            '
            'txtDescription
            '
            Me.txtDescription.Location = New System.Drawing.Point(12, 76)
            Me.txtDescription.Multiline = True
            Me.txtDescription.Name = "txtDescription"
            Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtDescription.Size = New System.Drawing.Size(400, 120)
            Me.txtDescription.TabIndex = 3
            '
            'cmdSend
            '
            Me.cmdSend.Location = New System.Drawing.Point(256, 208)
            Me.cmdSend.Name = "cmdSend"
            Me.cmdSend.Size = New System.Drawing.Size(75, 23)
            Me.cmdSend.TabIndex = 4
            Me.cmdSend.Text = "Senden"
            '
            'cmdCancel
            '
            Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cmdCancel.Location = New System.Drawing.Point(337, 208)
            Me.cmdCancel.Name = "cmdCancel"
            Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
            Me.cmdCancel.TabIndex = 5
            Me.cmdCancel.Text = "Abbrechen"
            '
            'frmErrorSender
            '
            Me.CancelButton = Me.cmdCancel
            Me.ClientSize = New System.Drawing.Size(424, 243)
            Me.Controls.Add(Me.lblName)
            Me.Controls.Add(Me.txtName)
            Me.Controls.Add(Me.lblDescription)
            Me.Controls.Add(Me.txtDescription)
            Me.Controls.Add(Me.cmdSend)
            Me.Controls.Add(Me.cmdCancel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmErrorSender"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub

        Friend WithEvents lblName As System.Windows.Forms.Label
        Friend WithEvents txtName As System.Windows.Forms.TextBox
        Friend WithEvents lblDescription As System.Windows.Forms.Label
        Friend WithEvents txtDescription As System.Windows.Forms.TextBox
        Friend WithEvents cmdSend As System.Windows.Forms.Button
        Private WithEvents cmdCancel As System.Windows.Forms.Button
    End Class

End Namespace
