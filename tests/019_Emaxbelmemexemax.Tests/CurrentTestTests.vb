''' <summary>
''' The current tests (rotor evaluation, DC current, eccentricity, in-rush) captured on the P-series board's stand-in through ClsTest and calculated
''' (calculations.RotEval), as EmaxInterface runs them.
''' </summary>
Public Class CurrentTestTests
    ''' <summary>
    ''' Checks the current-based tests end to end. Each test builds an ActiveTestData, points it at
    ''' a program with the P-series board, sets the test type and that test's settings, runs a
    ''' capture on ClsTest and then the matching calculation class; all of these are reached by
    ''' reflection and called late-bound through Object. The capture must run first, because the
    ''' calculation reads the samples the capture leaves in the same ActiveTestData. The expected
    ''' numbers come from the board's load of 20 A a phase.
    ''' </summary>
    Private Shared ReadOnly Test As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.ClsTest")
    Private Shared ReadOnly RotorCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.RotEval")
    Private Shared ReadOnly EccentricityCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Eccen")
    Private Shared ReadOnly InRushCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.InRush")
    ''' <summary>
    ''' ActiveTestData comes from a different library than the Emax types above, so it gets its own
    ''' lookup.
    ''' </summary>
    Private Shared ReadOnly TestData As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData")

    <Fact>
    Public Sub RotorEvaluation_CapturedOnTheBoard_GivesEachPhasesCurrentAndItsLineFrequency()
        Dim program = ProgramComponents.WithPSeriesBoard()
        Dim refs As Object = program.References()
        Dim atd As Object = Activator.CreateInstance(TestData)
        atd.setUiRef(program)
        ' Test type 14 is the rotor evaluation; the DC test further down shares its settings block
        ' and capture method but uses type 20.
        atd.com.m_TestTypeId = 14
        ' The asset's nameplate summary (none given).
        atd.com.m_AssetSummary = ProgramComponents.OneRow("q_belmemex_as_sum", "eu_db_site", "", "eu_db_id", "", "belmemex_as_nc_type_id", "", "data_value", "")
        With atd.RotEval
            .CarrierFreq = 60
            .CurrentScaleFactorA = 100 : .CurrentScaleFactorB = 100 : .CurrentScaleFactorC = 100
            .CurrentTransformer = 1
            .WindowsFunction = CShort(0)
        End With
        Dim capture As Object = Activator.CreateInstance(Test, refs)
        ' The last argument picks the capture variant: 1 here, and 2 for the DC test. The sample
        ' rate follows from it: 64 samples a cycle × 60 Hz = 3840.
        Assert.True(capture.RotEvalCurrentCapture(atd, CShort(1)))
        ' The rotor evaluation's definition: 32768 samples, 64 a cycle, so 3840 samples a second.
        Assert.Equal(3840.0F, CSng(atd.RotEval.SampFreq))

        Dim calculation As Object = Activator.CreateInstance(RotorCalculation, refs, atd)
        ' The results land in atd.RotEval.Spec, which the assertions below read back.
        Assert.True(calculation.CalcSpectrum(False, True, CShort(1)))
        ' The board's load: 20 A with a 3 % 5th harmonic and a 1 % ripple, the same on each phase.
        Assert.InRange(CSng(atd.RotEval.Spec.CurrentTotRMS1_Spectrum), 19.95, 20.05)
        ' Only phases 1 and 3 are checked; phase 2's total is not asserted.
        Assert.InRange(CSng(atd.RotEval.Spec.CurrentTotRMS3_Spectrum), 19.95, 20.05)
        Assert.Equal(60.0, CDbl(atd.RotEval.Spec.MaxAmpFreq1_Spectrum), 2)
        ' The spectrum's largest line is the fundamental's peak, not its RMS: 20 × √2 ≈ 28.28 A,
        ' checked within ±1 % (about 28.0 to 28.57).
        Assert.InRange(CDbl(atd.RotEval.Spec.MaxAmp1_Spectrum), 20 * Math.Sqrt(2) * 0.99, 20 * Math.Sqrt(2) * 1.01)
    End Sub
    <Fact>
    Public Sub DcCurrent_CapturedOnTheBoard_GivesEachPhasesLevel()
        Dim program = ProgramComponents.WithPSeriesBoard()
        Dim refs As Object = program.References()
        Dim atd As Object = Activator.CreateInstance(TestData)
        atd.setUiRef(program)
        atd.com.m_TestTypeId = 20
        atd.com.m_AssetSummary = ProgramComponents.OneRow("q_belmemex_as_sum", "eu_db_site", "", "eu_db_id", "", "belmemex_as_nc_type_id", "", "data_value", "")
        With atd.RotEval
            .CarrierFreq = 60
            .CurrentScaleFactorA = 100 : .CurrentScaleFactorB = 100 : .CurrentScaleFactorC = 100
            .CurrentTransformer = 1
            .WindowsFunction = CShort(0)
        End With
        ' Both calls run inside MessageBoxAnswerer, which answers OK to any box and records it.
        ' The empty list asserted below means neither call raised a message.
        Dim boxes = MessageBoxAnswerer.Run(Sub()
                                               Assert.True(Activator.CreateInstance(Test, refs).RotEvalCurrentCapture(atd, CShort(2)))
                                               Assert.True(Activator.CreateInstance(RotorCalculation, refs, atd).CalcSpectrum(False, False, CShort(2)))
                                           End Sub, Function(caption, text) DialogResult.OK)
        Assert.Empty(boxes)
        ' The board's DC supply: 20 A on each phase.
        Assert.Equal(20.0, CDbl(atd.RotEval.Spec.CurrentTotRMS1_Spectrum), 3)
        Assert.Equal(20.0, CDbl(atd.RotEval.Spec.CurrentTotRMS3_Spectrum), 3)
    End Sub
    <Fact>
    Public Sub Eccentricity_CapturedOnTheBoard_GivesItsCurrentsAndTheirBalance()
        Dim program = ProgramComponents.WithPSeriesBoard()
        Dim refs As Object = program.References()
        Dim atd As Object = Activator.CreateInstance(TestData)
        atd.setUiRef(program)
        atd.com.m_TestTypeId = 11
        atd.com.m_AssetSummary = ProgramComponents.OneRow("q_belmemex_as_sum", "eu_db_site", "", "eu_db_id", "", "belmemex_as_nc_type_id", "", "data_value", "")
        ' Eccentricity keeps its settings in atd.eccen rather than RotEval, and its capture and
        ' calculation take no variant argument.
        With atd.eccen
            .CarrierFreq = 60
            .CurrentScaleFactorA = 100 : .CurrentScaleFactorB = 100 : .CurrentScaleFactorC = 100
            .CurrentTransformer = 1
            .WindowsFunction = CShort(0)
        End With
        Dim capture As Object = Activator.CreateInstance(Test, refs)
        Assert.True(capture.EccenCurrentCapture(atd))

        Dim calculation As Object = Activator.CreateInstance(EccentricityCalculation, refs, atd)
        Assert.True(calculation.CalcSpectrum(False, True))
        Assert.InRange(CSng(atd.eccen.CurrentTotRMS1), 19.95, 20.05)
        Assert.InRange(CSng(atd.eccen.CurrentTotRMS2), 19.95, 20.05)
        ' Two equal 20 A currents leave almost no imbalance, so the allowed range runs from 0 to
        ' 0.05.
        Assert.InRange(CSng(atd.eccen.CurrentTotRMSImbal), 0.0, 0.05)
        Assert.Equal(60.0, CDbl(atd.eccen.MaxAmpFreq1), 2)
    End Sub
    <Fact>
    Public Sub InRush_CapturedOnTheBoard_GivesTheStartsCurrentCycleByCycle()
        Using program As New ProgramBehindTheCheck
            Dim refs As Object = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects").GetMethod("CreateReferenceObject").Invoke(Nothing, {program.Form})
            ' The tester's capabilities, which the test selection's set-up panel sets (a P-series board).
            program.Emax.testSelection()
            Dim atd As Object = Activator.CreateInstance(TestData)
            atd.setUiRef(program.Form)
            atd.com.m_TestTypeId = 12
            atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.demand
            With atd.inrush
                .CarrierFreq = 60
                ' A two-second capture at a carrier of 60 Hz gives 2 × 60 = 120 cycles, and so 120
                ' RMS values.
                .CaptureLength = 2
                .CaptureType = ZenroLin.belmemex.emax.eInRushCaptureType.OVERSAMPLING
                .ProbeSetting = 1
                .CurrentTransformer = 1
            End With
            Dim boxes = MessageBoxAnswerer.Run(Sub()
                                                   Assert.True(Activator.CreateInstance(Test, refs).InRushCapture(atd, CShort(1)))
                                                   Assert.True(Activator.CreateInstance(InRushCalculation, refs, atd).CalcSpectrum(False, CShort(1)))
                                               End Sub, Function(caption, text) DialogResult.OK)
            Assert.Empty(boxes)
            ' 2 s of 60 Hz cycles (16 samples each, 960 a second), the RMS of each: the start at six times the board's
            ' 20 A (its peak, at 0 s), falling to the 20 A of the running motor (with its 1 % ripple) after a second.
            Dim rms As Double() = atd.inrush.RMSData
            ' Each value is one cycle's RMS: 16 samples a cycle × 60 = 960 samples a second, and 2
            ' s gives 120 cycles.
            Assert.Equal(120, rms.Length)
            ' The start draws six times 20 A, so 120 A, with ±2 A allowed.
            Assert.InRange(rms(0), 118.0, 122.0)
            ' By the last cycle the current has settled to the running 20 A; the range of 19.8 to
            ' 20.4 leaves room for the ripple.
            Assert.InRange(rms(119), 19.8, 20.4)
            ' The recorded peak must equal the first cycle's RMS, and its time must be 0, because
            ' the start is the largest cycle.
            Assert.Equal(rms(0), CDbl(atd.inrush.m_PeakAmp), 3)
            Assert.Equal(0.0, CDbl(atd.inrush.m_PeakTime))
        End Using
    End Sub
End Class
