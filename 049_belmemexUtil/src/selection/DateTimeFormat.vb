Namespace belmemex.util.selection

    ''' <summary>The agent's date and time display patterns, or the computer's own.</summary>
    Public Class DateTimeFormat
        Public DatePattern As String = "yyyy-MM-dd"
        Public TimePattern As String = "HH:mm:ss"
        Public UseLocal As Boolean = True
    End Class

End Namespace
