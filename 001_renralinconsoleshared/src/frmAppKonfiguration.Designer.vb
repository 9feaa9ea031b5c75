Partial Class frmAppKonfiguration
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlAppServer As System.Windows.Forms.Panel
    Friend WithEvents txtKonfiguration As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents cmdSave As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdCancel As Infragistics.Win.Misc.UltraButton
    Friend WithEvents cmdNewDatabase As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblKonfiguration As Infragistics.Win.Misc.UltraLabel

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAppKonfiguration))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.pnlAppServer = New System.Windows.Forms.Panel()
        Me.lblKonfiguration = New Infragistics.Win.Misc.UltraLabel()
        Me.txtKonfiguration = New Infragistics.Win.UltraWinEditors.UltraTextEditor()
        Me.cmdSave = New Infragistics.Win.Misc.UltraButton()
        Me.cmdCancel = New Infragistics.Win.Misc.UltraButton()
        Me.cmdNewDatabase = New Infragistics.Win.Misc.UltraButton()
        CType(Me.txtKonfiguration, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlAppServer
        '
        resources.ApplyResources(Me.pnlAppServer, "pnlAppServer")
        Me.pnlAppServer.Name = "pnlAppServer"
        Me.pnlAppServer.TabStop = True
        '
        'lblKonfiguration
        '
        resources.ApplyResources(Appearance1, "Appearance1")
        resources.ApplyResources(Appearance1.FontData, "Appearance1.FontData")
        Appearance1.FontData.ForceApplyResources = Global.Microsoft.VisualBasic.ChrW(124) & "FontData"
        Me.lblKonfiguration.Appearance = Appearance1
        resources.ApplyResources(Me.lblKonfiguration, "lblKonfiguration")
        Me.lblKonfiguration.Name = "lblKonfiguration"
        '
        'txtKonfiguration
        '
        resources.ApplyResources(Me.txtKonfiguration, "txtKonfiguration")
        Me.txtKonfiguration.Name = "txtKonfiguration"
        '
        'cmdSave
        '
        resources.ApplyResources(Me.cmdSave, "cmdSave")
        Me.cmdSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdSave.Name = "cmdSave"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdNewDatabase
        '
        resources.ApplyResources(Me.cmdNewDatabase, "cmdNewDatabase")
        Me.cmdNewDatabase.Name = "cmdNewDatabase"
        '
        'frmAppKonfiguration
        '
        Me.AcceptButton = Me.cmdSave
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.cmdNewDatabase)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.txtKonfiguration)
        Me.Controls.Add(Me.lblKonfiguration)
        Me.Controls.Add(Me.pnlAppServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAppKonfiguration"
        Me.ShowInTaskbar = False
        CType(Me.txtKonfiguration, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
