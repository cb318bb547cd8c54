''' <summary>
''' The EMAX calculations (MfcLibrary over the maths library, as the component's calculations call it),
''' against values worked out by hand from the signals the tests build: 60 Hz sampled at 7680 Hz
''' (128 samples a cycle), 8 cycles.
''' </summary>
Public Class CalculationRulesTests
    Private Const Fs As Single = 7680
    Private Const Samples As Integer = 1024
    Private Shared ReadOnly Sqrt2 As Double = Math.Sqrt(2)

    ''' <summary>The component's calculation classes, from its assembly in install/UI/ (as component "2" loads it).</summary>
    Private Shared ReadOnly Mfc As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.MfcLibrary")
    Private Shared ReadOnly ImbalanceCheck As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.PowerTestImbalanceCheck")
    Private Shared ReadOnly TestData As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData")

    Private Shared Function RMS(x As Double(), n As Integer) As Double
        Return ProgramComponents.CallShared(Mfc, "CalcRMS", x, n)
    End Function

    ''' <summary>Six interleaved channels (V1, I1, V2, I2, V3, I3): RMS values and phase angles in degrees.</summary>
    Private Shared Function PowerCapture(v As Double(), v_deg As Double(), i As Double(), i_deg As Double()) As Double()
        Dim data(Samples * 6 - 1) As Double
        For n = 0 To Samples - 1
            Dim t = 2 * Math.PI * 60 * n / Fs
            For p = 0 To 2
                data(n * 6 + 2 * p) = v(p) * Sqrt2 * Math.Cos(t + v_deg(p) * Math.PI / 180)
                data(n * 6 + 2 * p + 1) = i(p) * Sqrt2 * Math.Cos(t + i_deg(p) * Math.PI / 180)
            Next
        Next
        Return data
    End Function

    ''' <summary>The power results (chart type 14) of a capture, read through the test data's vType as the forms read them.</summary>
    Private Shared Function Calculate(data As Double(), Optional phase_sequence As Short = 0, Optional missing_current As Integer = 0) As Object
        Dim atd As Object = Activator.CreateInstance(TestData)
        Dim results(150) As Double
        atd.com.m_ResultsArray = results
        Dim args As Object() = {data, results, 14, phase_sequence, 0S, missing_current, 0, Samples, Fs, 0S, 2S, Type.Missing, Type.Missing}
        Assert.True(Mfc.GetMethod("CalcPower").Invoke(Nothing, Reflection.BindingFlags.OptionalParamBinding, Nothing, args, Nothing))
        Return atd.com.vType
    End Function

    <Fact>
    Public Sub Rms_CountsTheDcLevel_UntilRemoveDcTakesTheMeanOff()
        Dim x(255) As Double
        For n = 0 To 255
            x(n) = 2 + 3 * Math.Sin(2 * Math.PI * 4 * n / 256)
        Next
        ' sqrt(2^2 + 3^2 / 2) = sqrt(8.5)
        Assert.Equal(Math.Sqrt(8.5), RMS(x, 256), 9)
        Assert.Equal(2.0, CDbl(ProgramComponents.CallShared(Mfc, "CalcRemoveDC", x, 256)), 9)
        Assert.Equal(3 / Sqrt2, RMS(x, 256), 9)
    End Sub

    <Fact>
    Public Sub Fft_GivesEachToneItsAmplitudeAtItsLine_AndReturnsTheLargest()
        Dim x(255) As Double
        For n = 0 To 255
            x(n) = 5 * Math.Sin(2 * Math.PI * 10 * n / 256) + 2 * Math.Cos(2 * Math.PI * 40 * n / 256)
        Next
        Dim args As Object() = {x, 256, 0S, Type.Missing}
        Assert.Equal(5.0, CDbl(Mfc.GetMethod("CalcFFT").Invoke(Nothing, Reflection.BindingFlags.OptionalParamBinding, Nothing, args, Nothing)), 6)
        Assert.Equal(5.0, x(10), 6)
        Assert.Equal(2.0, x(40), 6)
        Assert.Equal(0.0, x(20), 6)
    End Sub

    <Fact>
    Public Sub BalancedLoad_VoltagesCurrentsPowerAndImpedance()
        ' 120 V line to neutral, 10 A lagging 30 degrees, phases 120 degrees apart (A, B, C).
        Dim r = Calculate(PowerCapture({120, 120, 120}, {0, -120, 120}, {10, 10, 10}, {-30, -150, 90}))
        Assert.Equal(120.0, r.VoltLtNFundRMS1_17, 3)
        Assert.Equal(120 * Math.Sqrt(3), r.VoltLtLFundRMS1_0, 3)   ' 207.846
        Assert.Equal(10.0, r.CurrentTotRMS1_32, 3)
        Assert.Equal(0.0, r.VoltLtNFundRMSImbal_30, 3)
        ' P = V I cos 30 = 1.0392 kW, Q = V I sin 30 = 0.6 kVAR (lagging), PF 0.866 a phase.
        Assert.Equal(1.2 * Math.Cos(Math.PI / 6), r.KW_Phase1_57, 4)
        Assert.Equal(0.6, r.KVAR_Phase1_58, 4)
        Assert.Equal(Math.Cos(Math.PI / 6), r.PF_Phase1_60, 4)
        Assert.Equal(3.6 * Math.Cos(Math.PI / 6), r.KW_PhaseTotal_69, 4)
        ' Z = 120 V / 10 A = 12 ohm at +30 degrees.
        Assert.Equal(12.0, r.ImpMag_Phase1_81, 3)
        Assert.Equal(30.0, r.ImpAng_Phase1_82, 3)
        ' A balanced ABC set is all positive sequence.
        Assert.Equal(120.0, r.VoltLtNPos_51, 3)
        Assert.Equal(0.0, r.VoltLtNNeg_52, 3)
        ' The current line is at 60 Hz with its peak amplitude 10 * sqrt 2.
        Assert.Equal(60.0, r.MaxAmpFreq1_111, 3)
        Assert.Equal(10 * Sqrt2, r.MaxAmp1_108, 3)
    End Sub

    <Fact>
    Public Sub ReversedRotation_IsNegativeSequence_UnlessThePhaseSequenceSaysSo()
        Dim acb = PowerCapture({120, 120, 120}, {0, 120, -120}, {10, 10, 10}, {0, 120, -120})
        Dim as_abc = Calculate(acb, 0)
        Assert.Equal(0.0, as_abc.VoltLtNPos_51, 3)
        Assert.Equal(120.0, as_abc.VoltLtNNeg_52, 3)
        Dim as_acb = Calculate(acb, 1)
        Assert.Equal(120.0, as_acb.VoltLtNPos_51, 3)
        Assert.Equal(0.0, as_acb.VoltLtNNeg_52, 3)
    End Sub

    <Fact>
    Public Sub Imbalance_IsTheLargestDeviationFromTheAverage()
        ' Voltages 120, 120, 90: average 110, largest deviation 20, 18.18 %.
        Dim r = Calculate(PowerCapture({120, 120, 90}, {0, -120, 120}, {10, 10, 10}, {0, -120, 120}))
        Assert.Equal(20 / 110 * 100, r.VoltLtNTotRMSImbal_105, 3)
        Assert.Equal(0.0, r.CurrentTotRMSImbal_106, 3)
    End Sub

    <Fact>
    Public Sub MissingCurrent_IsTheNegativeSumOfTheOtherTwo()
        Dim data = PowerCapture({120, 120, 120}, {0, -120, 120}, {10, 10, 0}, {0, -120, 120})
        Dim r = Calculate(data, missing_current:=3)
        Assert.Equal(10.0, r.CurrentTotRMS3_40, 3)
        Assert.Equal(0.0, r.CurrentTotRMSImbal_106, 3)
    End Sub

    Private Shared Function IsValid(atd As Object, ByRef message As String) As Boolean
        Dim args As Object() = {atd.com, message}
        Dim valid = CBool(ProgramComponents.CallShared(ImbalanceCheck, "IsPowerTestCaptureValid", args))
        message = CStr(args(1))
        Return valid
    End Function

    <Fact>
    Public Sub ImbalanceCheck_RejectsAVoltageImbalanceFirst_ThenACurrentImbalanceOver30Percent()
        Dim atd As Object = Activator.CreateInstance(TestData)
        atd.com.m_AssetTypeID = "1"
        Dim message As String = ""

        atd.com.m_ResultsArray = Calculate(PowerCapture({120, 120, 120}, {0, -120, 120}, {10, 10, 10}, {0, -120, 120})).ResultsArray
        Assert.True(IsValid(atd, message))

        ' Currents 10, 10, 20: average 13.33, deviation 6.67, 50 %.
        atd.com.m_ResultsArray = Calculate(PowerCapture({120, 120, 120}, {0, -120, 120}, {10, 10, 20}, {0, -120, 120})).ResultsArray
        Assert.False(IsValid(atd, message))
        Assert.Contains("Current Imbalance is > 30%", message)

        ' Voltages 120, 120, 60: average 100, 40 %; the current is not judged then.
        message = ""
        atd.com.m_ResultsArray = Calculate(PowerCapture({120, 120, 60}, {0, -120, 120}, {10, 10, 20}, {0, -120, 120})).ResultsArray
        Assert.False(IsValid(atd, message))
        Assert.Contains("Voltage Imbalance is > 30%", message)
        Assert.DoesNotContain("Current Imbalance", message)
    End Sub

    <Fact>
    Public Sub CurrentCapture_RmsOfEachPhase_AndTheLargestSpectrumLine()
        ' Three currents of 10, 10, 12 A RMS at 60 Hz, interleaved (I1, I2, I3).
        Dim data(Samples * 3 - 1) As Double
        Dim rms = {10.0, 10.0, 12.0}
        For n = 0 To Samples - 1
            For p = 0 To 2
                data(n * 3 + p) = rms(p) * Sqrt2 * Math.Sin(2 * Math.PI * 60 * n / Fs - p * 2 * Math.PI / 3)
            Next
        Next
        Dim results(150) As Double
        Dim td_args As Object() = {data, results, Samples, Type.Missing, Type.Missing}
        Dim variation = CDbl(Mfc.GetMethod("CalcCurrentTimeDomain").Invoke(Nothing, Reflection.BindingFlags.OptionalParamBinding, Nothing, td_args, Nothing))
        Assert.True(variation > 0 AndAlso variation < 0.001)
        Assert.Equal(12.0, results(40), 3)
        ' Average 10.67, largest deviation 1.33: 12.5 %.
        Assert.Equal(12.5, results(106), 3)
        Dim fft_args As Object() = {data, results, Samples, Fs, 0S, Type.Missing, Type.Missing}
        Assert.True(CBool(Mfc.GetMethod("CalcCurrentSpectrumFFT").Invoke(Nothing, Reflection.BindingFlags.OptionalParamBinding, Nothing, fft_args, Nothing)))
        Assert.Equal(12 * Sqrt2, results(110), 3)
        Assert.Equal(60.0, results(113), 3)
    End Sub

    <Fact>
    Public Sub FindPoint_OnTheLastX_ReturnsTheLastIndex()
        ' Row 0 holds the X values, unevenly spaced at the end, so the first guess (index 2) misses.
        Dim x(,) As Double = {{0, 1, 2, 2.5}}
        Dim find = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.ChartDataPoints").GetMethods().First(Function(m) m.Name = "FindPoint" AndAlso m.GetParameters()(0).ParameterType Is GetType(Double(,)))
        Assert.Equal(3L, CLng(find.Invoke(Nothing, Reflection.BindingFlags.OptionalParamBinding, Nothing, {x, 2.5, Type.Missing}, Nothing)))
    End Sub

    <Fact>
    Public Sub InRushStartUp_EndsWhereTheCurrentSettles_NotAtAOneSampleDip()
        ' An RMS trace sampled at 10 Hz: the start at 0.2 s, a one-sample dip at 0.5 s, then the
        ' current falls back and settles from 1.2 s.
        Dim rms As Single() = {1, 1, 10, 9, 8, 1, 7, 6, 5, 4, 3, 2, 1, 1, 1, 1, 1, 1}
        Dim atd As Object = Activator.CreateInstance(TestData)
        atd.inrush.RMSData = rms
        atd.inrush.SampNum = rms.Length
        atd.inrush.SampFreqFactor = 1
        atd.inrush.SampFreq = 10
        Dim inrush As Object = Activator.CreateInstance(ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.InRush"), Nothing, atd)
        Assert.True(CBool(inrush.calcEstimateStartUp(atd)))
        Assert.Equal(0.2, CDbl(atd.inrush.StartTime), 3)
        ' The end is the first point whose next six samples average below the settled level plus 5 %.
        Assert.Equal(1.0, CDbl(atd.inrush.Duration), 3)
    End Sub
End Class
