<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBrowser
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
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.WebBrowser = New System.Windows.Forms.WebBrowser()
        Me.pnlUrl = New System.Windows.Forms.Panel()
        Me.uceUrl = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.lblUrl = New Infragistics.Win.Misc.UltraLabel()
        Me.lblWarning = New Infragistics.Win.Misc.UltraLabel()
        Me.pnlUrl.SuspendLayout()
        CType(Me.uceUrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WebBrowser
        '
        Me.WebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser.Location = New System.Drawing.Point(0, 99)
        Me.WebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser.Name = "WebBrowser"
        Me.WebBrowser.Size = New System.Drawing.Size(703, 355)
        Me.WebBrowser.TabIndex = 0
        '
        'pnlUrl
        '
        Me.pnlUrl.Controls.Add(Me.uceUrl)
        Me.pnlUrl.Controls.Add(Me.lblUrl)
        Me.pnlUrl.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUrl.Location = New System.Drawing.Point(0, 0)
        Me.pnlUrl.Name = "pnlUrl"
        Me.pnlUrl.Size = New System.Drawing.Size(703, 35)
        Me.pnlUrl.TabIndex = 2
        '
        'uceUrl
        '
        Me.uceUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uceUrl.AutoCompleteMode = Infragistics.Win.AutoCompleteMode.SuggestAppend
        Me.uceUrl.Location = New System.Drawing.Point(58, 7)
        Me.uceUrl.Name = "uceUrl"
        Me.uceUrl.Size = New System.Drawing.Size(639, 21)
        Me.uceUrl.TabIndex = 1
        '
        'lblUrl
        '
        Appearance1.TextVAlignAsString = "Middle"
        Me.lblUrl.Appearance = Appearance1
        Me.lblUrl.Location = New System.Drawing.Point(6, 7)
        Me.lblUrl.Name = "lblUrl"
        Me.lblUrl.Size = New System.Drawing.Size(46, 21)
        Me.lblUrl.TabIndex = 0
        Me.lblUrl.Text = "Adresse"
        '
        'lblWarning
        '
        Appearance2.FontData.BoldAsString = "True"
        Appearance2.FontData.SizeInPoints = 10.0!
        Appearance2.TextHAlignAsString = "Center"
        Appearance2.TextVAlignAsString = "Middle"
        Me.lblWarning.Appearance = Appearance2
        Me.lblWarning.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblWarning.Location = New System.Drawing.Point(0, 35)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.Size = New System.Drawing.Size(703, 64)
        Me.lblWarning.TabIndex = 3
        Me.lblWarning.Text = "Die ausgewählte Internetadresse kann zur Zeit nicht abgerufen werden!"
        Me.lblWarning.Visible = False
        '
        'frmBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(703, 454)
        Me.Controls.Add(Me.WebBrowser)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.pnlUrl)
        Me.Name = "frmBrowser"
        Me.Text = "WebBrowser"
        Me.pnlUrl.ResumeLayout(False)
        Me.pnlUrl.PerformLayout()
        CType(Me.uceUrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlUrl As System.Windows.Forms.Panel
    Friend WithEvents lblUrl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents uceUrl As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblWarning As Infragistics.Win.Misc.UltraLabel
End Class
