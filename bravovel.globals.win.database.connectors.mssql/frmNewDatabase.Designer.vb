<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNewDatabase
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
        Me.tlpLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtUser = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblDatabase = New System.Windows.Forms.Label()
        Me.txtDatabase = New System.Windows.Forms.TextBox()
        Me.flpButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.tlpLayout.SuspendLayout()
        Me.flpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpLayout
        '
        Me.tlpLayout.ColumnCount = 2
        Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpLayout.Controls.Add(Me.lblServer, 0, 0)
        Me.tlpLayout.Controls.Add(Me.txtServer, 1, 0)
        Me.tlpLayout.Controls.Add(Me.lblUser, 0, 1)
        Me.tlpLayout.Controls.Add(Me.txtUser, 1, 1)
        Me.tlpLayout.Controls.Add(Me.lblPassword, 0, 2)
        Me.tlpLayout.Controls.Add(Me.txtPassword, 1, 2)
        Me.tlpLayout.Controls.Add(Me.lblDatabase, 0, 3)
        Me.tlpLayout.Controls.Add(Me.txtDatabase, 1, 3)
        Me.tlpLayout.Controls.Add(Me.flpButtons, 1, 4)
        Me.tlpLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpLayout.Location = New System.Drawing.Point(0, 0)
        Me.tlpLayout.Name = "tlpLayout"
        Me.tlpLayout.RowCount = 5
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpLayout.Size = New System.Drawing.Size(400, 170)
        Me.tlpLayout.TabIndex = 0
        '
        'lblServer
        '
        Me.lblServer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(3, 5)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(41, 17)
        Me.lblServer.TabIndex = 0
        Me.lblServer.Text = "Server"
        '
        'txtServer
        '
        Me.txtServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtServer.Location = New System.Drawing.Point(104, 3)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(293, 20)
        Me.txtServer.TabIndex = 1
        '
        'lblUser
        '
        Me.lblUser.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(3, 31)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(54, 17)
        Me.lblUser.TabIndex = 2
        Me.lblUser.Text = "Benutzer"
        '
        'txtUser
        '
        Me.txtUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtUser.Location = New System.Drawing.Point(104, 29)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(293, 20)
        Me.txtUser.TabIndex = 3
        '
        'lblPassword
        '
        Me.lblPassword.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(3, 57)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(56, 17)
        Me.lblPassword.TabIndex = 4
        Me.lblPassword.Text = "Kennwort"
        '
        'txtPassword
        '
        Me.txtPassword.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtPassword.Location = New System.Drawing.Point(104, 55)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(293, 20)
        Me.txtPassword.TabIndex = 5
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'lblDatabase
        '
        Me.lblDatabase.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDatabase.AutoSize = True
        Me.lblDatabase.Location = New System.Drawing.Point(3, 83)
        Me.lblDatabase.Name = "lblDatabase"
        Me.lblDatabase.Size = New System.Drawing.Size(95, 17)
        Me.lblDatabase.TabIndex = 6
        Me.lblDatabase.Text = "Neue Datenbank"
        '
        'txtDatabase
        '
        Me.txtDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDatabase.Location = New System.Drawing.Point(104, 81)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(293, 20)
        Me.txtDatabase.TabIndex = 7
        '
        'flpButtons
        '
        Me.flpButtons.AutoSize = True
        Me.flpButtons.Controls.Add(Me.cmdOK)
        Me.flpButtons.Controls.Add(Me.cmdCancel)
        Me.flpButtons.Location = New System.Drawing.Point(104, 107)
        Me.flpButtons.Name = "flpButtons"
        Me.flpButtons.Size = New System.Drawing.Size(166, 30)
        Me.flpButtons.TabIndex = 8
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.Location = New System.Drawing.Point(3, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "Anlegen"
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(84, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(79, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Abbrechen"
        '
        'frmNewDatabase
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(400, 170)
        Me.Controls.Add(Me.tlpLayout)
        Me.Name = "frmNewDatabase"
        Me.Text = "Neue Datenbank"
        Me.tlpLayout.ResumeLayout(False)
        Me.tlpLayout.PerformLayout()
        Me.flpButtons.ResumeLayout(False)
        Me.flpButtons.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents tlpLayout As System.Windows.Forms.TableLayoutPanel
    Private WithEvents lblServer As System.Windows.Forms.Label
    Private WithEvents txtServer As System.Windows.Forms.TextBox
    Private WithEvents lblUser As System.Windows.Forms.Label
    Private WithEvents txtUser As System.Windows.Forms.TextBox
    Private WithEvents lblPassword As System.Windows.Forms.Label
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Private WithEvents lblDatabase As System.Windows.Forms.Label
    Private WithEvents txtDatabase As System.Windows.Forms.TextBox
    Private WithEvents flpButtons As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
End Class
