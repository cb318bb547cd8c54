' Two-state enumeration where notTested is 0, the default for any unassigned variable.
Namespace belmemex.report
    Public Enum isTested
        notTested
        tested
    End Enum
End Namespace
