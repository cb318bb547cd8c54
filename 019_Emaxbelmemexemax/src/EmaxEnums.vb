' The small enumerations the EMAX files use and no file declares. Where a member stands for an id
' the database or another part gives (test types, measurement locations), it carries that id.

''' <summary>
''' Measurement-location type ids (belmemex_mloc_type_id) of the raw waveforms, as SavePowerData
''' writes them: voltages 84/159/160, currents 23/127/128.
''' </summary>
Public Enum BelmemexMeasurementLocationTypes
    VoltagePhaseA = 84
    VoltagePhaseB = 159
    VoltagePhaseC = 160
    CurrentPhaseA = 23
    CurrentPhaseB = 127
    CurrentPhaseC = 128
    ' The single current channel of the rotor evaluation capture is phase A's.
    CurrentComponent = CurrentPhaseA
End Enum

''' <summary>The raw-data ids RawDataFormatter reads the waveforms under (the same ids as above).</summary>
Public Enum DataSetDataTypeId
    Voltage1 = 84
    Voltage2 = 159
    Voltage3 = 160
    CurrentA = 23
    CurrentB = 127
    CurrentC = 128
End Enum

''' <summary>Capture status returned by the modular tester (MCIRunM Online).</summary>
Public Enum BelmemexHardwareCaptureStatus
    CaptureSuccess = 1
    CancleCapture = 2
End Enum

''' <summary>
''' The spectrum window functions, codes 1 to 13 in the order of the Window Functions menu (the code is the
''' window the maths library applies); both the menu's names and the eccentricity form's names.
''' </summary>
Public Enum WindowFunction
    RECTANGLE = 1
    TRIANGULAR = 2
    SINE = 3
    SINE_CUBED = 4
    SINE_FOURTH = 5
    HAMMING = 6
    HANNING = 7
    BLACKMAN = 8
    BLACKMAN_HARRIS_3A = 9
    BLACKMAN_HARRIS_3B = 10
    BLACKMAN_HARRIS_4A = 11
    BLACKMAN_HARRIS_4B = 12
    GUASSIAN = 13
    Window_Rect = RECTANGLE
    Window_Triangular = TRIANGULAR
    Window_Sine = SINE
    Window_SineCubed = SINE_CUBED
    Window_SineFourth = SINE_FOURTH
    Window_Hamming = HAMMING
    Window_Hanning = HANNING
    BlackmanWindow = BLACKMAN
    BlackmanHarrisWindow3a = BLACKMAN_HARRIS_3A
    BlackmanHarrisWindow3b = BLACKMAN_HARRIS_3B
    BlackmanHarrisWindow4a = BLACKMAN_HARRIS_4A
    BlackmanHarrisWindow4b = BLACKMAN_HARRIS_4B
    GaussianWindow = GUASSIAN
    Gaussian = GUASSIAN
End Enum

''' <summary>The test types of the auto test (AutoTestCapture), by test_type_id.</summary>
Public Enum testConfig
    Power1 = BelmemexTestTypes.POWER_ACTIVE
    Power2 = BelmemexTestTypes.PMAC
    MotorStart1 = BelmemexTestTypes.MotorStartingEmax
    Demod = BelmemexTestTypes.DEMOD
    Eccentricity = BelmemexTestTypes.TEF
    RotorEval1 = BelmemexTestTypes.FAST_ROTOR_TSA
    RotorEval2 = BelmemexTestTypes.HIPOT_DCCURANLYSIS
    Inrush1 = BelmemexTestTypes.INRUSH_INV
End Enum

''' <summary>The test types an EAM capture fills the test data for (EmaxCalculations.FillATDBasedOnTest), by test_type_id.</summary>
Public Enum eTestTypes
    Power_Test = BelmemexTestTypes.POWER_ACTIVE
    StepVolt_Test = BelmemexTestTypes.AC_SV
    SurgeComparison_Test = BelmemexTestTypes.SURGE
    Demod_Test = BelmemexTestTypes.DEMOD
    EccentricityA_Test = BelmemexTestTypes.TEF
    RotorEvaluation_Test = BelmemexTestTypes.FAST_ROTOR_TSA
    FluxTrac_Test = BelmemexTestTypes.Flux
    InrushA_Test = BelmemexTestTypes.INRUSH_INV
    DCRamp_Test = BelmemexTestTypes.INRUSH_DC
    MrIA_Test = BelmemexTestTypes.motor_startup
End Enum

''' <summary>The phase configuration of a power test (PhaseConfiguration), as the results grid names it.</summary>
Public Enum PhaseConfig
    PHASE_TO_GROUND = 0
    PHASE_TO_PHASE = 1
    PHASE_TO_PHASE_PH1_MISSING = 2
    PHASE_TO_PHASE_PH2_MISSING = 3
    PHASE_TO_PHASE_PH3_MISSING = 4
    PHASE_TO_GROUND_OTHER = 5
End Enum

''' <summary>The phase argument MfcLibrary.CalcPower hands the maths library.</summary>
Public Enum PhaseConfigType As Short
    ThreePhase = 0
    SinglePhase120Degrees = 1
    SinglePhase180Degrees = 2
End Enum

''' <summary>The channels SignalModification inverts.</summary>
Public Enum SignalType
    Voltage1 = 0
    Current1 = 1
    Voltage2 = 2
    Current2 = 3
    Voltage3 = 4
    Current3 = 5
End Enum

''' <summary>The tester kind in the emax tech table's Modular column.</summary>
Public Enum ModularType
    PreMoudlar = 0
    Modular = 1
    MSeries = 2
End Enum

''' <summary>Asset type ids (belmemex_as_type_id).</summary>
Public Enum AssetType
    Motor = 1
    Generator = 2
    ACDrive = 3
    DCDrive = 4
End Enum

Public Enum AssetTypeID
    Motor = 1
    InductionMotor = 1
    Alternator = 2
End Enum

Public Enum EnumAssetType
    belmemex_as_type_genset = 2
    belmemex_as_type_machine = 8
End Enum

''' <summary>The speed FormDemodAutoSpeedWarning returns (SelectedSpeed): 1 from the spectrum peak, 2 typed by the user.</summary>
Public Enum SpeedSelect As Byte
    None = 0
    Spectrum = 1
    UserInput = 2
End Enum

''' <summary>The channel count createDiagnosticModeCSV writes a capture with.</summary>
Public Enum DataTypes
    eDemodulation = 1
    eEccentricity = 3
    einrushstaticcapture = 6
End Enum

''' <summary>The band alarm dialog's modes (formBandAlarms), as the spectrum windows' LoadFrmBandAlarms numbers them.</summary>
Public Enum AlarmFormType
    Add = 0
    Delete = 1
    Edit = 2
End Enum

''' <summary>Sensor codes: the tech type and lookup status values the rotor evaluation spectrum tests.</summary>
Public Class ClsUEsensors
    Public Enum enum_tech_type
        LP = 9
    End Enum
    Public Enum enumLCcodes
        ' A good (found) value: the status 0 that calcSpeed sets for a calculated speed.
        lc_status_gp = 0
    End Enum
End Class

''' <summary>
''' Technology type ids (BelmemexTechTypeId) the power calculation tells apart: the EMAX tester (8, as
''' EmaxDataCapture sets it), the EAM/SCM data (9), and the rotor kinds MfcLibrary maps.
''' </summary>
Public Enum TechTypes As Short
    EMAX = 8
    SCM = 9
    Rotor_AC = 10
    Rotor_Hybrid = 11
End Enum

''' <summary>The channel set-up points (ts_nc_id) of an SCM test that the EAM capture reads by name.</summary>
Public Class ChartingSharedMethods
    Public Enum eScmChannels
        ' The in-rush capture type: the one id of the in-rush set-up range (trigger type 2, channel 4,
        ' capture length 5, pre-trigger 6) that no other set-up point takes.
        InRushSc = 3
    End Enum
End Class

''' <summary>The channel set-up points (ts_nc_id) of an EMAX capture read by name: the in-rush capture type (see ChartingSharedMethods).</summary>
Public Enum emaxAcqCaptureTestSetUpChannelNumbers
    ecDriveMode = ChartingSharedMethods.eScmChannels.InRushSc
End Enum

''' <summary>
''' Message types (msg_type_id) of the messages the result windows compose through the Messaging
''' component: a data-analysis message (1, as FormInstantPower notes), a note, an advisory.
''' </summary>
Public Enum MsgType
    DataAnalysis = 1
End Enum

Public Enum MsgTypeEnum
    note = 2
End Enum

Public Enum eMsgType
    DataAnalysis = MsgType.DataAnalysis
    Advisory = 3
End Enum

Public Enum Diagnostic_Messaging_Id
    General_Note = MsgTypeEnum.note
End Enum

''' <summary>The component a window's Retest goes to: the EMAX component itself, "2".</summary>
Public Enum eFormName
    SpectrumAnalysis = 2
End Enum

''' <summary>The data DisplayUpdater.UpdatePower recalculates from: the corrected data of an AC test (power type 1).</summary>
Public Enum DATAOPTION As Short
    CORRECTEDDATA = 1
End Enum

''' <summary>Class and technology type ids written on a saved power test's rows and results.</summary>
Public Enum BelmemexClassTypes
    THREE_PHASE = 2
End Enum

Public Enum BelmemexTechTypes
    ' The P-series tester's AC power technology, EmaxTechType.GetTechTypeId's default.
    ALTERNATING_CURRENT_POWER = 2
End Enum

Public Enum BelmemexTechnologyTypes
    ' The EAM (SCM) three-phase electrical data, the tech type 9 the power calculation tests for.
    eElectricalThreePhase = 9
End Enum

''' <summary>The mode of a saved test opened for editing in the database (PowerResultsForm's unsaved-edit check).</summary>
Friend Module EmaxModes
    Friend Const DB_EDIT As Mode = Mode.demand
End Module
