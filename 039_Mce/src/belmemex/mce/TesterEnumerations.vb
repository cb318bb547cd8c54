Namespace belmemex.mce

''' <summary>
''' What the tester calls (ZenroLin.IMCERun) return, as the test forms read it. The tester gives a
''' Short: 0 no response, 1 done without error, 2 stopped by the user, 3 stopped by the tester
''' (the values of 042's emax.eCaptureStatus). Reading and MCERunning are the forms' own
''' "no result yet" states between two timer ticks; no tester call returns them.
''' </summary>
Public Enum eCaptureStatus As Short
    NoResponse = 0
    Complete = 1
    TerminatedByUser = 2
    TerminatedByApplication = 3
    Reading = 4
    ' The names the forms give the same outcomes.
    Normal = Complete
    Success = Complete
    Capture_Completed = Complete
    captureCompleted = Complete
    MCENotResponding = NoResponse
    Fail = TerminatedByApplication
    MCERunning = Reading
End Enum

''' <summary>
''' The quality a tester call writes back (a Short from 1 to 4, as IMCERun gives it): 1 no
''' reading, 2 a reading within tolerance (after the high-voltage tolerance check: voltage on,
''' no reading yet), 4 out of tolerance.
''' </summary>
Public Enum eDataQuality As Short
    Undetermined = 1
    Good = 2
    UnderReview = 3
    Bad = 4
    dataValid = Good
    eQualGood = Good
    HVON_NO_RDGS = Good
    NO_REPLY_MCE = Undetermined
    NoResponseError = Undetermined
End Enum

''' <summary>
''' How the resistance-to-ground read runs; the forms hand it to the tester in the quality
''' argument of ReadResistancePlus before each read. 0 is the plain read.
''' </summary>
Public Enum eContinuousReadMode As Short
    readModeNormal = 0
    MIN = 0
    readModeNoInterrupt = 1
    ContinuousReadInitialize = 2
    ContinuousReadTerminal = 3
    TestCurrent = 4
    PITestCurrent = 5
    MAX = PITestCurrent
End Enum

End Namespace
