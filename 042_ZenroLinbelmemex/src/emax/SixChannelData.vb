Namespace emax
''' <summary>
''' Values 0 to 8. Reordering shifts the value of every later member.
''' </summary>
Public Enum SixChannelData
    CurrentOne
    VoltageOne

    CurrentTwo
    VoltageTwo

    CurrentThree
    VoltageThree

    VoltageOneToTwo
    VoltageTwoToThree
    VoltageThreeToOne
End Enum
End Namespace
