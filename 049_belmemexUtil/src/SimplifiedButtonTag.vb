Namespace belmemex.util

    ''' <summary>What a simplified control panel button shows: its icon and tool tip.</summary>
    Public Class SimplifiedButtonTag
        Public Property SelectedIcon As SimplifiedIconSelection
        Public Property ToolTipText As String = ""
    End Class

End Namespace
