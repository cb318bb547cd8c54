Namespace belmemex.util

    ''' <summary>
    ''' The display modes of the login dialog, by the agent right that allows each (the main
    ''' window's DisplaySuite: 21 gives suite SIMPLE, 22 suite RECON).
    ''' </summary>
    Public Enum DisplayMode
        Basic = 21
        Advanced = 22
    End Enum

End Namespace
