Namespace emax
''' <summary>
''' Starts at 1, so a zero value names no quality.
''' </summary>
Public Enum eDataQuality As Short
    Undetermined = 1
    Good = 2
    UnderReview = 3
    Bad = 4
End Enum
End Namespace
