Namespace emax
''' <summary>
''' Values 0 to 3, and the default is NoSpeedIsGood.
''' </summary>
Public Enum SpeedVerification
    NoSpeedIsGood
    OnlyPolePassSpeedIsGood
    OnlyMechanicalSpeedIsGood
    BothSpeedsAreGood
End Enum
End Namespace
