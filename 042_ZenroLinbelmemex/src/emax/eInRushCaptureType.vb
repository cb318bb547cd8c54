Namespace emax
''' <summary>
''' SingleChannel is 0, so it is the default.
''' </summary>
Public Enum eInRushCaptureType
    SingleChannel
    AllChannels
    ' Other names the capture code uses: the six-channel capture (the test selection's VInRush, calculated as ENHANCED,
    ' stored as 6: saved as mcm) is AllChannels; the single-channel current capture
    ' (stored as 1: the test selection's IInRush, calculated as OVERSAMPLING, saved as point; a loaded capture of the
    ' currents alone, C1C2C3, and the simplified GUI's plain in-rush window, Iabc) is SingleChannel.
    SixChannel = AllChannels
    SixChannelInRush = AllChannels
    SixChannelWaveform = AllChannels
    ThreeChannel = 2
    ENHANCED = AllChannels
    FileLoadRaw = 4
    FileLoadRms = 5
    Gate = 6
    IInRush = SingleChannel
    Iabc = SingleChannel
    Locked_Rotor = 9
    Normal = 10
    OVERSAMPLING = SingleChannel
    PostCapturedLongDuration = 12
    RAW = 13
    RMS = 14
    RMSData = 15
    RawData = 16
    ReadFromSensor = 17
    Resistive = 18
    Running = 19
    SetupOnSensor = 20
    StartUp = 21
    UserSelected = 22
    VInRush = AllChannels
    mcm = AllChannels
    point = SingleChannel
End Enum
End Namespace
