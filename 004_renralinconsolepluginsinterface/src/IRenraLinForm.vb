''' <summary>
''' Represents a form that belongs to a plugin.
''' </summary>
Public Interface IRenraLinForm
    ''' <summary>
    ''' Gets the associated <see cref="clsAvailablePlugin">plugin</see>.
    ''' </summary>
    ''' <returns><see cref="clsAvailablePlugin"></see> object that generated this form.</returns>
    ReadOnly Property Plugin() As clsAvailablePlugin

    ''' <summary>
    ''' Fired when a form needs to communicate with its parent <see cref="Plugin"/> object.
    ''' </summary>
    Event RenraLinNotify(ByVal sender As Object, ByVal parameter As Object)
End Interface
