' Names two UI modes with the fixed integer values 0 and 1.
Namespace belmemex.ui
    Public Enum UIMode
        MCEGold = 0
        AccountManager = 1
    End Enum
End Namespace
