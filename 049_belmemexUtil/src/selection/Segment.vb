Namespace belmemex.util.selection

    Public Class Segment
        Public segment_uuid As String = ""
        Public segment_site As String = ""
        Public name As String = ""
    End Class

End Namespace
