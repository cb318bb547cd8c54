Namespace belmemex.util.selection

    ''' <summary>
    ''' The agent's date and time display patterns, or the computer's own. The preferences keep
    ''' several patterns in one text separated by "|"; the first of each is the display pattern.
    ''' </summary>
    Public Class DateTimeFormat
        Public DatePattern As String() = {"yyyy-MM-dd"}
        Public TimePattern As String() = {"HH:mm:ss"}
        Public UseLocal As Boolean = True
    End Class

End Namespace
