''' <summary>
''' Lets callers add a Windows Form to the main view and focus a single form.
''' </summary>
Public Interface IMainView

    Sub AddForm(ByVal form As System.Windows.Forms.Form)
    Sub FocusSingleForm(ByVal oForm As System.Windows.Forms.Form)

End Interface
