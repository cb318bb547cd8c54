' Status and motor section enumerations for the mce code.
Namespace belmemex.mce
Public Enum DataStatus As Int32
    CompletedTest = 0
    ''' <summary>
    ''' Values without an initializer count up from the previous one, so UserCancelledTest is 1,
    ''' Overranged 2 and NotTested 3.
    ''' </summary>
    UserCancelledTest
    Overranged
    NotTested
    ''' <summary>
    ''' Tripped is set to 5 explicitly, so no member has the value 4.
    ''' </summary>
    Tripped = 5
End Enum

Public Enum DataLCStatus As Int32
    Complete = 0
    Incomplete
End Enum

Public Enum MotorSectionType As Int32
    InductionStator = 0
    SyncStator
    SyndField
    DCArmature
    DCField
    WoundRotor
    WoundResisterBank
    WoundStator
    DCSeries
    DCInterpoles
End Enum

End Namespace
