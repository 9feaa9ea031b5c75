Namespace Communication

    ''' <summary>
    ''' Enumeration that defines datapackage types
    ''' </summary>
    Public Enum TCPDataPackageType
        ''' <summary>
        ''' Explicit values keep each member's number fixed when members are added or reordered.
        ''' </summary>
        TCP_Error = -1
        TCP_Message = 0
        TCP_Request = 1
        TCP_Response = 2
        TCP_Broadcast = 3
    End Enum

End Namespace
