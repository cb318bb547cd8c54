' Declares the capture operations a tester backend must provide, one per test kind: power,
' eccentricity, demodulation, rotor evaluation, inrush and DC current analysis, plus DC variants
' and combined auto runs. Each single-test method takes its test data object, the shared common
' data and a message string by reference. Each returns an eCaptureStatus. The auto methods instead
' take a test-definition table and a carrier frequency, and hand back raw sample arrays with their
' sampling frequencies through ByRef parameters.
Imports belmemex.emax.tester
Imports ZenroLin.belmemex.emax
Imports Emax.belmemex.util
Namespace tester
Public Interface IHardwareCapture
    Function CaptureDCCurrentAnalysis(ByRef rotEvalAtd As ActiveTestData.clsRotorEvaluation, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
    Function CaptureEccentricity(ByRef eccenAtd As ActiveTestData.clsEccentricity, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
    Function CapturePower(ByRef powerAtd As ActiveTestData.clsPower, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
    Function CaptureDCPower(ByRef powerAtd As ActiveTestData.clsPower, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
    Function CaptureRotorEval(ByRef rotEvalAtd As ActiveTestData.clsRotorEvaluation, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
    Function CaptureDemod(ByRef demodAtd As ActiveTestData.clsDemodulation, ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
    ''' <summary>
    ''' CalValue is passed by value, so unlike the other arguments it cannot be changed for the
    ''' caller.
    ''' </summary>
    Function CaptureInrush(ByRef inrushAtd As ActiveTestData.clsInRushStartUp, ByRef commonATD As ActiveTestData.clsCommon, CalValue As Single, ByRef message As String) As eCaptureStatus
    Function CaptureDCInrush(ByRef inrushAtd As ActiveTestData.clsInRushStartUp, ByRef commonATD As ActiveTestData.clsCommon, CalValue As Single, ByRef message As String) As eCaptureStatus
    ''' <summary>
    ''' EmaxTestdef is ByVal, but arrays are reference types, so element changes still reach the
    ''' caller. The raw arrays are ByRef, so an implementation can allocate new arrays of any
    ''' length. Rotor evaluation also returns a sample count and a frequency factor.
    ''' </summary>
    Function CaptureAuto(ByVal EmaxTestdef(,) As String, carrierFreq As Integer, ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single,
                         ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single, ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single,
                         ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single, ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                         ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
    ''' <summary>
    ''' Same signature as CaptureAuto, so a caller can switch between the two without changing its
    ''' arguments.
    ''' </summary>
    Function CaptureDCAuto(ByVal EmaxTestdef(,) As String, carrierFreq As Integer, ByRef PowerRawData() As Integer, ByRef PowerSampFreq As Single,
                         ByRef EccenRawData() As Integer, ByRef EccenSampFreq As Single, ByRef DemodRawData() As Integer, ByRef DemodSampFreq As Single,
                         ByRef RotEvalRawData() As Integer, ByRef RotEvalSampFreq As Single, ByRef RotEvalSampNum As Long, ByRef RotEvalSampFreqFact As Single,
                         ByRef commonATD As ActiveTestData.clsCommon, ByRef message As String) As eCaptureStatus
End Interface
End Namespace
