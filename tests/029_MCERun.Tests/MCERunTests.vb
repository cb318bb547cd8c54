Imports ZenroLin

''' <summary>
''' Component MCERunNet loaded from the registry with MCIRunM, as the main program loads them, and called through
''' ZenroLin.IMCERun as the MCE tests call it: power on, step the high-voltage supply, read current and resistance, discharge.
''' M-series through MCIRunM and the simulated M-series tester; P-series over the serial link to the P-series tester stand-in.
''' </summary>
Public Class MCERunTests
    Implements IClassFixture(Of PSeriesTesterStandIn)

    Private ReadOnly _pseries As PSeriesTesterStandIn
    Private ReadOnly _log As String = Path.Combine(Path.GetTempPath(), "mcerun-" & Guid.NewGuid().ToString("N"))

    Public Sub New(pseries As PSeriesTesterStandIn)
        _pseries = pseries
        Directory.CreateDirectory(_log)
    End Sub

    Private Function SetUp(isMSeries As Boolean) As IMCERun
        Dim program As New TesterProgram(isMSeries, "MCIRunM", "MCERunNet")
        Dim mceRun As IMCERun = program.getComponentRef("MCERunNet")
        PSeriesTesterStandIn.SetSerialPortName(mceRun, _pseries.PortPattern)
        mceRun.methodinterface("setup", Nothing)
        Return mceRun
    End Function

    ''' <summary>Power on, 1000 V, leakage current and insulation resistance, discharge below the limit.</summary>
    Private Sub PowerOnStepReadAndDischarge(mceRun As IMCERun, expectedUnit As Short)
        Dim port As Short = 1, unit As Short = 816, volts As Short = 1000, quality As Short, mode As Short = 0, maxTime As Short = 60
        Dim current As Single, resistance As Single, megOhms As Single

        Assert.Equal(1S, mceRun.MCEPowerOn(port, unit, _log))
        Assert.Equal(expectedUnit, unit)
        Assert.Equal(1S, mceRun.OpenHVCommport(port, _log))
        Assert.Equal(1S, mceRun.SetUISONonRamping(volts, _log))
        mceRun.SetHVPowerSupplyOn(_log)
        Assert.Equal(1S, mceRun.HVPowerToleranceCheck(volts, quality, _log))
        Assert.Equal(2S, quality)

        Assert.Equal(1S, mceRun.ReadCurrent(quality, current, resistance, _log))
        Assert.Equal(2S, quality)
        Assert.Equal(1000.0 / 2200000000.0 * 1000000.0, current, 3)
        Assert.Equal(1S, mceRun.ReadResistance(quality, megOhms, _log))
        Assert.Equal(2200.0, megOhms, 1)

        Assert.Equal(1S, mceRun.DeEnergizedCheck(port, _log, maxTime, mode, "De-Energized Motor Check", False, True))
    End Sub

    <Fact>
    Public Sub MSeriesPowersOnStepsReadsAndDischarges()
        Dim mceRun = SetUp(True)
        Assert.Equal("Modular MCEmax", CObj(mceRun).GetHardwareType(False))
        PowerOnStepReadAndDischarge(mceRun, 816)
        mceRun.CloseHVCommport(_log, False, False)
        Assert.Equal(1S, mceRun.MCEPowerOff(False))
    End Sub

    <Fact>
    Public Sub MSeriesRampsTheSupplyUpInSteps()
        Dim mceRun = SetUp(True)
        Dim port As Short = 1, unit As Short = 0, volts As Short = 3500
        mceRun.MCEPowerOn(port, unit, _log)
        mceRun.OpenHVCommport(port, _log)
        mceRun.StartTest(_log, "ramp", "MCE Auto")

        Assert.Equal(1S, mceRun.SetUISOWithRamping(volts, _log))
        mceRun.FinishTest()

        Dim steps = Xml.Linq.XDocument.Load(Directory.GetFiles(_log, "*.xml").Single()).Descendants("SetUISO").Select(Function(x) x.Value)
        Assert.Equal({"2500", "3000", "3500"}, steps)
        mceRun.CloseHVCommport(_log, False, False)
        mceRun.MCEPowerOff(False)
    End Sub

    <Fact>
    Public Sub MSeriesLeadCheckKeepsToTheLeadImpedanceLimits()
        Dim mceRun = SetUp(True)
        Dim port As Short = 1, unit As Short = 0, lead As Short = 1, quality As Short
        Dim ohms As Single, message As String = "", calibration(0) As Single
        mceRun.MCEPowerOn(port, unit, _log)

        Assert.Equal(1S, mceRun.LeadCheck(calibration, lead, ohms, quality, _log, message, False, eLeadCheckMode.LC_NO_CAL))
        Assert.Equal(2S, quality)
        Assert.Equal(0.675, ohms, 3)

        mceRun.MaximumLeadCheckImpedance = 0.5
        Assert.Equal(0S, mceRun.LeadCheck(calibration, lead, ohms, quality, _log, message, False, eLeadCheckMode.LC_NO_CAL))
        Assert.Equal(4S, quality)
        mceRun.MCEPowerOff(False)
    End Sub

    <Fact>
    Public Sub PSeriesPowersOnStepsReadsAndDischargesOverTheSerialLink()
        Dim mceRun = SetUp(False)
        Assert.Equal("MCEmax", CObj(mceRun).GetHardwareType(False))
        PowerOnStepReadAndDischarge(mceRun, 27431)
        Assert.Equal(1S, mceRun.CloseCommport(False))
        Assert.Contains("STATUS?", File.ReadAllText(Path.Combine(_log, "MCELOG.txt")))
    End Sub

    <Fact>
    Public Sub PSeriesSupplyAnswersFailAboveItsMaximum()
        Dim mceRun = SetUp(False)
        Dim port As Short = 1, unit As Short = 0, volts As Short = 6000
        mceRun.OpenHVCommport(port, _log)

        Assert.Equal(3S, mceRun.SetUISONonRamping(volts, _log))
        mceRun.CloseCommport(False)
    End Sub

    <Fact>
    Public Sub PSeriesPortThatDoesNotOpenIsAnExternalError()
        Dim mceRun = SetUp(False)
        PSeriesTesterStandIn.SetSerialPortName(mceRun, Path.Combine(_pseries.Folder, "missing", "COM{0}"))
        Dim port As Short = 1, unit As Short = 0

        Assert.Equal(3S, mceRun.MCEPowerOn(port, unit, _log))
        Assert.Equal(0S, unit)
    End Sub
End Class
