Namespace belmemex.util.selection

    ''' <summary>
    ''' The agent's date and time display patterns, or the computer's own. The preferences keep
    ''' several patterns in one text separated by "|"; the first of each is the display pattern.
    ''' </summary>
    Public Class DateTimeFormat
        Public DatePattern As String() = {"yyyy-MM-dd"}
        Public TimePattern As String() = {"HH:mm:ss"}
        Public UseLocal As Boolean = True

        ''' <summary>The date patterns an agent chooses from (the time zone form's list): the program's own forms.</summary>
        Public ReadOnly Property defaultDatePatterns As String()
            Get
                Return {"yyyy-MM-dd", "MM/dd/yyyy", "dd/MM/yyyy", "MM-dd-yyyy"}
            End Get
        End Property
    End Class

End Namespace
