Namespace emax
''' <summary>
''' Starts at 1, so a zero value names no quality.
''' </summary>
Public Enum eDataQuality As Short
    Undetermined = 1
    Good = 2
    UnderReview = 3
    Bad = 4
    ' The quality the captures warn about (they show the tester's message as an error): not a good capture.
    HIGH = Bad
    eGood = Good
    LOW = 5
    NoCaptureData = 6
    original_user_data = 7
End Enum
End Namespace
