' Holds the status codes shared by the calculation steps, and the declarations that call into the
' native emaxmfc.dll for signal work. That work covers frequency, DC removal, RMS, phase, FFT,
' power items and current figures. Callers pass their sample buffers and counts straight to these
' native functions.
Imports Emax.belmemex.emax
Namespace Global.Emax
''' <summary>
''' Several names share the value 0: OK, LC_VALID, Complete, Other and None all equal DataValid. A 0
''' status therefore compares equal to each of them and cannot tell them apart, and 16 is not used.
''' </summary>
Public Enum LCStatus
    DataValid = 0
    NotApplicable = 1
    NotCalculated = 2
    NotTested = 3
    ToBeDetermined = 4
    Tripped = 5
    ' The statuses the speed and lookup-table steps set and read (AutoTest, Eccen, formBandAlarms).
    OK = DataValid
    LC_VALID = DataValid
    Bad_No_Speed = 6
    [Set] = 7
    LC_Found = 8
    LC_Not_Found = 9
    LC_SPEED_INVALID = 10
    LC_Master = 11
    Calculated = 12
    Entered = 13
    Edit = 14
    [Default] = 15
    ' A valid speed (the status the calculations set, 0), which the eccentricity window shows and the save stores as a number.
    Complete = DataValid
    Limited = 17
    Absent = 18
    Other = DataValid
    ' The demodulation speed found (AutoTest): the eccentricity and rotor evaluation take it when it is 0.
    None = DataValid

End Enum

Module modCalc

    ''' <summary>
    ''' ByRef As Double passes the address of a single Double, so for native code to walk a buffer
    ''' the argument must be the first element of a contiguous Double array holding at least Count
    ''' values.
    ''' </summary>
    Public Declare Function MeasureFreq Lib "emaxmfc.dll" (ByRef arr As Double, ByRef arr2 As Double, ByVal Count As Integer, ByVal freqHz As Double) As Integer

    Public Declare Function RemoveDC Lib "emaxmfc.dll" (ByRef arr As Double, ByVal cnt As Integer) As Double

    Public Declare Function CalculateRMS Lib "emaxmfc.dll" (ByRef arr As Double, ByVal cnt As Integer) As Double

    Public Declare Function MeasurePhase Lib "emaxmfc.dll" (ByRef arr As Double, ByRef arr2 As Double, ByVal freqHz As Double) As Double

    Public Declare Function CalculateFFT Lib "emaxmfc.dll" (ByRef arr As Double, ByVal cnt As Integer, ByVal Windowf As Short) As Double

    ''' <summary>
    ''' The Boolean result is marshaled by default as a four-byte Win32 BOOL, so any nonzero native
    ''' return reads as True.
    ''' </summary>
    Public Declare Function CalcPowerItems Lib "emaxmfc.dll" (ByRef arr As Double, _
                                   ByRef arr2 As Double, _
                                   ByVal ChartType As Integer, _
                                   ByVal PhaseSeq As Short, _
                                   ByVal PhaseConfig As Short, _
                                   ByVal missingCurrent As Integer, _
                                   ByVal NumSamples As Integer, _
                                   ByVal SampFreq As Single, _
                                   ByVal Windowf As Short, _
                                   ByVal PowerType As Short, _
                                   ByVal TechType As Short _
                                    ) As Boolean

    Public Declare Function CalcCurrentTD Lib "emaxmfc.dll" (ByRef arr As Double, ByRef arr2 As Double, ByVal NumSamples As Integer, ByVal PowerType As Short) As Double

    Public Declare Function CalcCurrentFFT Lib "emaxmfc.dll" (ByRef arr As Double, ByRef arr2 As Double, ByVal NumSamples As Integer, ByVal windowFunction As Short, ByVal samplingFreq As Single, ByVal PowerType As Short) As Boolean
End Module
End Namespace

''' <summary>
''' Declared outside the Global.Emax namespace block, so it belongs to the project's root namespace
''' rather than to Emax.
''' </summary>
Public Enum AmplitudeType
    Line = 0
    DB = 1
End Enum
