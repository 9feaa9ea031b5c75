Namespace database.dialogs

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmSQLServerdatenBase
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
            Me.cboServer = New System.Windows.Forms.ComboBox()
            Me.lblUser = New System.Windows.Forms.Label()
            Me.txtUser = New System.Windows.Forms.TextBox()
            Me.lblPassword = New System.Windows.Forms.Label()
            Me.txtPassword = New System.Windows.Forms.TextBox()
            Me.lblDatabase = New System.Windows.Forms.Label()
            Me.cboDatabase = New System.Windows.Forms.ComboBox()
            Me.cmdTest = New System.Windows.Forms.Button()
            Me.tlpLayout.SuspendLayout()
            Me.SuspendLayout()
            '
            'tlpLayout
            '
            Me.tlpLayout.ColumnCount = 2
            Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
            Me.tlpLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
            Me.tlpLayout.Controls.Add(Me.lblServer, 0, 0)
            Me.tlpLayout.Controls.Add(Me.cboServer, 1, 0)
            Me.tlpLayout.Controls.Add(Me.lblUser, 0, 1)
            Me.tlpLayout.Controls.Add(Me.txtUser, 1, 1)
            Me.tlpLayout.Controls.Add(Me.lblPassword, 0, 2)
            Me.tlpLayout.Controls.Add(Me.txtPassword, 1, 2)
            Me.tlpLayout.Controls.Add(Me.lblDatabase, 0, 3)
            Me.tlpLayout.Controls.Add(Me.cboDatabase, 1, 3)
            Me.tlpLayout.Controls.Add(Me.cmdTest, 1, 4)
            Me.tlpLayout.Dock = System.Windows.Forms.DockStyle.Fill
            Me.tlpLayout.Location = New System.Drawing.Point(0, 0)
            Me.tlpLayout.Name = "tlpLayout"
            Me.tlpLayout.RowCount = 5
            Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.tlpLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
            Me.tlpLayout.Size = New System.Drawing.Size(400, 160)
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
            'cboServer
            '
            Me.cboServer.Dock = System.Windows.Forms.DockStyle.Fill
            Me.cboServer.Location = New System.Drawing.Point(72, 3)
            Me.cboServer.Name = "cboServer"
            Me.cboServer.Size = New System.Drawing.Size(325, 21)
            Me.cboServer.TabIndex = 1
            '
            'lblUser
            '
            Me.lblUser.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.lblUser.AutoSize = True
            Me.lblUser.Location = New System.Drawing.Point(3, 32)
            Me.lblUser.Name = "lblUser"
            Me.lblUser.Size = New System.Drawing.Size(54, 17)
            Me.lblUser.TabIndex = 2
            Me.lblUser.Text = "Benutzer"
            '
            'txtUser
            '
            Me.txtUser.Dock = System.Windows.Forms.DockStyle.Fill
            Me.txtUser.Location = New System.Drawing.Point(72, 30)
            Me.txtUser.Name = "txtUser"
            Me.txtUser.Size = New System.Drawing.Size(325, 20)
            Me.txtUser.TabIndex = 3
            '
            'lblPassword
            '
            Me.lblPassword.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.lblPassword.AutoSize = True
            Me.lblPassword.Location = New System.Drawing.Point(3, 58)
            Me.lblPassword.Name = "lblPassword"
            Me.lblPassword.Size = New System.Drawing.Size(56, 17)
            Me.lblPassword.TabIndex = 4
            Me.lblPassword.Text = "Kennwort"
            '
            'txtPassword
            '
            Me.txtPassword.Dock = System.Windows.Forms.DockStyle.Fill
            Me.txtPassword.Location = New System.Drawing.Point(72, 56)
            Me.txtPassword.Name = "txtPassword"
            Me.txtPassword.Size = New System.Drawing.Size(325, 20)
            Me.txtPassword.TabIndex = 5
            Me.txtPassword.UseSystemPasswordChar = True
            '
            'lblDatabase
            '
            Me.lblDatabase.Anchor = System.Windows.Forms.AnchorStyles.Left
            Me.lblDatabase.AutoSize = True
            Me.lblDatabase.Location = New System.Drawing.Point(3, 84)
            Me.lblDatabase.Name = "lblDatabase"
            Me.lblDatabase.Size = New System.Drawing.Size(63, 17)
            Me.lblDatabase.TabIndex = 6
            Me.lblDatabase.Text = "Datenbank"
            '
            'cboDatabase
            '
            Me.cboDatabase.Dock = System.Windows.Forms.DockStyle.Fill
            Me.cboDatabase.Location = New System.Drawing.Point(72, 82)
            Me.cboDatabase.Name = "cboDatabase"
            Me.cboDatabase.Size = New System.Drawing.Size(325, 21)
            Me.cboDatabase.TabIndex = 7
            '
            'cmdTest
            '
            Me.cmdTest.AutoSize = True
            Me.cmdTest.Location = New System.Drawing.Point(72, 109)
            Me.cmdTest.Name = "cmdTest"
            Me.cmdTest.Size = New System.Drawing.Size(121, 24)
            Me.cmdTest.TabIndex = 8
            Me.cmdTest.Text = "Verbindung testen"
            '
            'frmSQLServerdatenBase
            '
            Me.ClientSize = New System.Drawing.Size(400, 160)
            Me.Controls.Add(Me.tlpLayout)
            Me.Name = "frmSQLServerdatenBase"
            Me.Text = "SQL-Server"
            Me.tlpLayout.ResumeLayout(False)
            Me.tlpLayout.PerformLayout()
            Me.ResumeLayout(False)

        End Sub

        Friend WithEvents tlpLayout As System.Windows.Forms.TableLayoutPanel
        Friend WithEvents lblServer As System.Windows.Forms.Label
        Protected WithEvents cboServer As System.Windows.Forms.ComboBox
        Friend WithEvents lblUser As System.Windows.Forms.Label
        Protected WithEvents txtUser As System.Windows.Forms.TextBox
        Friend WithEvents lblPassword As System.Windows.Forms.Label
        Protected WithEvents txtPassword As System.Windows.Forms.TextBox
        Friend WithEvents lblDatabase As System.Windows.Forms.Label
        Protected WithEvents cboDatabase As System.Windows.Forms.ComboBox
        Protected WithEvents cmdTest As System.Windows.Forms.Button
    End Class

End Namespace
