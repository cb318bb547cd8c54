Namespace emax
''' <summary>
''' Values 0 to 3, and the default is NoSpeedIsGood.
''' </summary>
Public Enum SpeedVerification
    NoSpeedIsGood
    OnlyPolePassSpeedIsGood
    OnlyMechanicalSpeedIsGood
    BothSpeedsAreGood
    ' Outcomes of the speed search and of the user's check of it.
    Accepted = 4
    AutoVerified = 5
    Complete = 6
    Good = 7
    GoodWithSpecTooNoisy = 8
    NeedToUserVerify = 9
    NoActualSpeeds = 10
    NoHighestSpeed = 11
    NoPercentSpeeds = 12
    NotEnoughPeakyness = 13
    TooNoisy = 14
    UseNameplate = 15
    UseORDemodValue = 16
    UserChangeFiles = 17
    UserSpeedAccepted = 18
    UserVerified = 19
    UserVerifyRPM = 20
    UserVerifyRPMLC = 21
End Enum
End Namespace
