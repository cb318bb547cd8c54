Namespace belmemex.util.selection

    Public Class Site
        Public site_code As String = ""
        Public name As String = ""
        Public UUID As String = ""
    End Class

End Namespace
