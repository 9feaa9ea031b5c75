Namespace Compression
    Public Module mdlGlobalCompression
        ''' <summary>
        ''' Status text of the last archive operation, read and written by the archive classes.
        ''' </summary>
        Public gsZipStatusMessage As String = String.Empty
    End Module
End Namespace
