''' <summary>
''' The fixed ids the RIC screens filter the over-range and limit tables on, with the numbers the
''' classic RIC form (RICTest) writes out: technology class 1 (rotor), technology type 1, the
''' inductance measurement types of RICTestInductanceMlocTypeId, data status 2 for over range
''' and limit status 1 for an alert or alarm.
''' </summary>
Public Class ConstantsEntities

    Public Enum DIAG_TECH_CLASS As Integer
        Rotor = 1
    End Enum

    Public Enum DIAG_TECH_TYPE As Integer
        ExcitationPolar = 1
    End Enum

    Public Enum MLOC_TYPES As Integer
        Inductance12 = Global.Mce.belmemex.mce.RICTestInductanceMlocTypeId.PhaseOneToTwo
        Inductance23 = Global.Mce.belmemex.mce.RICTestInductanceMlocTypeId.PhaseTwoToThree
        Inductance13 = Global.Mce.belmemex.mce.RICTestInductanceMlocTypeId.PhaseThreeToOne
    End Enum

    Public Enum DATA_STATUS As Integer
        OverRange = Global.Mce.belmemex.mce.DataStatus.Overranged
    End Enum

    Public Enum LIMITS_STATUS As Integer
        AlertAlarm = 1
    End Enum

End Class
