Namespace Global.ZenroLin
''' <summary>
''' Test types. The value is the test_type_id that the test-setup and test-data tables carry, so a
''' filter such as "test_type_id=" & CInt(t) finds the rows of test t.
''' </summary>
<Serializable>
Public Enum BelmemexTestTypes
    ' Ids as the parts' own code gives them: 010's converter writes each test event under its id,
    ' 039 lays out its setup panels per id, 019 and 005 compare and filter on them.
    BAR_TO_BAR = 1
    PI = 2
    RIC = 4
    AC_STANDARD = 5
    SYNCH = 6
    DC_STANDARD = 7
    BANK_RESISTOR = 8
    AC_SV = 9
    TEF = 11
    INRUSH_INV = 12
    POWER_ACTIVE = 13
    FAST_ROTOR_TSA = 14
    DEMOD = 15
    AC_AUTO = 16
    AUTO = 17
    AC_DC_AUTO = 18
    PMAC = 19
    HIPOT_DCCURANLYSIS = 20
    PA_WAV_DRIVE_IN = 21
    INRUSH_DC = 22
    ' Names other parts use for the tests above.
    ACStandard = AC_STANDARD
    DCStandard = DC_STANDARD
    MceAuto = AUTO
    ResistorBank = BANK_RESISTOR
    BarToBar = BAR_TO_BAR
    PolarizationIndex = PI
    StepVoltage = AC_SV
    Synchronous = SYNCH
    SynchronousAcStandard = SYNCH
    Demodulation = DEMOD
    DemodulationTesting = DEMOD
    SidebandDemodulation = DEMOD
    OnlineBroken = DEMOD
    MCSA = DEMOD
    RotorEvaluation = FAST_ROTOR_TSA
    ROTOREVAL = FAST_ROTOR_TSA
    RotorEvaluationTesting = FAST_ROTOR_TSA
    RotorEvaluationAC = FAST_ROTOR_TSA
    rotorholeeval = FAST_ROTOR_TSA
    DeltaQCardiac = FAST_ROTOR_TSA
    OnlineRotorR = FAST_ROTOR_TSA
    Eccentricity = TEF
    EccentricityTesting = TEF
    rotoreccen = TEF
    OnlineAirGapEccen = TEF
    PowerAnalysis = POWER_ACTIVE
    PowerTest = POWER_ACTIVE
    Power = POWER_ACTIVE
    PoweringTesting = POWER_ACTIVE
    PDpeaks = POWER_ACTIVE
    OnlinePowerQuality = POWER_ACTIVE
    DCPowerAnalysis = PMAC
    PowerDC = PMAC
    ExciterTesting = PMAC
    autocap = PMAC
    ExpertPQElectricalPower = PMAC
    OnlinePowerQuality2 = PMAC
    DCCurrentAnalysis = HIPOT_DCCURANLYSIS
    RotorBarTesting = HIPOT_DCCURANLYSIS
    backendrotor = HIPOT_DCCURANLYSIS
    Cardiac_Analytics_Auto = HIPOT_DCCURANLYSIS
    OnlineRotorR2 = HIPOT_DCCURANLYSIS
    RotorEvaluationDC = HIPOT_DCCURANLYSIS
    DcEmaxAuto = AC_DC_AUTO
    torqueanalysis = AC_DC_AUTO
    EmaxAuto = AC_AUTO
    MotorStartingEmax = AC_AUTO ' 025's RunEmaxTest takes the EMAX auto test's set-up (EmaxAutoTestSetup) to its auto-test path by it.
    EMax_Auto = AC_AUTO
    powerquality = AC_AUTO
    DriveInput = PA_WAV_DRIVE_IN
    SurgeTesting = PA_WAV_DRIVE_IN
    temprisetest = PA_WAV_DRIVE_IN
    Current_Analytics_Auto = PA_WAV_DRIVE_IN
    OnlinePowerQualityJock = PA_WAV_DRIVE_IN
    InRush = INRUSH_INV
    InRushAnalysisTest = INRUSH_INV
    InrushTesting = INRUSH_INV
    voltagedrop = INRUSH_INV
    SurgeShaker = INRUSH_INV
    OnlineInrushRotorR = INRUSH_INV
    FullCurrentSignature = INRUSH_INV
    InRushStartUp = INRUSH_INV
    DCInRush = INRUSH_DC
    DCInrushTest = INRUSH_DC
    StaticVoltageTest = INRUSH_DC
    psvoltagedropanalysis = INRUSH_DC
    SweepFrequencyResponse = INRUSH_DC
    RotorGridInrush = INRUSH_DC
    InRushStartUpDC = INRUSH_DC
    ' 019 gives 10 and 24 (FormCorrectionsDialog, EmaxCalculations) for these names only.
    SFrotPreAnal = 10
    StaticVoltageTest_Historical = 24
    servovd = 24
    ' The simplified GUI's result windows (025 TestResultsFormRepository) by these names: the power
    ' window for the power and drive input tests, the DC power, DC current and plain in-rush windows.
    SURGE = POWER_ACTIVE
    DCTIMESERIES = PMAC
    DC = HIPOT_DCCURANLYSIS
    DCRUNNINGSURGE = INRUSH_DC
    HIGHPOT = PA_WAV_DRIVE_IN
    ' Arbitrary ids: the code gives no id for the names below; each keeps a number no test type uses.
    STEPSURGE = 29
    FAULTZONES = 31
    CollectorMode = 33
    DCMceAuto = 40
    OnlineCapture = FAULTZONES ' The AC auto test's capture (019 AutoTestCapture.RunTest): 025's RunEmaxAutoTest shows it as the asset's fault zones.
    MCEFAULTZONES = AUTO ' The DC auto test's capture (019 DCAutoTestCapture.RunDCAutoTest, typed Auto): 025's RunEmaxTest shows it as the asset's fault zones.
    breakaway_eccentricity = 52
    motor_restart = 53
    motor_startup = INRUSH_INV ' A saved in-rush is set up from the history under this name (ATDRetriever).
    comp_start = 55
    motor_rms_current = 56
    motor_power_compare = PMAC ' A saved DC power test, as load_tie a power test.
    load_tie = POWER_ACTIVE ' A saved power test is set up from the history under this name (ATDRetriever).
    motor_noload = FAST_ROTOR_TSA ' A saved rotor evaluation.
    spec_dist = HIPOT_DCCURANLYSIS ' A saved DC current test.
    motor_bearing_eval = 61
    Shaft_Diff = 68
    AutoLeft = 91
    ManualResults_PowerCalcOnly = 92
    AirGapFlux = 93
    MCE = 94
    Speed = 95
    OffLine = 96
    DirectCurrent = 97
    Electrical = 98
    Mechanical_Vibration = 100
    ' The history's waterfall picks its window by these three from the test type id the history hands it.
    Rotor_Evaluation = FAST_ROTOR_TSA
    InRush_Current = INRUSH_INV
    SweptSignalForFilterATD = POWER_ACTIVE
    FieldOverallTest = 104
    eInrush = 105
    ePumpProblem = 106
    eDragToMeasureStartupTime = 107
    eUnbalanceLineVoltage = 108
    eDemodulation = 109
    eEccentricity = 110
    eMotorElectrical = 111
    eRotorEvaluation = 112
    eBothUnbalance = 113
    eDriveInputPower = 114
    _12BandMarineAutoTestPlusVib = 115
    Generator_Startup = 120
    T10_Startup_RMS_Plus_Waveform = 121
    T8_Start_up = 122
    ACAnalyst = 123
    Flux = 124
End Enum
End Namespace
