Namespace emax
''' <summary>
''' Starts at 1, so a zero value matches no mode.
''' </summary>
Public Enum Mode
    Data = 1
    Test = 2
    NotSelectedAssetData = 3
End Enum
End Namespace
