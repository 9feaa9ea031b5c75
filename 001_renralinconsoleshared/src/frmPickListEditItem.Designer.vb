<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPickListEditItem
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMessage As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblItem As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblValue As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblTag As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtItem As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtValue As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents txtTag As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdOK As Infragistics.Win.Misc.UltraButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPickListEditItem))
        Me.lblMessage = New Infragistics.Win.Misc.UltraLabel()
        Me.lblItem = New Infragistics.Win.Misc.UltraLabel()
        Me.lblValue = New Infragistics.Win.Misc.UltraLabel()
        Me.lblTag = New Infragistics.Win.Misc.UltraLabel()
        Me.txtItem = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtValue = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.txtTag = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cmdCancel = New Infragistics.Win.Misc.UltraButton()
        Me.cmdOK = New Infragistics.Win.Misc.UltraButton()
        CType(Me.txtItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AccessibleDescription = resources.GetString("lblMessage.AccessibleDescription")
        Me.lblMessage.AccessibleName = resources.GetString("lblMessage.AccessibleName")
        Me.lblMessage.Anchor = CType(resources.GetObject("lblMessage.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.AutoSize = CType(resources.GetObject("lblMessage.AutoSize"), Boolean)
        Me.lblMessage.BackgroundImage = CType(resources.GetObject("lblMessage.BackgroundImage"), System.Drawing.Image)
        Me.lblMessage.Dock = CType(resources.GetObject("lblMessage.Dock"), System.Windows.Forms.DockStyle)
        Me.lblMessage.Enabled = CType(resources.GetObject("lblMessage.Enabled"), Boolean)
        Me.lblMessage.Font = CType(resources.GetObject("lblMessage.Font"), System.Drawing.Font)
        Me.lblMessage.ImeMode = CType(resources.GetObject("lblMessage.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblMessage.Location = CType(resources.GetObject("lblMessage.Location"), System.Drawing.Point)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.RightToLeft = CType(resources.GetObject("lblMessage.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblMessage.Size = CType(resources.GetObject("lblMessage.Size"), System.Drawing.Size)
        Me.lblMessage.TabIndex = CType(resources.GetObject("lblMessage.TabIndex"), Integer)
        Me.lblMessage.Text = resources.GetString("lblMessage.Text")
        Me.lblMessage.Visible = CType(resources.GetObject("lblMessage.Visible"), Boolean)
        '
        'lblItem
        '
        Me.lblItem.AccessibleDescription = resources.GetString("lblItem.AccessibleDescription")
        Me.lblItem.AccessibleName = resources.GetString("lblItem.AccessibleName")
        Me.lblItem.Anchor = CType(resources.GetObject("lblItem.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblItem.AutoSize = CType(resources.GetObject("lblItem.AutoSize"), Boolean)
        Me.lblItem.BackgroundImage = CType(resources.GetObject("lblItem.BackgroundImage"), System.Drawing.Image)
        Me.lblItem.Dock = CType(resources.GetObject("lblItem.Dock"), System.Windows.Forms.DockStyle)
        Me.lblItem.Enabled = CType(resources.GetObject("lblItem.Enabled"), Boolean)
        Me.lblItem.Font = CType(resources.GetObject("lblItem.Font"), System.Drawing.Font)
        Me.lblItem.ImeMode = CType(resources.GetObject("lblItem.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblItem.Location = CType(resources.GetObject("lblItem.Location"), System.Drawing.Point)
        Me.lblItem.Name = "lblItem"
        Me.lblItem.RightToLeft = CType(resources.GetObject("lblItem.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblItem.Size = CType(resources.GetObject("lblItem.Size"), System.Drawing.Size)
        Me.lblItem.TabIndex = CType(resources.GetObject("lblItem.TabIndex"), Integer)
        Me.lblItem.Text = resources.GetString("lblItem.Text")
        Me.lblItem.Visible = CType(resources.GetObject("lblItem.Visible"), Boolean)
        '
        'lblValue
        '
        Me.lblValue.AccessibleDescription = resources.GetString("lblValue.AccessibleDescription")
        Me.lblValue.AccessibleName = resources.GetString("lblValue.AccessibleName")
        Me.lblValue.Anchor = CType(resources.GetObject("lblValue.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblValue.AutoSize = CType(resources.GetObject("lblValue.AutoSize"), Boolean)
        Me.lblValue.BackgroundImage = CType(resources.GetObject("lblValue.BackgroundImage"), System.Drawing.Image)
        Me.lblValue.Dock = CType(resources.GetObject("lblValue.Dock"), System.Windows.Forms.DockStyle)
        Me.lblValue.Enabled = CType(resources.GetObject("lblValue.Enabled"), Boolean)
        Me.lblValue.Font = CType(resources.GetObject("lblValue.Font"), System.Drawing.Font)
        Me.lblValue.ImeMode = CType(resources.GetObject("lblValue.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblValue.Location = CType(resources.GetObject("lblValue.Location"), System.Drawing.Point)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.RightToLeft = CType(resources.GetObject("lblValue.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblValue.Size = CType(resources.GetObject("lblValue.Size"), System.Drawing.Size)
        Me.lblValue.TabIndex = CType(resources.GetObject("lblValue.TabIndex"), Integer)
        Me.lblValue.Text = resources.GetString("lblValue.Text")
        Me.lblValue.Visible = CType(resources.GetObject("lblValue.Visible"), Boolean)
        '
        'lblTag
        '
        Me.lblTag.AccessibleDescription = resources.GetString("lblTag.AccessibleDescription")
        Me.lblTag.AccessibleName = resources.GetString("lblTag.AccessibleName")
        Me.lblTag.Anchor = CType(resources.GetObject("lblTag.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblTag.AutoSize = CType(resources.GetObject("lblTag.AutoSize"), Boolean)
        Me.lblTag.BackgroundImage = CType(resources.GetObject("lblTag.BackgroundImage"), System.Drawing.Image)
        Me.lblTag.Dock = CType(resources.GetObject("lblTag.Dock"), System.Windows.Forms.DockStyle)
        Me.lblTag.Enabled = CType(resources.GetObject("lblTag.Enabled"), Boolean)
        Me.lblTag.Font = CType(resources.GetObject("lblTag.Font"), System.Drawing.Font)
        Me.lblTag.ImeMode = CType(resources.GetObject("lblTag.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblTag.Location = CType(resources.GetObject("lblTag.Location"), System.Drawing.Point)
        Me.lblTag.Name = "lblTag"
        Me.lblTag.RightToLeft = CType(resources.GetObject("lblTag.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblTag.Size = CType(resources.GetObject("lblTag.Size"), System.Drawing.Size)
        Me.lblTag.TabIndex = CType(resources.GetObject("lblTag.TabIndex"), Integer)
        Me.lblTag.Text = resources.GetString("lblTag.Text")
        Me.lblTag.Visible = CType(resources.GetObject("lblTag.Visible"), Boolean)
        '
        'txtItem
        '
        Me.txtItem.AccessibleDescription = resources.GetString("txtItem.AccessibleDescription")
        Me.txtItem.AccessibleName = resources.GetString("txtItem.AccessibleName")
        Me.txtItem.Anchor = CType(resources.GetObject("txtItem.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtItem.BackgroundImage = CType(resources.GetObject("txtItem.BackgroundImage"), System.Drawing.Image)
        Me.txtItem.Dock = CType(resources.GetObject("txtItem.Dock"), System.Windows.Forms.DockStyle)
        Me.txtItem.Enabled = CType(resources.GetObject("txtItem.Enabled"), Boolean)
        Me.txtItem.Font = CType(resources.GetObject("txtItem.Font"), System.Drawing.Font)
        Me.txtItem.ImeMode = CType(resources.GetObject("txtItem.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtItem.Location = CType(resources.GetObject("txtItem.Location"), System.Drawing.Point)
        Me.txtItem.Multiline = CType(resources.GetObject("txtItem.Multiline"), Boolean)
        Me.txtItem.Name = "txtItem"
        Me.txtItem.RightToLeft = CType(resources.GetObject("txtItem.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtItem.Size = CType(resources.GetObject("txtItem.Size"), System.Drawing.Size)
        Me.txtItem.TabIndex = CType(resources.GetObject("txtItem.TabIndex"), Integer)
        Me.txtItem.Text = resources.GetString("txtItem.Text")
        Me.txtItem.Visible = CType(resources.GetObject("txtItem.Visible"), Boolean)
        '
        'txtValue
        '
        Me.txtValue.AccessibleDescription = resources.GetString("txtValue.AccessibleDescription")
        Me.txtValue.AccessibleName = resources.GetString("txtValue.AccessibleName")
        Me.txtValue.Anchor = CType(resources.GetObject("txtValue.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtValue.BackgroundImage = CType(resources.GetObject("txtValue.BackgroundImage"), System.Drawing.Image)
        Me.txtValue.Dock = CType(resources.GetObject("txtValue.Dock"), System.Windows.Forms.DockStyle)
        Me.txtValue.Enabled = CType(resources.GetObject("txtValue.Enabled"), Boolean)
        Me.txtValue.Font = CType(resources.GetObject("txtValue.Font"), System.Drawing.Font)
        Me.txtValue.ImeMode = CType(resources.GetObject("txtValue.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtValue.Location = CType(resources.GetObject("txtValue.Location"), System.Drawing.Point)
        Me.txtValue.Multiline = CType(resources.GetObject("txtValue.Multiline"), Boolean)
        Me.txtValue.Name = "txtValue"
        Me.txtValue.RightToLeft = CType(resources.GetObject("txtValue.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtValue.Size = CType(resources.GetObject("txtValue.Size"), System.Drawing.Size)
        Me.txtValue.TabIndex = CType(resources.GetObject("txtValue.TabIndex"), Integer)
        Me.txtValue.Text = resources.GetString("txtValue.Text")
        Me.txtValue.Visible = CType(resources.GetObject("txtValue.Visible"), Boolean)
        '
        'txtTag
        '
        Me.txtTag.AccessibleDescription = resources.GetString("txtTag.AccessibleDescription")
        Me.txtTag.AccessibleName = resources.GetString("txtTag.AccessibleName")
        Me.txtTag.Anchor = CType(resources.GetObject("txtTag.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtTag.BackgroundImage = CType(resources.GetObject("txtTag.BackgroundImage"), System.Drawing.Image)
        Me.txtTag.Dock = CType(resources.GetObject("txtTag.Dock"), System.Windows.Forms.DockStyle)
        Me.txtTag.Enabled = CType(resources.GetObject("txtTag.Enabled"), Boolean)
        Me.txtTag.Font = CType(resources.GetObject("txtTag.Font"), System.Drawing.Font)
        Me.txtTag.ImeMode = CType(resources.GetObject("txtTag.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtTag.Location = CType(resources.GetObject("txtTag.Location"), System.Drawing.Point)
        Me.txtTag.Multiline = CType(resources.GetObject("txtTag.Multiline"), Boolean)
        Me.txtTag.Name = "txtTag"
        Me.txtTag.RightToLeft = CType(resources.GetObject("txtTag.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtTag.Size = CType(resources.GetObject("txtTag.Size"), System.Drawing.Size)
        Me.txtTag.TabIndex = CType(resources.GetObject("txtTag.TabIndex"), Integer)
        Me.txtTag.Text = resources.GetString("txtTag.Text")
        Me.txtTag.Visible = CType(resources.GetObject("txtTag.Visible"), Boolean)
        '
        'cmdCancel
        '
        Me.cmdCancel.AccessibleDescription = resources.GetString("cmdCancel.AccessibleDescription")
        Me.cmdCancel.AccessibleName = resources.GetString("cmdCancel.AccessibleName")
        Me.cmdCancel.Anchor = CType(resources.GetObject("cmdCancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.AutoSize = CType(resources.GetObject("cmdCancel.AutoSize"), Boolean)
        Me.cmdCancel.BackgroundImage = CType(resources.GetObject("cmdCancel.BackgroundImage"), System.Drawing.Image)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = CType(resources.GetObject("cmdCancel.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdCancel.Enabled = CType(resources.GetObject("cmdCancel.Enabled"), Boolean)
        Me.cmdCancel.Font = CType(resources.GetObject("cmdCancel.Font"), System.Drawing.Font)
        Me.cmdCancel.ImeMode = CType(resources.GetObject("cmdCancel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdCancel.Location = CType(resources.GetObject("cmdCancel.Location"), System.Drawing.Point)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = CType(resources.GetObject("cmdCancel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdCancel.Size = CType(resources.GetObject("cmdCancel.Size"), System.Drawing.Size)
        Me.cmdCancel.TabIndex = CType(resources.GetObject("cmdCancel.TabIndex"), Integer)
        Me.cmdCancel.Text = resources.GetString("cmdCancel.Text")
        Me.cmdCancel.Visible = CType(resources.GetObject("cmdCancel.Visible"), Boolean)
        '
        'cmdOK
        '
        Me.cmdOK.AccessibleDescription = resources.GetString("cmdOK.AccessibleDescription")
        Me.cmdOK.AccessibleName = resources.GetString("cmdOK.AccessibleName")
        Me.cmdOK.Anchor = CType(resources.GetObject("cmdOK.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.AutoSize = CType(resources.GetObject("cmdOK.AutoSize"), Boolean)
        Me.cmdOK.BackgroundImage = CType(resources.GetObject("cmdOK.BackgroundImage"), System.Drawing.Image)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Dock = CType(resources.GetObject("cmdOK.Dock"), System.Windows.Forms.DockStyle)
        Me.cmdOK.Enabled = CType(resources.GetObject("cmdOK.Enabled"), Boolean)
        Me.cmdOK.Font = CType(resources.GetObject("cmdOK.Font"), System.Drawing.Font)
        Me.cmdOK.ImeMode = CType(resources.GetObject("cmdOK.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmdOK.Location = CType(resources.GetObject("cmdOK.Location"), System.Drawing.Point)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = CType(resources.GetObject("cmdOK.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmdOK.Size = CType(resources.GetObject("cmdOK.Size"), System.Drawing.Size)
        Me.cmdOK.TabIndex = CType(resources.GetObject("cmdOK.TabIndex"), Integer)
        Me.cmdOK.Text = resources.GetString("cmdOK.Text")
        Me.cmdOK.Visible = CType(resources.GetObject("cmdOK.Visible"), Boolean)
        '
        'frmPickListEditItem
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.txtTag)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.txtItem)
        Me.Controls.Add(Me.lblTag)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.lblMessage)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmPickListEditItem"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        CType(Me.txtItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
