''' <summary>
''' Required by all <c>clsAvailablePlugin</c> objects in order to be handled as plugins by the console.
''' </summary>
Public Interface IPlugin
    ''' <summary>
    ''' Sends information between the <c>IPlugin</c> and the <c>clsAvailablePlugin</c>'s child elements.
    ''' </summary>
    ''' <param name="sender">A <see cref="String">string</see> value naming the control executing the handler.</param>
    ''' <param name="message">A <see cref="String">string</see> value containing a message token. Message token constant declarations are listed in the <c>mdlInterfaceDefaultMessages.vb</c> module.</param>
    ''' <param name="param">An <see cref="Object">object</see> value to further modify the method's return value.</param>
    ''' <param name="handled">A <see cref="Boolean">Boolean</see> variable that determines whether the <c>IPlugin</c> (if <c>true</c>) or the <c>clsAvailablePlugin</c> should execute the rest of the handler.</param>
    ''' <returns>An <see cref="Object">object</see> value that is returned to the client method. The return value is changed according to the supplied message token.</returns>
    Function goMessage(ByVal sender As String, ByVal message As String, ByVal param As Object, ByRef handled As Boolean) As Object
End Interface
