Namespace emax
''' <summary>
''' Starts at 1, so a zero value matches no mode.
''' </summary>
Public Enum Mode
    Data = 1
    Test = 2
    NotSelectedAssetData = 3
    ' The modes the data-acquisition forms and viewers set and test, each its own value.
    Production = 4
    Diagnostic = 5
    ROffline = 6
    OnLine = 7
    [Single] = 8
    DEM = 9
    ' A test taken from the tester on its cable (the calibration is read from the tester): the live test taken on demand.
    Cable = ActiveSelection
    ' The test of the selected asset is the test mode (EmaxDataCapture sets Test for GetCommonActiveData's ActiveSelection branch; inrushForm reads it as 2).
    ActiveSelection = Test
    EVALUATION = 12
    Group = 13
    MODE_INITIALIZED = 14
    MODE_NEUTRAL = 15
    Raw_Data = 16
    Remote = 17
    Report = 18
    ' A stored test shown by the simplified GUI's test history from its chart info (025 TestHistoryController): the report's load.
    ResultsMode = Report
    TestHistory = 20
    ThreeChannel = 21
    analysze = 22
    scm = 23
    ANALYSIS = 24
    AUTO = 25
    AcquiringData = 26
    ' The simplified GUI's AC auto test (AutoTestCapture.RunTest) takes its tests of the selected asset, as the test on demand.
    CaptureAndLoad = ActiveSelection
    Curr = 28
    Demod = 29
    Eccen = 30
    File = 31
    Insight = 32
    Live = 33
    LoadFromFile = 34
    ' The test started by hand is the one taken on demand (the rotor evaluation estimates its speed under this name).
    MANUAL = ActiveSelection
    Modular = 36
    Monitor = 37
    None = 38
    ' A stored test loaded to be shown (the in-rush takes its saved channels and RMS as they are) is the test history's.
    Normal = TestHistory
    OFFLINE = 40
    Online1 = 41
    ' A new capture, calculated as it is taken (Demod.CalcSpectrum computes its spectra), is the live test taken on demand.
    Online2 = ActiveSelection
    Prism = 43
    Relative = 44
    Running = 45
    Screen = 46
    Setup = 47
    ' The simplified GUI's DC auto test (DCAutoTestCapture) takes its tests of the selected asset, as the test on demand.
    Standard = ActiveSelection
    TestResults = 49
    TrendAnalysis = 50
    Undefined = 51
    ViewingData = 52
    Wave = 53
    debug = 54
    ' A test taken on demand is of the asset the main window has selected: one mode under two names.
    demand = ActiveSelection
    ' A live test (DataTechType.IsPSeries judges it by the licence) is the one taken on demand.
    eLive = ActiveSelection
    eOffline = 57
    eReview = 58
    eTest = 59
    sdt = 60
End Enum
End Namespace
