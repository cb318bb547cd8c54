Namespace belmemex.util.selection

    ''' <summary>The tester found at start: its serial, unit number ("0" until a tester's start-up gives them), and whether it matches the licence.</summary>
    Public Class Hardware
        Public SerialID As String = "0"
        Public ZNumber As String = "0"
        Public TesterFound As Boolean
        Public TesterMatch As Boolean
    End Class

End Namespace
