' Adapts a P-series test unit to the ZenroLin.IMCERun contract and provides module helpers for
' three-phase imbalance and megohm rounding. Most configuration properties return fixed values and
' discard anything assigned, so callers always see the same feature set. Hardware operations are
' thin pass-throughs to ModMCERun and ModLowLevel routines, forwarding FilePath and IsPractice and
' sharing ModLowLevel's powered-on unit ID. The UI reference must be supplied through setUiRef
' before Setup runs, or Setup throws. The imbalance methods screen 9999 readings before calling
' calc_imbalance, and SmoothData yields a running median of up to five recent readings.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ZenroLin
Imports System.Reflection
Module ModUtil

    Public Declare Sub Outp Lib "ntport.dll" Alias "Outp" (ByVal PortID As Short, ByVal nByte As Short)
    ''' <summary>
    ''' Waits by looping until wall-clock time passes the target, calling DoEvents each pass so
    ''' window messages are handled meanwhile. Msec is a Short, so the longest wait is 32767 ms.
    ''' Because the end is measured with Date.Now, a system clock change during the wait shortens or
    ''' lengthens it.
    ''' </summary>
    Public Sub pause(ByRef Msec As Short)

        ' setup variables
        Dim PauseTime As Date
        ' The deadline is fixed once before the loop, so time spent in event handlers run by
        ' DoEvents counts toward the wait.
        PauseTime = Date.Now.AddMilliseconds(Msec)
        Do
            ' Queued UI events, including ones that call back into this code, can run here before
            ' pause returns.
            Application.DoEvents()
        Loop While Date.Now < PauseTime
    End Sub

    ''' <summary>
    ''' Returns the percent imbalance as the largest deviation of any phase from the three-phase
    ''' mean, divided by that mean. Example: 10, 11, 12 gives a mean of 11, and V1 and V3 both
    ''' deviate by 1. V1 is kept and the result is 1/11*100, about 9.09, with DataQuality set to 2.
    ''' Because the division uses the signed mean, a negative mean gives a negative percentage.
    ''' </summary>
    Public Function calc_imbalance(ByRef V1 As Single, ByRef V2 As Single, ByRef V3 As Single, ByRef DataQuality As Short) As Double

        'UPGRADE_WARNING: Dim has a new behavior. Click for more: 'ms-help://MS.VSCC.v80/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
        Dim average, impv, dif, pctimp As Single

        DataQuality = 1
        average = (V1 + V2 + V3) / 3
        dif = System.Math.Abs(average - V1)
        impv = V1
        ' The strict comparison means that on a tie the earlier phase stays selected; for the
        ' deviation itself this makes no difference.
        If System.Math.Abs(average - V2) > dif Then
            dif = System.Math.Abs(average - V2)
            impv = V2
        End If
        If System.Math.Abs(average - V3) > dif Then
            dif = System.Math.Abs(average - V3)
            impv = V3
        End If
        ' A zero mean would divide by zero, so the function instead returns 999.9 and sets
        ' DataQuality to 4. Callers such as CalculateResImbal use 9999 for their own failure case,
        ' so a caller can get either value.
        If average <> 0 Then
            pctimp = System.Math.Abs(impv - average) / average * 100
            calc_imbalance = pctimp
            DataQuality = 2
        Else
            DataQuality = 4
            calc_imbalance = 999.9
        End If
    End Function


    ''' <summary>
    ''' Rounds a megohm reading to a precision that depends on its size: tenths below 100, whole
    ''' units from 100 to below 500, tens from 500 to below 1000, and hundreds from 1000 up. CInt
    ''' rounds halves to even, so 1250 becomes 12.5, then 12, then 1200. In practice mode the value
    ''' is only floored with Int, so 45.67 gives 45 and -1.5 gives -2.
    ''' </summary>
    Public Function MegRoundOff(ByRef megRext As Single, Optional ByRef IsPractice As Boolean = False) As Double

        MegRoundOff = megRext

        If IsPractice Then
            MegRoundOff = Int(megRext)
            Exit Function
        End If

        ' The bands are separate Ifs, not ElseIf, so a value rounded up past a boundary is checked
        ' again by the next band. Example: 999.6 becomes 1000 in the tens band and then stays 1000
        ' in the hundreds band. Each boundary is a multiple of the next band's step, so a second
        ' pass leaves it unchanged. Negative inputs always fall into the tenths band.
        If MegRoundOff < 100 Then
            MegRoundOff = MegRoundOff * 10
            MegRoundOff = CInt(MegRoundOff)
            MegRoundOff = MegRoundOff / 10
        End If
        If MegRoundOff >= 100 And MegRoundOff < 500 Then
            MegRoundOff = CInt(MegRoundOff)
        End If
        If MegRoundOff >= 500 And MegRoundOff < 1000 Then
            MegRoundOff = MegRoundOff / 10
            MegRoundOff = CInt(MegRoundOff)
            MegRoundOff = MegRoundOff * 10
        End If
        If MegRoundOff >= 1000 Then
            MegRoundOff = MegRoundOff / 100
            MegRoundOff = CInt(MegRoundOff)
            MegRoundOff = MegRoundOff * 100
        End If

    End Function

End Module
''' <summary>
''' Every member satisfies IMCERun. Flags and counts are constants, setters keep nothing, and
''' logging, backlight and power-up members return fixed codes without doing anything. Real work is
''' forwarded to module routines, which hold the shared state.
''' </summary>
Public Class PSeriesMCERunImpl
    Implements ZenroLin.IMCERun
#Region "fields"

    ''' <summary>
    ''' Late-bound UI object, allowed by Option Strict Off, that Setup calls getcomponentref on. It
    ''' stays Nothing until setUiRef is called.
    ''' </summary>
    Dim uiReference As Object
    Dim BatteryStatus As Object


#End Region

#Region "properties"

    Sub setUiRef(ByRef UI As Object) Implements ZenroLin.IMCERun.setUiRef
        Me.uiReference = UI
    End Sub

    ''' <summary>
    ''' Dispatches by name, and only the exact string "Setup" does anything. Under the default
    ''' binary comparison the match is case-sensitive, and any other name returns silently.
    ''' </summary>
    Sub methodinterface(ByVal interfaceName As String, ByVal o As Object) Implements ZenroLin.IMCERun.methodinterface
        Select Case interfaceName
            Case "Setup"
                Setup()
        End Select
    End Sub

#End Region

#Region "Methods"

    ReadOnly Property LeadCheckOff() As Boolean Implements ZenroLin.IMCERun.LeadCheckOff
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The getter always returns 0 and the setter keeps nothing, so reading the value back never
    ''' reflects what a caller assigned. The same holds for the other read/write properties in this
    ''' class.
    ''' </summary>
    Property MinimumLeadCheckImpedance() As Single Implements ZenroLin.IMCERun.MinimumLeadCheckImpedance
        Get
            Return 0
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    ''' <summary>
    ''' The value 2 is fixed and cannot be changed through the setter.
    ''' </summary>
    Property MaximumLeadCheckImpedance() As Single Implements ZenroLin.IMCERun.MaximumLeadCheckImpedance
        Get
            Return 2
        End Get
        Set(ByVal value As Single)

        End Set
    End Property

    Property ShowVoltageStatusForm() As Boolean Implements IMCERun.ShowVoltageStatusForm
        Get
            Return False
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ''' <summary>
    ''' All test-loop features report off and their loop counts are 0, so callers that honor these
    ''' flags run no repeated MCE, capacitance or RTG loops.
    ''' </summary>
    ReadOnly Property MceTestLoopOn() As Boolean Implements ZenroLin.IMCERun.MceTestLoopOn
        Get
            Return False
        End Get

    End Property

    ReadOnly Property MceTestLoopSaveOn() As Boolean Implements ZenroLin.IMCERun.MceTestLoopSaveOn
        Get
            Return False
        End Get
    End Property

    ReadOnly Property NumberOfMceTestLoops() As Integer Implements ZenroLin.IMCERun.NumberOfMceTestLoops
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property MceCapTestLoopOn() As Boolean Implements ZenroLin.IMCERun.MceCapTestLoopOn
        Get
            Return False
        End Get
    End Property

    ReadOnly Property NumberOfCapTestLoops() As Integer Implements ZenroLin.IMCERun.NumberOfCapTestLoops
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Magnetic discharge reports off through both the writable and the _R read-only forms, and its
    ''' time is 0.
    ''' </summary>
    Property MagneticDischargeOn() As Boolean Implements ZenroLin.IMCERun.MagneticDischargeOn
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property

    ReadOnly Property MagneticDischargeOn_R() As Boolean Implements ZenroLin.IMCERun.MagneticDischargeOn_R
        Get
            Return False
        End Get
    End Property

    ReadOnly Property MagneticDischargeTime_R() As Integer Implements ZenroLin.IMCERun.MagneticDischargeTime_R
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property RtgTestLoopOn() As Boolean Implements ZenroLin.IMCERun.RtgTestLoopOn
        Get
            Return False
        End Get
    End Property


    ReadOnly Property PITestLoopSaveOn() As Boolean Implements ZenroLin.IMCERun.PITestLoopSaveOn
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Throws if setUiRef has not supplied a UI. Every failure, including that one, reaches the
    ''' caller as a plain Exception whose message is a fixed prefix followed by the original
    ''' message.
    ''' </summary>
    Sub Setup() Implements ZenroLin.IMCERun.Setup
        Try
            If uiReference IsNot Nothing Then
                Dim k = uiReference.getcomponentref("MCIRun")
            Else
                Throw New Exception("UI was null when attempting to setup MCIRunM")
            End If
        Catch ex As Exception
            Throw New Exception("Error when loading properties from Setup in MCERun: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads in the Hardware configuration from the mcecfg.xml file
    ''' </summary>
    Private Function GetHardwareDataset() As DataSet
        Dim ds As New DataSet
        ' The directory is taken from the executing assembly's CodeBase, and the file is expected
        ' in a Req subfolder beneath it. ReadXml throws if the file cannot be opened or parsed.
        Dim AssemblyLocation = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)

        ds.ReadXml(IO.Path.Combine(AssemblyLocation, "Req", "mcecfg.xml"))
        Return ds
    End Function

    ReadOnly Property UseDataSmoothing() As Boolean Implements IMCERun.UseDataSmoothing
        Get
            Return False
        End Get
    End Property

    ReadOnly Property UsePolynomialCurveFit() As Boolean Implements IMCERun.UsePolynomialCurveFit
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Continuous reading is always reported as on, whatever value is assigned.
    ''' </summary>
    Property UseContinuousRead() As Boolean Implements IMCERun.UseContinuousRead
        Get
            Return True
        End Get
        Set(value As Boolean)

        End Set
    End Property

    ReadOnly Property PSeriesUnitID() As Short Implements IMCERun.PSeriesUnitID
        Get
            ' The value comes from ModLowLevel, which is module-level and shared by every
            ' instance. It therefore tracks whatever the module last recorded, not anything held
            ' by this object.
            Return ModLowLevel.PoweredOnUnitID

        End Get
    End Property

    ReadOnly Property PrePITestDischarge() As Boolean Implements IMCERun.PrePITestDischarge
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Only the step-voltage test reports a pre-test discharge, and the de-energized voltage check
    ''' before tests reports on. PI pre-discharge and pre-discharge de-energize report off.
    ''' </summary>
    ReadOnly Property PreStepVoltageTestDischarge() As Boolean Implements IMCERun.PreStepVoltageTestDischarge
        Get
            Return True
        End Get
    End Property

    ReadOnly Property UseDeEnergizedVoltageCheckForPreTest() As Boolean Implements IMCERun.UseDeEnergizedVoltageCheckForPreTest
        Get
            Return True
        End Get
    End Property

    ReadOnly Property RtgInducedVoltageCheckOn() As Boolean Implements IMCERun.RtgInducedVoltageCheckOn
        Get
            Return False
        End Get
    End Property

    ReadOnly Property PreDischargeDeEnergizeOn() As Boolean Implements IMCERun.PreDischargeDeEnergizeOn
        Get
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Write-only; the assigned value is discarded, so it cannot affect any later behavior.
    ''' </summary>
    WriteOnly Property DeEnergizeOverrideOn() As Boolean Implements IMCERun.DeEnergizeOverrideOn
        Set(ByVal value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' Returns the median of a window of readings from row 0 of TestResults, ending at column
    ''' TestsCompleted. The array must therefore have at least TestsCompleted+1 columns in that row.
    ''' Before five tests the window is columns 0 through TestsCompleted; after that it is the last
    ''' five.
    ''' </summary>
    Public Function SmoothData(ByVal TestsCompleted As Integer, ByVal TestResults As Single(,)) As Single Implements IMCERun.SmoothData

        Try
            ' Local Variables
            Dim LastIndex As Integer
            Dim TestSize As Integer
            Dim Counter As Integer
            Dim Index As Short
            Dim MedianPosition As Integer
            Dim FilterArray() As Single
            Dim Median As Single
            ' Filters and determines the median value based on a running
            ' group of up to 5 previous numbers.

            ' Check which test is currently being filtered, assign
            ' operations accordingly.
            If TestsCompleted < 5 Then
                ' Fewer than five completed tests means the window starts at column 0 and holds
                ' TestsCompleted+1 values; TestsCompleted of 4 gives exactly 5.
                LastIndex = TestsCompleted + 1
                TestSize = LastIndex
            Else
                LastIndex = 5
                TestSize = LastIndex
            End If
            ReDim FilterArray(LastIndex - 1)

            If TestsCompleted < 5 Then
                Counter = 0
            Else
                ' Example: TestsCompleted 6 gives Counter 2, so columns 2 through 6 are filtered.
                Counter = TestsCompleted - 5 + 1
            End If

            For Index = 0 To LastIndex - 1
                FilterArray(Index) = TestResults(0, Counter + Index)
            Next Index

            ' Sorting works on the copy in FilterArray, so TestResults keeps its order.
            Array.Sort(FilterArray)

            ' Int floors the half size, so sizes 3 and 5 give positions 1 and 2. Size 2 gives 1,
            ' and the two middle values at positions 0 and 1 are averaged. Example: readings 4 and
            ' 6 give 5.
            MedianPosition = Int(TestSize / 2)

            If TestSize Mod 2 = 0 Then
                Median = (FilterArray(MedianPosition - 1) + FilterArray(MedianPosition)) / 2
            Else
                Median = FilterArray(MedianPosition)
            End If

            SmoothData = Median
        Catch ex As Exception
            ' On any error, such as too few columns, the message is shown and the function returns
            ' 0, the default Single. TestsCompleted of -1 reaches here: the array is empty and
            ' reading position -1 throws.
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Reports success without contacting hardware; none of the asset parameters is consulted.
    ''' </summary>
    Public Function StartTest(ByVal assemblyLocation As String, ByVal logName As String, ByVal TestName As String, Optional ByVal assetName As String = "", Optional ByVal assetLocation As String = "", Optional ByVal AssetUUID As String = "", Optional ByVal assetOrgSite As String = "") As Boolean Implements ZenroLin.IMCERun.StartTest
        Try

            StartTest = True

        Catch ex As Exception

            Debug.DisplayError(ex, "")
            MessageBox.Show(belmemex.util.MultiLang.Translate("New Start Test Function FAILED!"), belmemex.util.MultiLang.Translate("Modular Hardware"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            StartTest = False
        End Try
    End Function

    Public Function FinishTest() As Boolean Implements ZenroLin.IMCERun.FinishTest
        Try
            FinishTest = True
        Catch ex As Exception

            Debug.DisplayError(ex, "")
            MessageBox.Show(belmemex.util.MultiLang.Translate("Finish Test Function FAILED!"), belmemex.util.MultiLang.Translate("Emax Hardware"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            FinishTest = False

        End Try
    End Function

    ' verson 2 with the time argument going out
    Public Function FinishTest(ByVal gmtTestTime As String, ByVal testCompleted As Boolean) As Boolean Implements ZenroLin.IMCERun.FinishTest
        Return FinishTest()
    End Function

    ''' <summary>
    ''' Always reports False without reading any battery state.
    ''' </summary>
    Public Function UpdateBatteryStatus(Optional ByRef IsPractice As Boolean = False) As Boolean Implements ZenroLin.IMCERun.UpdateBatteryStatus

        Return False

    End Function

#End Region

#Region "Reflection Methods"

    ''' <summary>
    ''' The backlight and power-up/power-down members below all return 0 without acting on FilePath
    ''' or IsPractice.
    ''' </summary>
    Function TurnOnPowerOnBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnPowerOnBacklight

        Return 0

    End Function

    Public Function TurnOnReadyForTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnReadyForTestingBacklight

        Return 0

    End Function

    Public Function TurnOnEmaxTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnEmaxTestingBacklight

        Return 0

    End Function


    Public Function TurnOnMceTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnMceTestingBacklight

        Return 0

    End Function

    Function MCEPowerUp(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerUp

        MCEPowerUp = 0

    End Function

    Function MCEPowerDown(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerDown

        MCEPowerDown = 0

    End Function

    ''' <summary>
    ''' CommPort and UnitID are forwarded ByRef, so any change the module routine makes shows up in
    ''' the caller's variables.
    ''' </summary>
    Function MCEPowerOn(ByRef CommPort As Short, ByRef UnitID As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerOn
        Return ModLowLevel.ModMCEPowerOn(CommPort, UnitID, FilePath, IsPractice)

    End Function

    ''' <summary>
    ''' Powering off and CloseCommport both run the same ModCloseCommPort call.
    ''' </summary>
    Function MCEPowerOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerOff
        Return ModMCERun.ModCloseCommPort(IsPractice)

    End Function

    Function CloseCommport(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CloseCommport
        Return ModMCERun.ModCloseCommPort(IsPractice)

    End Function

    ''' <summary>
    ''' zChipID is passed ByRef, so a value the routine writes reaches the caller.
    ''' </summary>
    Function UnitIDCheck(ByRef zChipID As Long, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.UnitIDCheck
        ' displays the firmware version of the connected MEC
        ' useful for ensuring we have the proper version for testing

        Return ModLowLevel.ModUnitIDCheck(zChipID, IsPractice)

    End Function

    ''' <summary>
    ''' Only FilePath and IsPractice are forwarded; leavePowerOn is not passed on, so its value does
    ''' not change the call.
    ''' </summary>
    Function CloseHVCommport(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False, Optional leavePowerOn As Boolean = True) As Short Implements ZenroLin.IMCERun.CloseHVCommport
        Return ModMCERun.ModCloseHVCommport(FilePath, IsPractice)

    End Function

    Function OpenHVCommport(ByRef CommPort As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.OpenHVCommport

        ' The fourth argument is always 3; callers of this method cannot change it.
        Return ModMCERun.ModOpenHVCommPort(CommPort, FilePath, IsPractice, 3)

    End Function

    Function SetFunction(ByRef Code As String, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetFunction

        Return ModMCERun.ModSetFunction(Code, FilePath, IsPractice)

    End Function

    Function SetUISONonRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetUISONonRamping
        Return ModMCERun.ModSetUISONonRamping(Voltage, FilePath, IsPractice)
    End Function

    Function SetHVPowerSupplyOn(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetHVPowerSupplyOn
        Return ModMCERun.ModSetHVPowerSupplyOn(FilePath, IsPractice)

    End Function

    Function ReadCurrent(ByRef DataQuality As Short, ByRef RawDataCur As Single, ByRef RawDataRes As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadCurrent
        ' The module routine takes FilePath first, so arguments are reordered here; keep this
        ' order if either signature changes.
        Return ModMCERun.ModReadCurrent(FilePath, DataQuality, RawDataCur, RawDataRes, IsPractice)

    End Function

    Function DeEnergizedCheck(ByRef CommPort As Short, ByRef FilePath As String, ByRef maxDischargeTime As Short, ByRef DisChargeMode As Short, Optional ByRef MLocName As String = "De-Energized Motor Check", Optional ByRef IsPractice As Boolean = False, Optional ByRef CloseOpenAISPort As Boolean = True) As Short Implements ZenroLin.IMCERun.DeEnergizedCheck

        Return ModMCERun.ModDeEnergizedCheck(CommPort, FilePath, maxDischargeTime, DisChargeMode, MLocName, IsPractice, CloseOpenAISPort)

    End Function

    Function SetHVPowerSupplyOff(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetHVPowerSupplyOff

        Return ModMCERun.ModSetHVPowerSupplyOff(FilePath, IsPractice)

    End Function

    Function SetNewStepUISO(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetNewStepUISO

        Return ModMCERun.ModSetNewStepUISO(Voltage, FilePath, IsPractice)

    End Function

    Function ReadResistance(ByRef DataQuality As Short, ByRef RawData As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadResistance
        Return ModMCERun.ModReadResistance(FilePath, DataQuality, RawData, IsPractice)

    End Function

    Public Function ReadResistancePlus(ByRef DataQuality As Short, ByRef RawData As Single, ByRef OutputVoltage As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements IMCERun.ReadResistancePlus
        ' No output voltage is measured on this path, so -9999 is written before the ordinary
        ' resistance read.
        OutputVoltage = -9999
        Return ModMCERun.ModReadResistance(FilePath, DataQuality, RawData, IsPractice)
    End Function

    ''' <summary>
    ''' The logging members return -1 and write nothing, whatever tag, data or values they receive.
    ''' </summary>
    Function LogData(ByRef Tag As String, ByRef Data As String) As Short Implements ZenroLin.IMCERun.LogData

        Return -1
    End Function

    Function LogResistance(ByRef Resistance As Single, ByRef AverageResistance As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogResistance

        Return -1
    End Function

    Function LogPI(ByRef RawDataPI As Single, ByRef PolynomialPI As Single, ByRef MovingAveragePI As Single, ByRef PIndex As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogPI

        Return -1
    End Function

    Function LogDA(ByRef RawDataDA As Single, ByRef PolynomialDA As Single, ByRef MovingAverageDA As Single, ByRef DA As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogDA

        Return -1
    End Function

    Function SetUISOWithRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetUISOWithRamping
        Return ModMCERun.ModSetUISOWithRamping(Voltage, FilePath, IsPractice)

    End Function

    Function HVPowerToleranceCheck(ByRef commandedVoltage As Short, ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.HVPowerToleranceCheck

        Return ModMCERun.ModHVPowerToleranceCheck(commandedVoltage, DataQuality, FilePath, IsPractice)

    End Function

    Function LeadCheck(ByRef CalValue() As Single, ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False, Optional ByVal CaptureMode As eLeadCheckMode = eLeadCheckMode.Resistance) As Short Implements ZenroLin.IMCERun.LeadCheck

        ' CaptureMode is not forwarded, so lead checks run the same way for every mode.
        Return ModLowLevel.ModLeadCheck(CalValue, Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice)

    End Function

    Function CaptureResPhToPh(ByRef CalValue() As Single, ByVal ResistanceMode As Short, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureResPhToPh

        ' ResistanceMode is not forwarded to the module routine; PhToPh and the scale values pass
        ' through ByRef.
        Return ModLowLevel.ModCaptureResPhToPh(CalValue, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)

    End Function

    Function CaptureIndPhToPh(ByRef CalValue() As Single, ByRef ResisVal As Single, ByRef PhToPh As Short, ByRef TestFreq As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureIndPhToPh

        ' The routine receives Nothing as its final argument.
        Return ModLowLevel.ModCaptureIndPhToPh(CalValue, ResisVal, PhToPh, TestFreq, TestValue, DataQuality, FilePath, MessageText, IsPractice, Nothing)

    End Function

    Function ComboBoxGreenOn(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxGreenOn

        Return ModLowLevel.ModComboBoxGreenOn(IsPractice)

    End Function

    Function ComboBoxGreenOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxGreenOff

        Return ModLowLevel.ModComboBoxGreenOff(IsPractice)

    End Function

    Function ComboBoxRedOn(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxRedOn

        Return ModLowLevel.ModComboBoxRedOn(IsPractice)

    End Function

    Function ComboBoxRedOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxRedOff

        Return ModLowLevel.ModComboBoxRedOff(IsPractice)

    End Function

    Function CaptureCapToGND(ByRef CalValue() As Single, ByRef LeadNum As Short, ByRef CapValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureCapToGND

        ' The routine receives Nothing as its final argument, as in CaptureIndPhToPh.
        Return ModLowLevel.ModCaptureCapToGND(CalValue, LeadNum, CapValue, DataQuality, FilePath, MessageText, IsPractice, Nothing)

    End Function

    ''' <summary>
    ''' A reading of exactly 9999 in any phase counts as a failure, setting IndImb to 9999 and
    ''' DataQuality to 4. Otherwise calc_imbalance supplies the value, narrowed from Double to
    ''' Single, and DataQuality: 2, or 4 with 999.9 for a zero mean. Example: 10, 11, 12 gives about
    ''' 9.09. The return value is 1 in every case, so callers must check DataQuality.
    ''' </summary>
    Function CalculateIndImbal(ByRef IndPH12 As Single, ByRef IndPH13 As Single, ByRef IndPH23 As Single, ByRef IndImb As Single, ByRef DataQuality As Short) As Short Implements ZenroLin.IMCERun.CalculateIndImbal
        If IsNothing(IndPH12) Or IsNothing(IndPH13) Or IsNothing(IndPH23) Then
            IndImb = 9999.0 : DataQuality = 4
        ElseIf IndPH12 = 9999 Or IndPH13 = 9999 Or IndPH23 = 9999 Then
            IndImb = 9999.0 : DataQuality = 4
        ElseIf IsNothing(IndPH12) Or IsNothing(IndPH13) Or IsNothing(IndPH23) Then
            IndImb = 9999.0 : DataQuality = 4
        Else
            IndImb = calc_imbalance(IndPH12, IndPH13, IndPH23, DataQuality)
        End If
        Return 1

    End Function

    ''' <summary>
    ''' Same screening and result rules as CalculateIndImbal, applied to the three resistance
    ''' readings.
    ''' </summary>
    Function CalculateResImbal(ByRef ResPH12 As Single, ByRef ResPH13 As Single, ByRef ResPH23 As Single, ByRef ResImb As Single, ByRef DataQuality As Short) As Short Implements ZenroLin.IMCERun.CalculateResImbal
        If IsNothing(ResPH12) Or IsNothing(ResPH13) Or IsNothing(ResPH23) Then
            ResImb = 9999.0 : DataQuality = 4
        ElseIf ResPH12 = 9999 Or ResPH13 = 9999 Or ResPH23 = 9999 Then
            ResImb = 9999.0 : DataQuality = 4
        ElseIf IsNothing(ResPH12) Or IsNothing(ResPH13) Or IsNothing(ResPH23) Then
            ResImb = 9999.0 : DataQuality = 4
        Else
            ResImb = calc_imbalance(ResPH12, ResPH13, ResPH23, DataQuality)
        End If
        Return 1
    End Function

    Function SupplyShort(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SupplyShort

        Return ModLowLevel.ModSupplyShort(FilePath, IsPractice)

    End Function

    ''' <summary>
    ''' The post-test and pre-test hooks return at once and do nothing.
    ''' </summary>
    Public Sub RunPostTestLogic() Implements IMCERun.RunPostTestLogic
        Return
    End Sub

    Public Sub RunPreTestLogic() Implements IMCERun.RunPreTestLogic
        Return
    End Sub

    Function ModSetupCheckBar(ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ModSetupCheckBar
        Return ModLowLevel.ModSetupCheckBar(DataQuality, FilePath, IsPractice)

    End Function

    ''' <summary>
    ''' Reports through Debug.Danger and returns -1 without setting TestValue, DataQuality or
    ''' MessageText.
    ''' </summary>
    Function ContinuityCheck(LeadNum As Short, TestLimit As Single, ByRef TestValue As ValueType, ByRef DataQuality As ValueType, FilePath As String, ByRef MessageText As String, IsPractice As Boolean) As Short Implements IMCERun.ContinuityCheck
        Debug.Danger("Accessing something in PreMseries code that shouldnt be accessed: ContinuityCheck")
        Return -1
    End Function

    ''' <summary>
    ''' Like ContinuityCheck, returns -1 after reporting and leaves every ByRef output as the caller
    ''' passed it.
    ''' </summary>
    Public Function CaptureBarToBarResPhToPh(ResistanceMode As Short, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements IMCERun.CaptureBarToBarResPhToPh
        Debug.Danger("Accessing something in PreMseries code that shouldnt be accessed: CaptureBarToBarResPhToPh")
        Return -1
    End Function
#End Region

End Class
