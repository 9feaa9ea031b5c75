Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  Die Bilder der Anwendung (Platzhalter für Logo, Bild und Symbol eines Bereichs).
    '''</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("renralin.console.shared.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property logo_none() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_none"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property image_none() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_none"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icon_none() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("icon_none"), Global.System.Drawing.Icon)
            End Get
        End Property

    End Module

End Namespace
