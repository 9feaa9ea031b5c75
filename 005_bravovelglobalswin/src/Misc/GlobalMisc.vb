Imports System.Windows.Forms

Namespace Misc

    Public Module GlobalMisc

        Public Sub gEventLog(ByVal sMessage As String, ByVal nId As Integer)
            ' The product name serves as the event source. EventLog.WriteEntry registers an
            ' unknown source on first use, which needs administrative rights.
            System.Diagnostics.EventLog.WriteEntry(Application.ProductName, sMessage, EventLogEntryType.Information, nId)
        End Sub

        ''' <summary>
        ''' Übergebene Form in ein Control stellen
        ''' </summary>
        ''' <param name="oForm">Form, die einzubetten ist</param>
        ''' <param name="oControl">Containerobjekt, in das die Form einzubetten ist</param>
        Public Sub InsertFormInControl(ByVal oForm As Form, ByVal oControl As Control)
            ' Hiding the container while its content is swapped avoids showing intermediate
            ' layouts.
            oControl.Visible = False
            ' Every existing child is removed, not only a previous form. Clear does not dispose
            ' them.
            oControl.Controls.Clear()
            ' A form must stop being top-level before it can get a parent control, so this has to
            ' precede the Parent assignment.
            oForm.TopLevel = False
            oForm.FormBorderStyle = FormBorderStyle.None
            oForm.Opacity = 0
            oForm.Dock = DockStyle.Fill
            oForm.Icon = Nothing
            oForm.Parent = oControl
            oForm.Show()
            oControl.Visible = True
        End Sub

        ''' <summary>
        ''' Übergebenes Panel in ein Control stellen
        ''' </summary>
        ''' <param name="oPanel">Panel, das einzubetten ist</param>
        ''' <param name="oControl">Containerobjekt, in das das Panel einzubetten ist</param>
        Public Sub InsertPanelInControl(ByVal oPanel As Panel, ByVal oControl As Control)
            oControl.Visible = False
            oControl.Controls.Clear()
            oPanel.Dock = DockStyle.Fill
            oPanel.Parent = oControl
            oPanel.Show()
            oControl.Visible = True
        End Sub

        ''' <summary>
        ''' Panel aus seinem Parent entfernen
        ''' </summary>
        ''' <param name="oPanel">Panel, das zu entfernen ist.</param>
        Public Sub RemovePanelFromParent(ByVal oPanel As Panel)
            Dim oControl As Control
            ' A Nothing panel, or a panel without a parent, leaves everything unchanged.
            If oPanel IsNot Nothing Then
                oControl = oPanel.Parent
                If oControl IsNot Nothing Then
                    oControl.Visible = False
                    ' All children of the parent are cleared, not only this panel. The panel is
                    ' hidden but not disposed, so it can be inserted again.
                    oPanel.Dock = DockStyle.None
                    oPanel.Hide()
                    oControl.Controls.Clear()
                    oControl.Visible = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Form aus ihrem Parent entfernen
        ''' </summary>
        ''' <param name="oForm">Form, die zu entfernen ist.</param>
        Public Sub RemoveFormFromParent(ByVal oForm As Form)
            Dim oControl As Control
            If oForm IsNot Nothing Then
                oControl = oForm.Parent
                If oControl IsNot Nothing Then
                    oControl.Visible = False
                    oForm.Dock = DockStyle.None
                    oForm.Hide()
                    oControl.Controls.Clear()
                    oControl.Visible = True
                End If
            End If
        End Sub

    End Module

End Namespace
