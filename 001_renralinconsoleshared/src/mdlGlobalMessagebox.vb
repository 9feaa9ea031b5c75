Imports System
Imports System.Reflection
Imports System.Security
Imports System.Windows.Forms

Imports bravovel.globals.shared
Imports bravovel.globals.shared.Cryptography

Imports renralin.framework.navigation
Imports renralin.console.plugins.interface

'*
'* Globales MessageBox-Replacement mit QA-defined Standardeinstellungen
'*
Public Module mdlGlobalMessagebox

#Region " Öffentliche Funktionen "

    ''' <summary>
    ''' Each overload fills in one default and calls the next one: empty caption, empty header,
    ''' empty footer, OK button, no icon, no beep, first button as default. All of them end up in
    ''' mShow.
    ''' </summary>
    Public Function goDisplayMessagebox(ByVal sText As String) As DialogResult
        Return goDisplayMessagebox("", sText)
    End Function
    Public Function goDisplayMessagebox(ByVal sCaption As String, _
                                        ByVal sText As String) As DialogResult
        Return goDisplayMessagebox(sCaption, "", sText)
    End Function
    Public Function goDisplayMessagebox(ByVal sCaption As String, _
                                        ByVal sHeader As String, _
                                        ByVal sText As String) As DialogResult
        Return goDisplayMessagebox(sCaption, sHeader, sText, "")
    End Function
    Public Function goDisplayMessagebox(ByVal sCaption As String, _
                                        ByVal sHeader As String, _
                                        ByVal sText As String, _
                                        ByVal sFooter As String) As DialogResult
        Return goDisplayMessagebox(sCaption, sHeader, sText, sFooter, MessageBoxButtons.OK)
    End Function
    Public Function goDisplayMessagebox(ByVal sCaption As String, _
                                        ByVal sHeader As String, _
                                        ByVal sText As String, _
                                        ByVal sFooter As String, _
                                        ByVal oButton As MessageBoxButtons) As DialogResult
        Return goDisplayMessagebox(sCaption, sHeader, sText, sFooter, oButton, MessageBoxIcon.None)
    End Function
    Public Function goDisplayMessagebox(ByVal sCaption As String, _
                                        ByVal sHeader As String, _
                                        ByVal sText As String, _
                                        ByVal sFooter As String, _
                                        ByVal oButton As MessageBoxButtons, _
                                        ByVal oIcon As MessageBoxIcon) As DialogResult
        Return goDisplayMessagebox(sCaption, sHeader, sText, sFooter, oButton, oIcon, False)
    End Function
    Public Function goDisplayMessagebox(ByVal sCaption As String, _
                                        ByVal sHeader As String, _
                                        ByVal sText As String, _
                                        ByVal sFooter As String, _
                                        ByVal oButton As MessageBoxButtons, _
                                        ByVal oIcon As MessageBoxIcon, _
                                        ByVal bBeep As Boolean) As DialogResult
        Return goDisplayMessagebox(sCaption, sHeader, sText, sFooter, oButton, oIcon, bBeep, MessageBoxDefaultButton.Button1)
    End Function
    ''' <summary>
    ''' Each parameter can be set here explicitly; the shorter overloads only add defaults on top of
    ''' this one.
    ''' </summary>
    Public Function goDisplayMessagebox(ByVal sCaption As String, _
                                        ByVal sHeader As String, _
                                        ByVal sText As String, _
                                        ByVal sFooter As String, _
                                        ByVal oButton As MessageBoxButtons, _
                                        ByVal oIcon As MessageBoxIcon, _
                                        ByVal bBeep As Boolean, _
                                        ByVal oDefaultButton As MessageBoxDefaultButton) As DialogResult
        Return mShow(sCaption, sHeader, sText, sFooter, oButton, oIcon, bBeep, oDefaultButton)
    End Function

#End Region

#Region " Private Funktionen "

    ''' <summary>
    ''' Builds the message as header, text and footer, each separated by a blank line. A header or
    ''' footer that is empty or whitespace is left out, but the text is always included. For
    ''' example, header "H", text "T" and footer "F" give "H", blank line, "T", blank line, "F".
    ''' </summary>
    Private Function mShow(ByVal sCaption As String, _
                           ByVal sHeader As String, _
                           ByVal sText As String, _
                           ByVal sFooter As String, _
                           ByVal oButton As MessageBoxButtons, _
                           ByVal oIcon As MessageBoxIcon, _
                           ByVal bBeep As Boolean, _
                           ByVal oDefaultButton As MessageBoxDefaultButton) As DialogResult
        Dim sMessage As String = String.Empty

        If Not String.IsNullOrWhiteSpace(sHeader) Then sMessage = sHeader & Environment.NewLine & Environment.NewLine
        sMessage &= sText

        If Not String.IsNullOrWhiteSpace(sFooter) Then
            sMessage = sMessage & Environment.NewLine & Environment.NewLine
            sMessage &= sFooter
        End If

        ' The beep plays before the dialog opens, because Show blocks until the user closes it.
        If bBeep Then System.Media.SystemSounds.Beep.Play()

        ' The caller receives the DialogResult from DevExpress XtraMessageBox, for example Yes or
        ' No when oButton is YesNo.
        Return DevExpress.XtraEditors.XtraMessageBox.Show(sMessage, sCaption, oButton, oIcon, oDefaultButton)
    End Function

#End Region

End Module
