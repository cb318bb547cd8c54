Namespace belmemex.util

    ''' <summary>The display mode a login starts with.</summary>
    Public Module DisplayModeDefaults
        Public Const NORMALDISPLAYMODE As Integer = DisplayMode.Advanced
    End Module

End Namespace
