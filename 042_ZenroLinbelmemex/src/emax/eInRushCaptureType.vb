Namespace emax
''' <summary>
''' SingleChannel is 0, so it is the default.
''' </summary>
Public Enum eInRushCaptureType
    SingleChannel
    AllChannels
End Enum
End Namespace
