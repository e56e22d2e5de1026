Namespace My.Resources

    ''' <summary>
    ''' The project's own images: the folder browser's Folder, Device and Card icons.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("CalriRen.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Folder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Device() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Device"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Card() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Card"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
