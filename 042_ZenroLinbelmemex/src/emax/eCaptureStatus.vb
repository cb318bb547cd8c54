' Capture outcomes held as Short, where several aliases share one value, so OK, Succeed and
' Complete cannot be told apart.
Namespace emax
Public Enum eCaptureStatus As Short
    NoResponse = 0
    Complete = 1
    TerminatedByUser = 2
    TerminatedByApplication = 3
    ' Other names the callers use for the same outcomes.
    OK = Complete
    Succeed = Complete
    eCaptureStatus_Captured = Complete
    CancelCapture = TerminatedByUser
    eCaptureStatus_Cancelled = TerminatedByUser
    eCaptureStatus_Stopped = TerminatedByApplication
    eCaptureStatus_Failed_NO_TEST_DATA_RESPONSE = NoResponse
    ''' <summary>
    ''' Failed and Overloaded take 4 and 5, past the four base outcomes.
    ''' </summary>
    Failed = 4
    Overloaded = 5
End Enum
End Namespace
