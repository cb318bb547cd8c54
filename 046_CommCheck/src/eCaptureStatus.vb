''' <summary>
''' Capture outcomes: no response, completion, or termination by user or application.
''' </summary>
Public Enum eCaptureStatus
    NoResponse
    Complete
    TerminatedByUser
    TerminatedByApplication
End Enum
