Namespace My.Resources

    ''' <summary>The component's own resources (My Project\Resources.resx).</summary>
    Friend Module Resources

        Private _resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then
                    _resourceManager = New Global.System.Resources.ResourceManager("AssetManager.Resources", GetType(Resources).Assembly)
                End If
                Return _resourceManager
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property InfoCircle() As Global.System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("InfoCircle", Culture), Global.System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property historian() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("historian", Culture), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
