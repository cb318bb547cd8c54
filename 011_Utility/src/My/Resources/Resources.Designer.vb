Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The program's resources (Resources.resx): the licence key page's paste image.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Utility.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Paste_icon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Paste_icon"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
