<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPromotion
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPromotion))
        Me.upbWizard = New Infragistics.Win.UltraWinEditors.UltraPictureBox()
        Me.lblText = New Infragistics.Win.Misc.UltraLabel()
        Me.lblPromoCodes = New Infragistics.Win.Misc.UltraLabel()
        Me.txtPromoCodes = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cmdClose = New Infragistics.Win.Misc.UltraButton()
        CType(Me.txtPromoCodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'upbWizard
        '
        Appearance1.BackColor = System.Drawing.Color.White
        Appearance1.ImageVAlign = Infragistics.Win.VAlign.Top
        Me.upbWizard.Appearance = Appearance1
        Me.upbWizard.BorderShadowColor = System.Drawing.Color.Empty
        Me.upbWizard.Dock = System.Windows.Forms.DockStyle.Left
        Me.upbWizard.Image = CType(resources.GetObject("upbWizard.Image"), Object)
        Me.upbWizard.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.upbWizard.Location = New System.Drawing.Point(0, 0)
        Me.upbWizard.Name = "upbWizard"
        Me.upbWizard.Padding = New System.Drawing.Size(0, 10)
        Me.upbWizard.Size = New System.Drawing.Size(210, 328)
        Me.upbWizard.TabIndex = 0
        '
        'lblText
        '
        Me.lblText.Location = New System.Drawing.Point(230, 20)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(285, 161)
        Me.lblText.TabIndex = 1
        Me.lblText.Text = resources.GetString("lblText.Text")
        '
        'lblPromoCodes
        '
        Me.lblPromoCodes.Location = New System.Drawing.Point(230, 200)
        Me.lblPromoCodes.Name = "lblPromoCodes"
        Me.lblPromoCodes.Size = New System.Drawing.Size(150, 16)
        Me.lblPromoCodes.TabIndex = 2
        Me.lblPromoCodes.Text = "Ihre &Promotion-Codes:"
        '
        'txtPromoCodes
        '
        Me.txtPromoCodes.Location = New System.Drawing.Point(230, 220)
        Me.txtPromoCodes.Name = "txtPromoCodes"
        Me.txtPromoCodes.ReadOnly = True
        Me.txtPromoCodes.Size = New System.Drawing.Size(285, 21)
        Me.txtPromoCodes.TabIndex = 3
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.Location = New System.Drawing.Point(440, 285)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Schließen"
        '
        'frmPromotion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(535, 328)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.txtPromoCodes)
        Me.Controls.Add(Me.lblPromoCodes)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.upbWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPromotion"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "app.box 3.0 - Promotion"
        CType(Me.txtPromoCodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents upbWizard As Infragistics.Win.UltraWinEditors.UltraPictureBox
    Friend WithEvents lblText As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblPromoCodes As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtPromoCodes As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cmdClose As Infragistics.Win.Misc.UltraButton
End Class
