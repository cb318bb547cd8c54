''' <summary>
''' The calculation step of a power test (calculations.Power.CalcPower, as PowerTest.RunPowerTestInternal runs it
''' after the capture): the captured counts, the probe's scale factors and the transformers give the results the
''' power windows show and SavePowerData stores.
''' </summary>
Public Class PowerTestTests
    Private Shared ReadOnly PowerCalculation As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.calculations.Power")
    Private Shared ReadOnly References As Type = ProgramComponents.LibraryType("belmemex.util", "ReferenceObjects")
    Private Shared ReadOnly Test As Type = ProgramComponents.LibraryType("Emax.belmemex.emax", "Emax.belmemex.emax.ClsTest")
    Private Shared ReadOnly TestData As Type = ProgramComponents.LibraryType("ZenroLin.belmemex", "ZenroLin.belmemex.emax.ActiveTestData")

    ''' <summary>A captured power test: 120 V RMS and 10 A RMS lagging 30 degrees a phase, in counts of 0.1 V and 0.01 A.</summary>
    Friend Shared Function CapturedPowerTest() As Object
        Dim atd As Object = Activator.CreateInstance(TestData)
        Const samples As Integer = 4096, samples_a_cycle As Integer = 128
        Dim raw(samples * 6 - 1) As Integer
        For n = 0 To samples - 1
            Dim t = 2 * Math.PI * n / samples_a_cycle
            For p = 0 To 2
                Dim phase = -p * 2 * Math.PI / 3
                raw(n * 6 + 2 * p) = CInt(Math.Round(1200 * Math.Sqrt(2) * Math.Cos(t + phase)))
                raw(n * 6 + 2 * p + 1) = CInt(Math.Round(1000 * Math.Sqrt(2) * Math.Cos(t + phase - Math.PI / 6)))
            Next
        Next
        With atd.power
            .RawData = raw
            .SampNum = samples
            .SampFreq = CSng(samples_a_cycle * 60)
            .CarrierFreq = 60
            .VoltageScaleFactorA = 10 : .VoltageScaleFactorB = 10 : .VoltageScaleFactorC = 10
            .CurrentScaleFactorA = 100 : .CurrentScaleFactorB = 100 : .CurrentScaleFactorC = 100
            .CurrentTransformer = 1
            .PotentialTransformer = 1
            .BelmemexTechTypeId = 2
            ' Taken with probe 1 of the shipped probe list (emaxprb.xml).
            .ProbeSetting = 1
        End With
        atd.com.defProbeSetting = 1
        ' The asset: an AC drive (type 3) with an empty nameplate summary.
        Dim summary As New DataSet
        Dim t_sum = summary.Tables.Add("q_belmemex_as_sum")
        For Each column In {"eu_db_site", "eu_db_id", "belmemex_as_nc_type_id", "data_value"}
            t_sum.Columns.Add(column)
        Next
        atd.com.m_AssetSummary = summary
        atd.com.m_AssetTypeID = "3"
        Return atd
    End Function

    <Fact>
    Public Sub CapturedCounts_AreCalculatedIntoVoltsAmpsAndPower()
        Dim program As New ProgramComponents(ProgramComponents.EmaxRow)
        Dim refs As Object = References.GetMethod("CreateReferenceObject").Invoke(Nothing, {program})
        Dim atd = CapturedPowerTest()
        Dim calculation As Object = Activator.CreateInstance(PowerCalculation, refs, atd)
        ' The drive's nameplate (asset summary types 6 PF, 8 HP, 9 volts, 10 full load amps).
        For Each np In {"6|0.85", "8|5", "9|460", "10|10"}
            atd.com.m_AssetSummary.Tables(0).Rows.Add("0000000000000000", "0", np.Split("|"c)(0), np.Split("|"c)(1))
        Next

        Assert.True(calculation.CalcPower(True, CShort(1)))

        Dim r As Object = atd.com.vType
        ' Efficiency (EmaxCalculations.Efficiency): S = 460 V x 10 A x 0.85 x sqrt 3 = 6772.3, a = ln(S / 5) = 7.2112,
        ' b = (5 HP x 745.56 - 0.1 a) / (S - a) = 3727.08 / 6765.11 = 0.55093, c = 3727.8 - b S = -3.252; the measured
        ' input 10 A x cos 30 x 207.85 V x sqrt 3 = 3117.7 W gives (b x 3117.7 + c) / 3117.7 = 54.99 %.
        Assert.Equal(54.99, CDbl(r.ApproxEfficiency_77), 1)
        Assert.Equal(120.0, r.VoltLtNTotRMS1_18, 1)
        Assert.Equal(120 * Math.Sqrt(3), r.VoltLtLTotRMSavg_102, 1)
        Assert.Equal(10.0, r.CurrentTotRMSavg_44, 2)
        ' 3 x 120 V x 10 A x cos 30 = 3.118 kW; the power factor of each phase is cos 30.
        Assert.Equal(3.6 * Math.Cos(Math.PI / 6), r.KW_PhaseTotal_69, 2)
        Assert.Equal(Math.Cos(Math.PI / 6), r.PF_PhaseAverage_72, 3)
        ' Rescaled by the calculation itself: the derating factors in percent (no unbalance or harmonics: 100 %).
        Assert.Equal(100.0, r.VoltUnbalDeratFact_15, 1)
        Assert.Equal(100.0, r.HarmonicDeratingFactor_16, 1)
    End Sub
    <Fact>
    Public Sub Motor_WithoutNameplateHorsepower_HasNoEstimatedSpeed()
        Dim program As New ProgramComponents(ProgramComponents.EmaxRow)
        Dim refs As Object = References.GetMethod("CreateReferenceObject").Invoke(Nothing, {program})
        Dim atd = CapturedPowerTest()
        atd.com.m_AssetTypeID = "1"
        Dim calculation As Object = Activator.CreateInstance(PowerCalculation, refs, atd)
        ' A motor's nameplate with its horsepower left empty (types 6 PF, 9 volts, 10 full load amps, 13 speed, 31 frequency).
        For Each np In {"6|0.85", "9|460", "10|10", "13|1750", "31|60"}
            atd.com.m_AssetSummary.Tables(0).Rows.Add("0000000000000000", "0", np.Split("|"c)(0), np.Split("|"c)(1))
        Next

        Assert.True(calculation.CalcPower(True, CShort(1)))
        ' The slip speed scales with output over nameplate horsepower: with none, no estimate (0), not NaN or infinity.
        Assert.Equal(0.0, CDbl(atd.power.EstimatedSpeed))
    End Sub
    <Fact>
    Public Sub PowerTest_CapturedOnThePSeriesBoard_IsCalculatedFromItsSamples()
        Dim refs As Object = ProgramComponents.WithPSeriesBoard().References()

        Dim atd As Object = CapturedPowerTest()
        atd.power.RawData = Nothing
        atd.com.m_TestTypeId = 13
        Dim capture As Object = Activator.CreateInstance(Test, refs)
        Assert.True(capture.PowerCapture(atd, CShort(1)))
        ' The power test's definition (Req\EmaxDef.xml): 4096 samples, 128 a line cycle.
        Assert.Equal(4096L, CLng(atd.power.SampNum))
        Assert.Equal(7680.0F, CSng(atd.power.SampFreq))
        Assert.Equal(4096 * 6, CType(atd.power.RawData, Array).Length)

        Dim calculation As Object = Activator.CreateInstance(PowerCalculation, refs, atd)
        Assert.True(calculation.CalcPower(True, CShort(1)))
        Dim r As Object = atd.com.vType
        ' The board's motor: 460 V line to line, 20 A lagging 25 degrees with a 3 % 5th harmonic.
        Assert.Equal(460.0, r.VoltLtLFundRMS1_0, 0)
        Assert.InRange(CDbl(r.CurrentFundRMS1_31), 19.9, 20.1)
        Assert.InRange(CDbl(r.CurrentTHD1_34), 2.95, 3.05)
        Assert.InRange(CDbl(r.PF_Phase1_60), 0.904, 0.908)
    End Sub
    <Fact>
    Public Sub DcPowerTest_CapturedOnTheBoard_IsCalculatedFromItsLevels()
        Dim refs As Object = ProgramComponents.WithPSeriesBoard().References()
        Dim atd As Object = CapturedPowerTest()
        atd.power.RawData = Nothing
        atd.com.m_TestTypeId = 19
        Dim capture As Object = Activator.CreateInstance(Test, refs)
        Assert.True(capture.PowerCapture(atd, CShort(2)))

        Dim calculation As Object = Activator.CreateInstance(PowerCalculation, refs, atd)
        Assert.True(calculation.CalcPower(True, CShort(2)))
        Dim r As Object = atd.com.vType
        ' The board's DC supply: 460 V and 20 A on each phase, so 9.2 kW a phase, and no fundamental.
        Assert.Equal(460.0, r.VoltLtNTotRMS1_18, 3)
        Assert.Equal(20.0, r.CurrentTotRMS1_32, 3)
        Assert.Equal(9.2, r.KW_Phase1_57, 3)
        Assert.Equal(0.0, r.VoltLtNFundRMS1_17, 3)
    End Sub
End Class
