Namespace belmemex.util.selection

    ''' <summary>The tester found at start: its serial, unit number, and whether it matches the licence.</summary>
    Public Class Hardware
        Public SerialID As String = ""
        Public ZNumber As String = ""
        Public TesterFound As Boolean
        Public TesterMatch As Boolean
    End Class

End Namespace
