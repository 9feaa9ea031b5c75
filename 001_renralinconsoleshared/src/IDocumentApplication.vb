''' <summary>
''' Edits documents by Long id and raises a closed event, which carries the file name, and an error
''' event.
''' </summary>
Public Interface IDocumentApplication

    ReadOnly Property gsInterfaceName() As String
    Sub gEditDocument(ByVal lDokID As Long)
    Event DocumentClosed(ByVal lDokID As Long, ByVal sFilename As String)
    Event DocumentError(ByVal lDokID As Long, ByVal e As Exception)

End Interface
