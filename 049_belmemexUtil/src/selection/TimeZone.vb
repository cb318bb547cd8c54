Namespace belmemex.util.selection

    ''' <summary>The agent's time-zone preference: the zone's id, or the computer's own zone.</summary>
    Public Class TimeZone
        Public tzName As String = ""
        Public UseLocal As Boolean = True
    End Class

End Namespace
