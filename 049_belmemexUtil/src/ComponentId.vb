Namespace belmemex.util

    ''' <summary>
    ''' Module numbers of the licence's componentAccess rows (checkComponentAccess). The code gives
    ''' no number for TESTS_ADVANCED: this one is the library's, and a licence must use the same.
    ''' </summary>
    Public Enum ComponentId
        TESTS_ADVANCED = 8
    End Enum

End Namespace
