''' <summary>
''' ChangeResult starts at 1, so a default value of 0 matches no member.
''' </summary>
Public Enum ChangeResult As Int32
    Success = 1
    Failure = 2
End Enum

Public Enum RtgLowLimitShutOffCheck As Int32
    BelowRange = 0
    WithinRange
End Enum
