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
    ' Channel names the spectrum forms use for the same channels.
    Current1 = CurrentOne
    Current2 = CurrentTwo
    Current3 = CurrentThree
    chI1 = CurrentOne
    chI2 = CurrentTwo
    chI3 = CurrentThree
    chV1 = VoltageOne
    chV2 = VoltageTwo
    chV3 = VoltageThree
    chV1_2 = VoltageOneToTwo
    chV2_3 = VoltageTwoToThree
    chV3_1 = VoltageThreeToOne
    ' Channel numbers of the six-channel in-rush grid: odd channels carry the currents, even the voltages.
    Channel1Amplitude = CurrentOne
    Channel2Amplitude = VoltageOne
    Channel3Amplitude = CurrentTwo
    Channel4Amplitude = VoltageTwo
    Channel5Amplitude = CurrentThree
    Channel6Amplitude = VoltageThree
End Enum
End Namespace
