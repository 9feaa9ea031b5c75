<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZeitenEintragen
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmZeitenEintragen))
        Dim EditorButtonImageOptions1 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject1 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject2 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject3 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject4 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions2 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject5 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject6 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject7 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject8 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim EditorButtonImageOptions3 As DevExpress.XtraEditors.Controls.EditorButtonImageOptions = New DevExpress.XtraEditors.Controls.EditorButtonImageOptions()
        Dim SerializableAppearanceObject9 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject10 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject11 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Dim SerializableAppearanceObject12 As DevExpress.Utils.SerializableAppearanceObject = New DevExpress.Utils.SerializableAppearanceObject()
        Me.FormAssistant1 = New DevExpress.XtraBars.FormAssistant()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.lblCaption = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.uccDatum = New DevExpress.XtraEditors.DateEdit()
        Me.uccDatumEnde = New DevExpress.XtraEditors.DateEdit()
        Me.chkDatumEnde = New DevExpress.XtraEditors.CheckEdit()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.lblZeiteintrag = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.txtMemo = New DevExpress.XtraEditors.MemoEdit()
        Me.SidePanel1 = New DevExpress.XtraEditors.SidePanel()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.SimpleButton1 = New DevExpress.XtraEditors.SimpleButton()
        Me.txtDauer = New DevExpress.XtraEditors.SpinEdit()
        Me.dteBeginn = New DevExpress.XtraEditors.TimeSpanEdit()
        Me.dteEnde = New DevExpress.XtraEditors.TimeSpanEdit()
        Me.cboEinheit = New DevExpress.XtraEditors.ImageComboBoxEdit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.uccDatum.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uccDatum.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uccDatumEnde.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.uccDatumEnde.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkDatumEnde.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.txtMemo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SidePanel1.SuspendLayout()
        CType(Me.txtDauer.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteBeginn.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dteEnde.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboEinheit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        resources.ApplyResources(Me.PanelControl1, "PanelControl1")
        Me.PanelControl1.Controls.Add(Me.lblCaption)
        Me.PanelControl1.Name = "PanelControl1"
        '
        'lblCaption
        '
        resources.ApplyResources(Me.lblCaption, "lblCaption")
        Me.lblCaption.Name = "lblCaption"
        '
        'LabelControl1
        '
        resources.ApplyResources(Me.LabelControl1, "LabelControl1")
        Me.LabelControl1.Name = "LabelControl1"
        '
        'LabelControl2
        '
        resources.ApplyResources(Me.LabelControl2, "LabelControl2")
        Me.LabelControl2.Name = "LabelControl2"
        '
        'LabelControl3
        '
        resources.ApplyResources(Me.LabelControl3, "LabelControl3")
        Me.LabelControl3.Name = "LabelControl3"
        '
        'uccDatum
        '
        resources.ApplyResources(Me.uccDatum, "uccDatum")
        Me.uccDatum.Name = "uccDatum"
        Me.uccDatum.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("uccDatum.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.uccDatum.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("uccDatum.Properties.CalendarTimeProperties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'uccDatumEnde
        '
        resources.ApplyResources(Me.uccDatumEnde, "uccDatumEnde")
        Me.uccDatumEnde.Name = "uccDatumEnde"
        Me.uccDatumEnde.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("uccDatumEnde.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.uccDatumEnde.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("uccDatumEnde.Properties.CalendarTimeProperties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        '
        'chkDatumEnde
        '
        resources.ApplyResources(Me.chkDatumEnde, "chkDatumEnde")
        Me.chkDatumEnde.Name = "chkDatumEnde"
        Me.chkDatumEnde.Properties.Caption = resources.GetString("chkDatumEnde.Properties.Caption")
        '
        'PanelControl2
        '
        resources.ApplyResources(Me.PanelControl2, "PanelControl2")
        Me.PanelControl2.Controls.Add(Me.lblZeiteintrag)
        Me.PanelControl2.Name = "PanelControl2"
        '
        'lblZeiteintrag
        '
        resources.ApplyResources(Me.lblZeiteintrag, "lblZeiteintrag")
        Me.lblZeiteintrag.Name = "lblZeiteintrag"
        '
        'LabelControl4
        '
        resources.ApplyResources(Me.LabelControl4, "LabelControl4")
        Me.LabelControl4.Name = "LabelControl4"
        '
        'LabelControl5
        '
        resources.ApplyResources(Me.LabelControl5, "LabelControl5")
        Me.LabelControl5.Name = "LabelControl5"
        '
        'LabelControl6
        '
        resources.ApplyResources(Me.LabelControl6, "LabelControl6")
        Me.LabelControl6.Name = "LabelControl6"
        '
        'txtMemo
        '
        resources.ApplyResources(Me.txtMemo, "txtMemo")
        Me.txtMemo.Name = "txtMemo"
        '
        'SidePanel1
        '
        Me.SidePanel1.AllowResize = False
        Me.SidePanel1.Controls.Add(Me.SimpleButton2)
        Me.SidePanel1.Controls.Add(Me.SimpleButton1)
        resources.ApplyResources(Me.SidePanel1, "SidePanel1")
        Me.SidePanel1.Name = "SidePanel1"
        '
        'SimpleButton2
        '
        resources.ApplyResources(Me.SimpleButton2, "SimpleButton2")
        Me.SimpleButton2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.SimpleButton2.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.SimpleButton2.ImageOptions.SvgImage = CType(resources.GetObject("SimpleButton2.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SimpleButton2.Name = "SimpleButton2"
        '
        'SimpleButton1
        '
        resources.ApplyResources(Me.SimpleButton1, "SimpleButton1")
        Me.SimpleButton1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.SimpleButton1.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.SimpleButton1.ImageOptions.SvgImage = CType(resources.GetObject("SimpleButton1.ImageOptions.SvgImage"), DevExpress.Utils.Svg.SvgImage)
        Me.SimpleButton1.Name = "SimpleButton1"
        '
        'txtDauer
        '
        resources.ApplyResources(Me.txtDauer, "txtDauer")
        Me.txtDauer.Name = "txtDauer"
        EditorButtonImageOptions1.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        resources.ApplyResources(EditorButtonImageOptions1, "EditorButtonImageOptions1")
        EditorButtonImageOptions1.SvgImageSize = New System.Drawing.Size(12, 12)
        Me.txtDauer.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("txtDauer.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("txtDauer.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("txtDauer.Properties.Buttons2"), CType(resources.GetObject("txtDauer.Properties.Buttons3"), Integer), CType(resources.GetObject("txtDauer.Properties.Buttons4"), Boolean), CType(resources.GetObject("txtDauer.Properties.Buttons5"), Boolean), CType(resources.GetObject("txtDauer.Properties.Buttons6"), Boolean), EditorButtonImageOptions1, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject1, SerializableAppearanceObject2, SerializableAppearanceObject3, SerializableAppearanceObject4, resources.GetString("txtDauer.Properties.Buttons7"), resources.GetObject("txtDauer.Properties.Buttons8"), CType(resources.GetObject("txtDauer.Properties.Buttons9"), DevExpress.Utils.SuperToolTip), CType(resources.GetObject("txtDauer.Properties.Buttons10"), DevExpress.Utils.ToolTipAnchor))})
        Me.txtDauer.Properties.DisplayFormat.FormatString = "n2"
        Me.txtDauer.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.txtDauer.Properties.EditFormat.FormatString = "n2"
        Me.txtDauer.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.txtDauer.Properties.Mask.EditMask = resources.GetString("txtDauer.Properties.Mask.EditMask")
        Me.txtDauer.Properties.Mask.UseMaskAsDisplayFormat = CType(resources.GetObject("txtDauer.Properties.Mask.UseMaskAsDisplayFormat"), Boolean)
        '
        'dteBeginn
        '
        resources.ApplyResources(Me.dteBeginn, "dteBeginn")
        Me.dteBeginn.Name = "dteBeginn"
        Me.dteBeginn.Properties.AllowEditDays = False
        Me.dteBeginn.Properties.AllowEditSeconds = False
        Me.dteBeginn.Properties.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        EditorButtonImageOptions2.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        resources.ApplyResources(EditorButtonImageOptions2, "EditorButtonImageOptions2")
        EditorButtonImageOptions2.SvgImageSize = New System.Drawing.Size(12, 12)
        Me.dteBeginn.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dteBeginn.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dteBeginn.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("dteBeginn.Properties.Buttons2"), CType(resources.GetObject("dteBeginn.Properties.Buttons3"), Integer), CType(resources.GetObject("dteBeginn.Properties.Buttons4"), Boolean), CType(resources.GetObject("dteBeginn.Properties.Buttons5"), Boolean), CType(resources.GetObject("dteBeginn.Properties.Buttons6"), Boolean), EditorButtonImageOptions2, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject5, SerializableAppearanceObject6, SerializableAppearanceObject7, SerializableAppearanceObject8, resources.GetString("dteBeginn.Properties.Buttons7"), resources.GetObject("dteBeginn.Properties.Buttons8"), CType(resources.GetObject("dteBeginn.Properties.Buttons9"), DevExpress.Utils.SuperToolTip), CType(resources.GetObject("dteBeginn.Properties.Buttons10"), DevExpress.Utils.ToolTipAnchor))})
        Me.dteBeginn.Properties.ContextImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.dteBeginn.Properties.Mask.EditMask = resources.GetString("dteBeginn.Properties.Mask.EditMask")
        Me.dteBeginn.Properties.Mask.UseMaskAsDisplayFormat = CType(resources.GetObject("dteBeginn.Properties.Mask.UseMaskAsDisplayFormat"), Boolean)
        '
        'dteEnde
        '
        resources.ApplyResources(Me.dteEnde, "dteEnde")
        Me.dteEnde.Name = "dteEnde"
        Me.dteEnde.Properties.AllowEditDays = False
        Me.dteEnde.Properties.AllowEditSeconds = False
        Me.dteEnde.Properties.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        EditorButtonImageOptions3.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        resources.ApplyResources(EditorButtonImageOptions3, "EditorButtonImageOptions3")
        EditorButtonImageOptions3.SvgImageSize = New System.Drawing.Size(12, 12)
        Me.dteEnde.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dteEnde.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines)), New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("dteEnde.Properties.Buttons1"), DevExpress.XtraEditors.Controls.ButtonPredefines), resources.GetString("dteEnde.Properties.Buttons2"), CType(resources.GetObject("dteEnde.Properties.Buttons3"), Integer), CType(resources.GetObject("dteEnde.Properties.Buttons4"), Boolean), CType(resources.GetObject("dteEnde.Properties.Buttons5"), Boolean), CType(resources.GetObject("dteEnde.Properties.Buttons6"), Boolean), EditorButtonImageOptions3, New DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), SerializableAppearanceObject9, SerializableAppearanceObject10, SerializableAppearanceObject11, SerializableAppearanceObject12, resources.GetString("dteEnde.Properties.Buttons7"), resources.GetObject("dteEnde.Properties.Buttons8"), CType(resources.GetObject("dteEnde.Properties.Buttons9"), DevExpress.Utils.SuperToolTip), CType(resources.GetObject("dteEnde.Properties.Buttons10"), DevExpress.Utils.ToolTipAnchor))})
        Me.dteEnde.Properties.ContextImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.dteEnde.Properties.Mask.EditMask = resources.GetString("dteEnde.Properties.Mask.EditMask")
        Me.dteEnde.Properties.Mask.UseMaskAsDisplayFormat = CType(resources.GetObject("dteEnde.Properties.Mask.UseMaskAsDisplayFormat"), Boolean)
        '
        'cboEinheit
        '
        resources.ApplyResources(Me.cboEinheit, "cboEinheit")
        Me.cboEinheit.Name = "cboEinheit"
        Me.cboEinheit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(CType(resources.GetObject("cboEinheit.Properties.Buttons"), DevExpress.XtraEditors.Controls.ButtonPredefines))})
        Me.cboEinheit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        '
        'frmZeitenEintragen
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.dteEnde)
        Me.Controls.Add(Me.dteBeginn)
        Me.Controls.Add(Me.txtDauer)
        Me.Controls.Add(Me.SidePanel1)
        Me.Controls.Add(Me.txtMemo)
        Me.Controls.Add(Me.LabelControl6)
        Me.Controls.Add(Me.LabelControl5)
        Me.Controls.Add(Me.LabelControl4)
        Me.Controls.Add(Me.PanelControl2)
        Me.Controls.Add(Me.chkDatumEnde)
        Me.Controls.Add(Me.uccDatumEnde)
        Me.Controls.Add(Me.uccDatum)
        Me.Controls.Add(Me.LabelControl3)
        Me.Controls.Add(Me.LabelControl2)
        Me.Controls.Add(Me.LabelControl1)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.cboEinheit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZeitenEintragen"
        Me.ShowInTaskbar = False
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.uccDatum.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uccDatum.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uccDatumEnde.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.uccDatumEnde.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkDatumEnde.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.txtMemo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SidePanel1.ResumeLayout(False)
        CType(Me.txtDauer.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteBeginn.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dteEnde.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboEinheit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FormAssistant1 As DevExpress.XtraBars.FormAssistant
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblCaption As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents uccDatum As DevExpress.XtraEditors.DateEdit
    Friend WithEvents uccDatumEnde As DevExpress.XtraEditors.DateEdit
    Friend WithEvents chkDatumEnde As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents lblZeiteintrag As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl4 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl5 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LabelControl6 As DevExpress.XtraEditors.LabelControl
    Friend WithEvents txtMemo As DevExpress.XtraEditors.MemoEdit
    Friend WithEvents SidePanel1 As DevExpress.XtraEditors.SidePanel
    Friend WithEvents SimpleButton1 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents SimpleButton2 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents txtDauer As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents dteBeginn As DevExpress.XtraEditors.TimeSpanEdit
    Friend WithEvents dteEnde As DevExpress.XtraEditors.TimeSpanEdit
    Friend WithEvents cboEinheit As DevExpress.XtraEditors.ImageComboBoxEdit
End Class
