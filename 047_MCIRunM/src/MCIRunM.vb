Public Interface IMSeriesMCIRun

    Sub SetupTesterSerialID()
    Sub setUiRef(ByRef uiRef As Object)
End Interface


Public Enum eCaptureStatus
    NoResponse = 0 'Capture stopped due to timeout
    Complete = 1 'Successful Capture
    TerminatedByUser = 2 'stop data capture button hit/error checking
    TerminatedByApplication = 3
End Enum

Public Enum eDataQuality
    Undetermined = 1
    Good = 2
    UnderReview = 3
    Bad = 4
End Enum

''' <summary>
''' These values select the discharge mode passed to DeEnergizeMotorCheck and DischargeMotor.
''' </summary>
Public Enum Enums
    RtgDischargeMode = 0
    MceDischargeMode = 1
End Enum
