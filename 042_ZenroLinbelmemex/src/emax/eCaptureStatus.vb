Namespace emax
''' <summary>
''' Zero is NoResponse, so an unset value reads as no response.
''' </summary>
Public Enum eCaptureStatus As Short
    NoResponse = 0
    Complete = 1
    TerminatedByUser = 2
    TerminatedByApplication = 3
End Enum
End Namespace
