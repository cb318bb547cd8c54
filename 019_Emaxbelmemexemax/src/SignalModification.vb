' Corrects channel mix-ups in interleaved raw sample arrays laid out as RawDataFormatter builds
' them. Startup, UnbalancedVoltage and DynamicEccentricity tests use six values per sample (V1,
' Ia, V2, Ib, V3, Ic); other tests use three (Ia, Ib, Ic). Swap2Signals exchanges two channels in
' every sample, InvertSignal negates one, and InvertSelectedSignals maps a combined choice onto
' one or two InvertSignal calls. The SwapTwo...CalibrationValues methods exchange matching scale
' factors on the test-data objects, using the same index numbering as Swap2Signals, so a swapped
' channel can stay paired with its factor.
Imports ZenroLin.belmemex.emax

Public Class SignalModification

#Region "Public Functions"

    Public Shared Function Swap2Signals(TestType As Integer, Index As Integer, ByRef data As System.Array, Optional ByVal DataMode As Mode = Mode.File) As Boolean
        Try
            Const ARRELEMSIZE = 3

            ' Index 0 or less leaves data untouched but still logs success.
            If (Index > 0) Then
                Dim iTmp As Short
                Dim StartNum As Short
                Dim cnt As Integer
                Dim stepNum As Short
                If TestType = TestTypes.Startup Or TestType = TestTypes.UnbalancedVoltage Or TestType = TestTypes.DynamicEccentricity Then
                    stepNum = 6
                    ' Offsets within a sample are V1 0, Ia 1, V2 2, Ib 3, V3 4, Ic 5. Indexes 1 to
                    ' 3 pair currents (Ia/Ib, Ib/Ic, Ia/Ic) and 4 to 6 pair voltages (V1/V2,
                    ' V2/V3, V1/V3).
                    Select Case Index
                        Case 1
                            StartNum = 1 : cnt = 2 : iTmp = 3
                        Case 2
                            StartNum = 3 : cnt = 2 : iTmp = 5
                        Case 3
                            StartNum = 1 : cnt = 4 : iTmp = 5
                        Case 4
                            StartNum = 0 : cnt = 2 : iTmp = 2
                        Case 5
                            StartNum = 2 : cnt = 2 : iTmp = 4
                        Case 6
                            StartNum = 0 : cnt = 4 : iTmp = 4
                    End Select
                Else
                    stepNum = 3
                    Select Case Index
                        Case 1         'A,B
                            StartNum = 0 : cnt = 1 : iTmp = 1
                        Case 2         'B,C
                            StartNum = 1 : cnt = 1 : iTmp = 2
                        Case 3         'A,C
                            StartNum = 0 : cnt = 2 : iTmp = 2
                    End Select
                End If

                Dim loopCntr As Integer = iTmp - 1

                ' x walks StartNum in each sample and its partner is x + iTmp - StartNum, so Index
                ' 3 on six-value data swaps offsets 1 and 5, then 7 and 11. An Index with no Case
                ' leaves StartNum and iTmp at 0, so each element swaps with itself and nothing
                ' changes.
                For x As Int64 = StartNum To data.Length - 1 Step stepNum
                    Dim value As Integer = data(x)
                    loopCntr = x + iTmp - StartNum
                    data(x) = data(loopCntr)
                    data(loopCntr) = value
                Next
            End If
            Swap2Signals = True
            EmaxCalculations.LogCalculation("Swap2Signals", Swap2Signals, DataMode)
        Catch ex As Exception
            ' Failures are shown, logged as False and rethrown.
            Debug.DisplayError(ex, "")
            Swap2Signals = False
            EmaxCalculations.LogCalculation("Swap2Signals", Swap2Signals, DataMode)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Besides the current pairs listed below, 4 to 6 swap the voltage factors A/B, B/C and A/C,
    ''' matching Swap2Signals on six-value data; other values change nothing.
    ''' </summary>
    Public Shared Sub SwapTwoPowerCalibrationValues(swapSignalsIndex As Integer, powerData As ActiveTestData.clsPower)
        ' swapSignalsIndex
        ' 0 = None
        ' 1 = Swap A and B
        ' 2 = Swap B and C
        ' 3 = Swap A and C
        If swapSignalsIndex > 0 Then
            Dim tmp As Single = 0.0
            Select Case swapSignalsIndex
                Case 1
                    tmp = powerData.CurrentScaleFactorA
                    powerData.CurrentScaleFactorA = powerData.CurrentScaleFactorB
                    powerData.CurrentScaleFactorB = tmp
                Case 2
                    tmp = powerData.CurrentScaleFactorB
                    powerData.CurrentScaleFactorB = powerData.CurrentScaleFactorC
                    powerData.CurrentScaleFactorC = tmp
                Case 3
                    tmp = powerData.CurrentScaleFactorA
                    powerData.CurrentScaleFactorA = powerData.CurrentScaleFactorC
                    powerData.CurrentScaleFactorC = tmp
                Case 4
                    tmp = powerData.VoltageScaleFactorA
                    powerData.VoltageScaleFactorA = powerData.VoltageScaleFactorB
                    powerData.VoltageScaleFactorB = tmp
                Case 5
                    tmp = powerData.VoltageScaleFactorB
                    powerData.VoltageScaleFactorB = powerData.VoltageScaleFactorC
                    powerData.VoltageScaleFactorC = tmp
                Case 6
                    tmp = powerData.VoltageScaleFactorA
                    powerData.VoltageScaleFactorA = powerData.VoltageScaleFactorC
                    powerData.VoltageScaleFactorC = tmp
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Only current factors are handled here, so indexes above 3 change nothing.
    ''' </summary>
    Public Shared Sub SwapTwoEccentricityCalibrationValues(swapSignalsIndex As Integer, eccentricityData As ActiveTestData.clsEccentricity)
        ' swapSignalsIndex
        ' 0 = None
        ' 1 = Swap A and B
        ' 2 = Swap B and C
        ' 3 = Swap A and C
        If swapSignalsIndex > 0 Then
            Dim tmp As Single = 0.0
            Select Case swapSignalsIndex
                Case 1
                    tmp = eccentricityData.CurrentScaleFactorA
                    eccentricityData.CurrentScaleFactorA = eccentricityData.CurrentScaleFactorB
                    eccentricityData.CurrentScaleFactorB = tmp
                Case 2
                    tmp = eccentricityData.CurrentScaleFactorB
                    eccentricityData.CurrentScaleFactorB = eccentricityData.CurrentScaleFactorC
                    eccentricityData.CurrentScaleFactorC = tmp
                Case 3
                    tmp = eccentricityData.CurrentScaleFactorA
                    eccentricityData.CurrentScaleFactorA = eccentricityData.CurrentScaleFactorC
                    eccentricityData.CurrentScaleFactorC = tmp
            End Select
        End If
    End Sub

    ''' <summary>
    ''' As for eccentricity, indexes above 3 change nothing.
    ''' </summary>
    Public Shared Sub SwapTwoRotorEvaluationCalibrationValues(swapSignalsIndex As Integer, rotorEvalData As ActiveTestData.clsRotorEvaluation)
        ' swapSignalsIndex
        ' 0 = None
        ' 1 = Swap A and B
        ' 2 = Swap B and C
        ' 3 = Swap A and C
        If swapSignalsIndex > 0 Then
            Dim tmp As Single = 0.0
            Select Case swapSignalsIndex
                Case 1
                    tmp = rotorEvalData.CurrentScaleFactorA
                    rotorEvalData.CurrentScaleFactorA = rotorEvalData.CurrentScaleFactorB
                    rotorEvalData.CurrentScaleFactorB = tmp
                Case 2
                    tmp = rotorEvalData.CurrentScaleFactorB
                    rotorEvalData.CurrentScaleFactorB = rotorEvalData.CurrentScaleFactorC
                    rotorEvalData.CurrentScaleFactorC = tmp
                Case 3
                    tmp = rotorEvalData.CurrentScaleFactorA
                    rotorEvalData.CurrentScaleFactorA = rotorEvalData.CurrentScaleFactorC
                    rotorEvalData.CurrentScaleFactorC = tmp
            End Select
        End If
    End Sub

#End Region

#Region "Code Invert"

    ''' <summary>
    ''' invertIndex 1 to 3 inverts that current. Values 4 to 7 first invert one or two voltages and
    ''' then rewrite invertIndex to the current still to invert; because it is ByRef, the caller
    ''' sees the rewritten value.
    ''' </summary>
    Public Shared Function InvertSelectedSignals(TestType As Integer, ByRef Rawdata As System.Array, ByRef invertIndex As Integer, Optional ByVal DataMode As Mode = Mode.File) As Boolean

        Try

            If (invertIndex > 0) Then

                ' Index 7 falls through: after Voltage2 is inverted it becomes 6, which inverts
                ' Voltage3 and ends at 1, so 7 inverts Voltage2, Voltage3 and current A.
                If (invertIndex = 7) Then
                    'Invert Volts2
                    InvertSignal(TestType, SignalType.Voltage2, Rawdata, DataMode)
                    'now it's a swap of B volts and C volts
                    invertIndex = 6
                End If

                ' So 4 inverts Voltage2 and current A, 5 inverts Voltage3 and current B, and 6
                ' inverts Voltage3 and current A.
                If (invertIndex = 4) Then
                    'Invert Volts2
                    InvertSignal(TestType, SignalType.Voltage2, Rawdata, DataMode)
                    'now it's a swap of A volts and B volts
                    invertIndex = 1
                ElseIf (invertIndex = 5) Then
                    'Invert Volts3
                    InvertSignal(TestType, SignalType.Voltage3, Rawdata, DataMode)
                    'now it's a swap of B volts and C volts
                    invertIndex = 2
                ElseIf (invertIndex = 6) Then
                    'Invert Volts3
                    InvertSignal(TestType, SignalType.Voltage3, Rawdata, DataMode)
                    'now it's a swap of A volts and C volts
                    invertIndex = 1
                End If

                InvertSignal(TestType, invertIndex, Rawdata, DataMode)

            End If

            InvertSelectedSignals = True

        Catch ex As Exception

            ' An exception from InvertSignal is not rethrown here; it is shown and reported as
            ' False, and the result is logged after the Try either way.
            Debug.DisplayError(ex, "")
            InvertSelectedSignals = False
        End Try

        EmaxCalculations.LogCalculation("InvertSelectedSignals", InvertSelectedSignals, DataMode)

    End Function

    Public Shared Function InvertSignal(TestType As Integer, Signal As Integer, ByRef RawData As System.Array, Optional ByVal DataMode As Mode = Mode.File) As Boolean

        Try
            Const ARRELEMSIZE = 3

            Dim stepNum As Short
            ' These test types use six-value groups, matching Swap2Signals.
            If TestType = TestTypes.Startup Or TestType = TestTypes.UnbalancedVoltage Or TestType = TestTypes.DynamicEccentricity Then
                stepNum = 6  'six measurements for each test point
                ' Signal is ByVal, so doubling affects only this call: Signal 2 becomes 4 and the
                ' loop starts at offset 3, negating Ib at 3, 9, 15 and so on.
                Signal *= 2  'increment the start point
            Else
                stepNum = 3
            End If

            ' On three-value data, Signal 3 starts at offset 2 (Ic) and steps 2, 5, 8. Signal must
            ' be at least 1, because 0 starts at -1 and the array access throws.
            For x As Int64 = Signal - 1 To UBound(RawData) Step stepNum
                RawData(x) = -RawData(x)
            Next

            InvertSignal = True

            EmaxCalculations.LogCalculation("InvertSignal", InvertSignal, DataMode)
        Catch ex As Exception

            ' Errors are shown, logged as False and rethrown, and InvertSelectedSignals then
            ' catches them.
            Debug.DisplayError(ex, "")
            InvertSignal = False
            EmaxCalculations.LogCalculation("InvertSignal", InvertSignal, DataMode)
            Throw ex
        End Try

    End Function

#End Region

End Class
