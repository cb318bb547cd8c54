' Decides whether a resistance-to-ground reading is low enough to stop the test. The fixed floor
' for the voltage is checked first. An optional caller-supplied floor can then turn a passing
' reading into `BelowRange`, but never the reverse. Both outcomes are logged, with `BelowRange` at
' danger level.
Option Explicit On
Public Module MceLimitShutoff

    Public Function CheckLowLimitShutOff(ByVal voltage As Integer, ByVal resistance As Single, Optional ByVal overrideResistanceValue As Single = -1) As RtgLowLimitShutOffCheck

        Dim shutOffResult As RtgLowLimitShutOffCheck = RtgLowLimitShutOffCheck.WithinRange
        Dim checkResult As RtgLowLimitShutOffCheck = CheckAgainstHardValues(voltage, resistance)
        If checkResult = RtgLowLimitShutOffCheck.BelowRange Then
            Debug.Danger(String.Format("Value returned from hardValues: {0}      V: {1}     R: {2}", checkResult, voltage, resistance))
        Else
            Debug.Info(String.Format("Value returned from hardValues: {0}      V: {1}     R: {2}", checkResult, voltage, resistance))
        End If

        If checkResult = RtgLowLimitShutOffCheck.WithinRange Then
            shutOffResult = RtgLowLimitShutOffCheck.WithinRange
            ' The default of -1 turns the override off. For example, at 2000 V with resistance 3.0
            ' and override 5, the fixed floor 2.75 passes, but 3.0 <= 5 gives `BelowRange`.
            If overrideResistanceValue > -1 And resistance <= overrideResistanceValue Then
                shutOffResult = RtgLowLimitShutOffCheck.BelowRange
                Debug.Info(String.Format("Set it to overrange inside the override check: {0} <= {1}", overrideResistanceValue, resistance))
            End If
        Else
            ' A fixed-floor failure is final; the override is not consulted.
            shutOffResult = RtgLowLimitShutOffCheck.BelowRange
        End If

        Return shutOffResult

    End Function

    Private Function CheckAgainstHardValues(ByVal voltage As Integer, ByVal resistance As Single) As RtgLowLimitShutOffCheck

        Dim LowLimit As Single = Nothing
        LowLimit = LowLimitResistanceValues.LowLimitForVoltage(voltage)
        ' Equality counts as below, so at 500 V a reading of exactly 0.35 returns `BelowRange`.
        If (resistance <= LowLimit) Then
            Return RtgLowLimitShutOffCheck.BelowRange
        Else
            Return RtgLowLimitShutOffCheck.WithinRange
        End If


    End Function

End Module
