<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPluginMenu
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlPluginMenu As System.Windows.Forms.Panel
    Friend WithEvents utvPluginMenu As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents cmsMenue As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsiFavAdd As System.Windows.Forms.ToolStripMenuItem

    'Der Designer von Windows Forms benötigt die folgende Prozedur.
    'Wird mit dem Windows Form-Designer geändert.
    'Das Bearbeiten ist mit dem Windows Form-Designer nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlPluginMenu = New System.Windows.Forms.Panel
        Me.utvPluginMenu = New Infragistics.Win.UltraWinTree.UltraTree
        Me.cmsMenue = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsiFavAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlPluginMenu.SuspendLayout()
        CType(Me.utvPluginMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsMenue.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPluginMenu
        '
        Me.pnlPluginMenu.BackColor = System.Drawing.Color.Transparent
        Me.pnlPluginMenu.Controls.Add(Me.utvPluginMenu)
        Me.pnlPluginMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPluginMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlPluginMenu.Name = "pnlPluginMenu"
        Me.pnlPluginMenu.Size = New System.Drawing.Size(292, 266)
        Me.pnlPluginMenu.TabIndex = 0
        '
        'utvPluginMenu
        '
        Me.utvPluginMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.utvPluginMenu.Location = New System.Drawing.Point(0, 0)
        Me.utvPluginMenu.Name = "utvPluginMenu"
        Me.utvPluginMenu.Size = New System.Drawing.Size(292, 266)
        Me.utvPluginMenu.TabIndex = 0
        '
        'cmsMenue
        '
        Me.cmsMenue.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsiFavAdd})
        Me.cmsMenue.Name = "cmsMenue"
        Me.cmsMenue.Size = New System.Drawing.Size(202, 26)
        '
        'cmsiFavAdd
        '
        Me.cmsiFavAdd.Name = "cmsiFavAdd"
        Me.cmsiFavAdd.Size = New System.Drawing.Size(201, 22)
        Me.cmsiFavAdd.Text = "zu &Favoriten hinzufügen"
        '
        'frmPluginMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.Controls.Add(Me.pnlPluginMenu)
        Me.Name = "frmPluginMenu"
        Me.Text = "frmPluginMenu"
        Me.pnlPluginMenu.ResumeLayout(False)
        CType(Me.utvPluginMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsMenue.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
