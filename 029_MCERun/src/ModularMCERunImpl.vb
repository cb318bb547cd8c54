' Adapts the IMCERun interface to a late-bound component that the UI hands out under the name
' "MCIRunM", stored in _mciRunM. Setup must run first: it fetches that component, loads
' Req\mcecfg.xml from the executing assembly's folder, and replaces pdo with the UI's "pdl"
' component. Until then _mciRunM is Nothing, and every member that forwards to it fails. Most
' hardware calls forward their arguments, keep the component's result, and then call
' UpdateBatteryStatus before returning. SmoothData, the imbalance calculations and
' FormatValueForResolution do their own arithmetic rather than only forwarding.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Diagnostics.Debug
Imports System.Timers

Public Class ModularMCERunImpl
    Implements ZenroLin.IMCERun


    Protected report As Object
    Protected assemblyLocation As String
    ''' <summary>
    ''' Data object used by FormatValueForResolution for its resolution table. It is set by
    ''' setpdoRef and then overwritten by Setup with the UI's "pdl" component.
    ''' </summary>
    Protected pdo As Object
    ''' <summary>
    ''' Must be set through setUiRef before Setup. GetMCIReference does nothing without it, and
    ''' Setup throws.
    ''' </summary>
    Protected ui As Object


    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            report = value
        End Set
    End Property

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        ' ByRef only lets this method reassign the caller's variable, which it never does. The
        ' field just takes the same object reference, and Setup later replaces it.
        Me.pdo = pdo
    End Sub

    Public Sub setUiRef(ByRef UI As Object) Implements ZenroLin.IMCERun.setUiRef
        Me.ui = UI
    End Sub

    ''' <summary>
    ''' Filled only by GetMCIReference. Calls on it are resolved at run time, so a missing member or
    ''' a Nothing reference surfaces as an exception at the call site, not at compile time.
    ''' </summary>
    Private _mciRunM As Object = Nothing
    Private _batteryMonitor As Object

    ' retrieve a reference to the MCIRunM instance held by the UI
    Private Sub GetMCIReference()
        ' "Is" and "=" share precedence and are evaluated left to right, so this reads (ui Is
        ' Nothing) = False, meaning ui is set. When ui is Nothing, _mciRunM keeps its previous
        ' value.
        If ui Is Nothing = False Then
            _mciRunM = ui.getcomponentref("MCIRunM")
        End If
    End Sub

    ' we won't get any calls for methodinterface since we are a new version
    ' MCERun (as opposed to an inheriting class). the current version returns
    ' old non-MCI functionality to it's inheriting classes. In this 'newer,
    ' shiney' release of MCERun we expect the calling app (MCEUI) to hand application
    ' level settings TO Modular MCIRunM object and then call this interface to get
    ' a MCIRunM component instance configured correctly
    Public Sub methodinterface(ByVal interfaceName As String, ByVal o As Object) Implements ZenroLin.IMCERun.methodinterface
        ' Matching ignores case, so "Setup" and "SETUP" both run Setup. Any other name, and the o
        ' argument, are ignored without error. A Nothing interfaceName throws on ToLower.
        Select Case interfaceName.ToLower
            Case "setup"
                Setup()
        End Select
    End Sub

    ' this logic copy/pasted from MCERunImpl.vb
    ' Hopefully we won't need to do this each time MCIRunM gets called from this shim
    ' But I am concerned that MCIRunM may loose it setup on PowerCycle
    Public Sub Setup() Implements ZenroLin.IMCERun.Setup
        ' Every failure in this block, including the deliberate throw for a null UI, is rethrown
        ' as a new Exception whose message is prefixed with the Setup context. Only the original
        ' message is carried over, not the original exception object.
        Try
            If ui Is Nothing = False Then
                GetMCIReference()

                ' The config path comes from the running assembly's folder, not from the
                ' assemblyLocation field. An assembly in folder D therefore loads
                ' D\Req\mcecfg.xml.
                Dim rootPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
                Dim configFile = System.IO.Path.Combine(rootPath, "Req", "mcecfg.xml")

                ' If the UI returned Nothing for "MCIRunM", this call fails and is reported
                ' through the Catch below.
                _mciRunM.LoadConfigurationFile(configFile)

                ' Runs only after the configuration loaded. If loading throws, pdo keeps whatever
                ' setpdoRef gave it.
                pdo = ui.getcomponentref("pdl")
            Else
                Throw New Exception("UI was null when attempting to setup MCIRunM")
            End If
        Catch ex As Exception
            Throw New Exception("Error when loading properties from Setup in MCERun: " & ex.Message)
        End Try
    End Sub

    Public Sub RunPostTestLogic() Implements ZenroLin.IMCERun.RunPostTestLogic
        ' The only post-test work is a battery refresh. RunPreTestLogic below does nothing.
        _mciRunM.UpdateBatteryStatus()
    End Sub

    Public Sub RunPreTestLogic() Implements ZenroLin.IMCERun.RunPreTestLogic
    End Sub

    ''' <summary>
    ''' Returns the median of up to the five most recent readings in row 0 of TestResults, treating
    ''' TestsCompleted as the column index of the latest reading. With TestsCompleted = 7 the window
    ''' is columns 3 to 7. With TestsCompleted = 2 it is columns 0 to 2. The caller's array is not
    ''' reordered, because sorting happens on a copy.
    ''' </summary>
    Public Function SmoothData(ByVal TestsCompleted As Integer, ByVal TestResults(,) As Single) As Single _
        Implements ZenroLin.IMCERun.SmoothData
        Dim MedianPos As Integer
        Dim TempArray() As Single
        Dim shortcount As Short
        Dim SampleSize As Integer
        Dim DataStartPosition As Integer

        Try
            'First, we need to determine how many samples we have
            If TestsCompleted < 5 Then
                ' Before five readings exist, all of columns 0 through TestsCompleted are used, so
                ' TestsCompleted = 1 gives 2 samples.
                SampleSize = TestsCompleted + 1
            Else
                SampleSize = 5
            End If

            ReDim TempArray(0 To SampleSize - 1)

            'Now, we need to figure out where we start copying
            If TestsCompleted < 5 Then
                DataStartPosition = 0
            Else
                ' Keeps the window at the last five columns. For example, TestsCompleted = 9
                ' starts at (9 - 5) + 1 = 5 and covers columns 5 to 9.
                DataStartPosition = (TestsCompleted - 5) + 1
            End If

            'Now we need to populate the temp data array with the measurements to be sorted
            For shortcount = 0 To SampleSize - 1
                ' Only row 0 is read. A column past the array's upper bound throws and is handled
                ' by the Catch.
                TempArray(shortcount) = TestResults(0, DataStartPosition + shortcount)
            Next shortcount

            'Now, we need to call the sort function to sort the Bin data
            Array.Sort(TempArray)

            'Now we actually pick out the appropriate entry
            MedianPos = CInt(Int(SampleSize / 2))

            ' An even count can only occur before five readings exist. With 4 samples the result
            ' is the mean of sorted positions 1 and 2, and with 2 samples the mean of positions 0
            ' and 1.
            If SampleSize Mod 2 = 0 Then
                SmoothData = (TempArray(MedianPos - 1) + TempArray(MedianPos)) / 2
            Else
                SmoothData = TempArray(MedianPos)
            End If
        Catch ex As Exception
            ' The function value is never assigned on this path, so an error returns 0 after the
            ' message box. For example, a negative TestsCompleted of -1 yields an empty array and
            ' fails on index -1.
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The assemblyLocation parameter shadows the field of the same name, so the log folder always
    ''' comes from the caller's argument. Any failure shows a translated error box and returns False
    ''' instead of throwing.
    ''' </summary>
    Public Function StartTest(ByVal assemblyLocation As String, ByVal logName As String, ByVal TestName As String,
                         Optional assetName As String = "", Optional assetLocation As String = "", Optional ByVal AssetUUID As String = "",
                         Optional ByVal assetOrgSite As String = "") As Boolean Implements ZenroLin.IMCERun.StartTest
        Try
            ' The battery refresh happens before the Nothing check, so calling this before Setup
            ' fails here and returns False.
            _mciRunM.updatebatterystatus()  '5/13/2014

            If TestName Is Nothing Then
                ' Only Nothing is replaced; an empty string is kept as it is.
                TestName = "MCE Auto"
            End If

            ' Switched on before StartLogging is called, so it is already set when logging begins.
            _mciRunM.TestLogOn = True
            '02212014 start
            Dim limitcount As Integer = 2000
            ' Passes the log folder and a limit of 2000 to FilesControl.limitFolder before a new
            ' log starts. The folder is built with DirectorySeparatorChar here and with
            ' Path.Combine on the next lines. Both give the same path unless assemblyLocation
            ' already ends in a separator.
            belmemex.util.FilesControl.limitFolder(assemblyLocation & System.IO.Path.DirectorySeparatorChar & "log", limitcount)
            '02212014 end

            Dim logdir As String = System.IO.Path.Combine(assemblyLocation, "log")
            ' The Boolean result of StartLogging is the result of the whole method.
            Return _mciRunM.StartLogging(logdir, logName, assetName, assetLocation, AssetUUID, assetOrgSite) '3/17/2014 3174

        Catch ex As Exception
            Debug.DisplayError(ex)
            'general error trap
            MessageBox.Show(belmemex.util.MultiLang.Translate("New Start Test Function FAILED!"), belmemex.util.MultiLang.Translate("Modular Hardware"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Counterpart to StartTest that ends the component's logging. Battery and backlight work come
    ''' first, so the backlight state is updated even when FinishLogging then fails.
    ''' </summary>
    Public Function FinishTest() As Boolean Implements ZenroLin.IMCERun.FinishTest
        Try
            _mciRunM.updatebatterystatus()  '5/13/2014
            ' The inner Try keeps a backlight failure from skipping FinishLogging. Only a failure
            ' of the battery refresh or of FinishLogging reaches the outer handler and returns
            ' False.
            Try
                Call _mciRunM.TurnOnReadyForTestingBacklight("", False)
            Catch ex As Exception
                Debug.DisplayError(ex, "Failed to turn on the 'ready for testing' backlight")
                ' swallow this. we had non-fatal condition that we don't want affecting the shutdown logic
            End Try

            Return _mciRunM.FinishLogging()

        Catch ex As Exception
            'general error trap
            MessageBox.Show(belmemex.util.MultiLang.Translate("Finish Test Function FAILED!"), belmemex.util.MultiLang.Translate("Emax Hardware"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    Public Function FinishTest(gmtTestTime As String, testCompleted As Boolean) As Boolean Implements ZenroLin.IMCERun.FinishTest
        ' gmtTestTime and testCompleted are ignored. Both overloads behave identically.
        Return FinishTest()
    End Function

    ' consider these pass-throughs instead 
    Public ReadOnly Property UseDataSmoothing As Boolean Implements ZenroLin.IMCERun.UseDataSmoothing
        Get
            ' Each of these properties reads or writes the component live on every access; nothing
            ' is cached here. All of them throw if Setup has not provided _mciRunM.
            Return _mciRunM.UseDataSmoothing
        End Get
    End Property

    Public ReadOnly Property UsePolynomialCurveFit As Boolean Implements ZenroLin.IMCERun.UsePolynomialCurveFit
        Get
            Return _mciRunM.UsePolynomialCurveFit
        End Get
    End Property

    Public Property UseContinuousRead As Boolean Implements ZenroLin.IMCERun.UseContinuousRead
        Get
            Return _mciRunM.UseContinuousRead
        End Get
        Set(value As Boolean)
            ' Writes straight through to the component. A later read returns whatever the
            ' component then reports, not necessarily this value.
            _mciRunM.UseContinuousRead = value
        End Set
    End Property

    Public ReadOnly Property PSeriesUnitID As Short Implements ZenroLin.IMCERun.PSeriesUnitID
        Get
            Return _mciRunM.PSeriesUnitID
        End Get
    End Property

    Public ReadOnly Property PrePITestDischarge As Boolean Implements ZenroLin.IMCERun.PrePITestDischarge
        Get
            Return _mciRunM.PrePITestDischarge
        End Get
    End Property

    Public ReadOnly Property PreStepVoltageTestDischarge As Boolean Implements ZenroLin.IMCERun.PreStepVoltageTestDischarge
        Get
            Return _mciRunM.PreStepVoltageTestDischarge
        End Get
    End Property

    Public ReadOnly Property UseDeEnergizedVoltageCheckForPreTest As Boolean Implements ZenroLin.IMCERun.UseDeEnergizedVoltageCheckForPreTest
        Get
            Return _mciRunM.UseDeEnergizedVoltageCheckForPreTest
        End Get
    End Property

    Public ReadOnly Property RtgInducedVoltageCheckOn As Boolean Implements ZenroLin.IMCERun.RtgInducedVoltageCheckOn
        Get
            Return _mciRunM.RtgInducedVoltageCheckOn
        End Get
    End Property

    Public ReadOnly Property PreDischargeDeEnergizeOn As Boolean Implements ZenroLin.IMCERun.PreDischargeDeEnergizeOn
        Get
            Return _mciRunM.PreDischargeDeEnergizeOn
        End Get
    End Property

    Public WriteOnly Property DeEnergizeOverrideOn As Boolean Implements ZenroLin.IMCERun.DeEnergizeOverrideOn
        Set(value As Boolean)
            _mciRunM.DeEnergizeOverrideOn = value
        End Set
    End Property

    Public ReadOnly Property LeadCheckOff As Boolean Implements ZenroLin.IMCERun.LeadCheckOff
        Get
            Return _mciRunM.LeadCheckOff
        End Get
    End Property

    Public Property MinimumLeadCheckImpedance As Single Implements ZenroLin.IMCERun.MinimumLeadCheckImpedance
        Get
            Return _mciRunM.MinimumLeadCheckImpedance
        End Get
        Set(value As Single)
            _mciRunM.MinimumLeadCheckImpedance = value
        End Set
    End Property

    Public Property MaximumLeadCheckImpedance As Single Implements ZenroLin.IMCERun.MaximumLeadCheckImpedance
        Get
            Return _mciRunM.MaximumLeadCheckImpedance
        End Get
        Set(value As Single)
            _mciRunM.MaximumLeadCheckImpedance = value
        End Set
    End Property

    Public Property ShowVoltageStatusForm As Boolean Implements ZenroLin.IMCERun.ShowVoltageStatusForm
        Get
            Return _mciRunM.ShowVoltageStatusForm
        End Get
        Set(value As Boolean)
            _mciRunM.ShowVoltageStatusForm = value
        End Set
    End Property

    Public ReadOnly Property MceTestLoopOn As Boolean Implements ZenroLin.IMCERun.MceTestLoopOn
        Get
            Return _mciRunM.MceTestLoopOn
        End Get
    End Property

    Public ReadOnly Property NumberOfMceTestLoops As Integer Implements ZenroLin.IMCERun.NumberOfMceTestLoops
        Get
            Return _mciRunM.NumberOfMceTestLoops
        End Get
    End Property

    Public ReadOnly Property MceTestLoopSaveOn As Boolean Implements ZenroLin.IMCERun.MceTestLoopSaveOn
        Get
            Return _mciRunM.MceTestLoopSaveOn
        End Get
    End Property

    Public ReadOnly Property MceCapTestLoopOn As Boolean Implements ZenroLin.IMCERun.MceCapTestLoopOn
        Get
            Return _mciRunM.MceCapTestLoopOn
        End Get
    End Property

    Public ReadOnly Property NumberOfCapTestLoops As Integer Implements ZenroLin.IMCERun.NumberOfCapTestLoops
        Get
            Return _mciRunM.NumberOfCapTestLoops
        End Get
    End Property

    Public Property MagneticDischargeOn As Boolean Implements ZenroLin.IMCERun.MagneticDischargeOn
        Get
            Return _mciRunM.MagneticDischargeOn
        End Get
        Set(value As Boolean)
            _mciRunM.MagneticDischargeOn = value
        End Set
    End Property

    Public ReadOnly Property MagneticDischargeOn_R As Boolean Implements ZenroLin.IMCERun.MagneticDischargeOn_R
        Get
            Return _mciRunM.MagneticDischargeOn_R
        End Get
    End Property

    Public ReadOnly Property MagneticDischargeTime_R As Integer Implements ZenroLin.IMCERun.MagneticDischargeTime_R
        Get
            Return _mciRunM.MagneticDischargeTime_R
        End Get
    End Property

    Public ReadOnly Property RtgTestLoopOn As Boolean Implements ZenroLin.IMCERun.RtgTestLoopOn
        Get
            Return _mciRunM.RtgTestLoopOn
        End Get
    End Property

    Public ReadOnly Property PITestLoopSaveOn As Boolean Implements ZenroLin.IMCERun.PITestLoopSaveOn
        Get
            Return _mciRunM.PITestLoopSaveOn
        End Get
    End Property

    Public Function UpdateBatteryStatus(Optional ByRef IsPractice As Boolean = False) As Boolean Implements ZenroLin.IMCERun.UpdateBatteryStatus
        ' IsPractice is handed on as given. Unlike most hardware calls in this class, no separate
        ' battery refresh follows, since this call is the refresh itself.
        Return _mciRunM.UpdateBatteryStatus(IsPractice)
    End Function

    Public Function TurnOnPowerOnBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnPowerOnBacklight
        Return _mciRunM.TurnOnPowerOnBacklight(FilePath, IsPractice)
    End Function

    Public Function TurnOnReadyForTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnReadyForTestingBacklight
        Return _mciRunM.TurnOnReadyForTestingBacklight(FilePath, IsPractice)
    End Function

    Public Function TurnOnEmaxTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnEmaxTestingBacklight
        Return _mciRunM.TurnOnEmaxTestingBacklight(FilePath, IsPractice)
    End Function

    Public Function TurnOnMceTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnMceTestingBacklight
        Return _mciRunM.TurnOnMceTestingBacklight(FilePath, IsPractice)
    End Function

    '5/9/2014 start
    Public Function MCEPowerUp(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerUp
        ' The component's result is captured before the battery refresh. If the refresh throws,
        ' that exception propagates and the power-up result is lost. MCEPowerDown, MCEPowerOn and
        ' the other wrappers below follow the same order.
        Dim result As Short
        result = _mciRunM.MCEPowerUp(FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()

        Return result
    End Function
    '5/9/2014 end

    '1/19/2016
    Public Function MCEPowerDown(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerDown
        Dim result As Short
        result = _mciRunM.MCEPowerDown(FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()

        Return result
    End Function


    Public Function MCEPowerOn(ByRef CommPort As Short, ByRef UnitID As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerOn
        Dim result As Short
        ' CommPort is accepted for the interface but not forwarded. Only UnitID, FilePath and
        ' IsPractice reach the component.
        result = _mciRunM.MCEPowerOn(UnitID, FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()

        Return result
    End Function

    Public Function MCEPowerOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerOff
        ' No battery refresh follows power-off.
        Return _mciRunM.MCEPowerOff(IsPractice)
    End Function

    Public Function CloseCommport(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CloseCommport
        ' Forwards to the component's MCEPowerOff, exactly as MCEPowerOff above does.
        Return _mciRunM.MCEPowerOff(IsPractice)
    End Function

    Public Function UnitIDCheck(ByRef zChipID As Long, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.UnitIDCheck
        Dim result As Short
        result = _mciRunM.UnitIDCheck(zChipID, IsPractice)
        _mciRunM.UpdateBatteryStatus() '5/13/2014
        Return result
    End Function

    Public Function CloseHVCommport(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False, Optional leavePowerOn As Boolean = True) As Short Implements ZenroLin.IMCERun.CloseHVCommport
        ' Argument order changes here: leavePowerOn is passed before IsPractice, which is the
        ' reverse of this method's own parameter list.
        Return _mciRunM.CloseHVCommport(FilePath, leavePowerOn, IsPractice)
    End Function

    Public Function SetFunction(ByRef Code As String, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetFunction
        ' Returns 1 without contacting the component. OpenHVCommport treats 1 as success.
        Return 1
    End Function

    Public Function SetUISONonRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetUISONonRamping
        Dim result As Short
        result = _mciRunM.SetUISONonRamping(Voltage, FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    Public Function SetHVPowerSupplyOn(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetHVPowerSupplyOn
        Try
            ' The assignment cannot throw, so this always returns 1 and never reaches the
            ' hardware.
            SetHVPowerSupplyOn = 1
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Function

    Public Function ReadCurrent(ByRef DataQuality As Short, ByRef RawDataCur As Single, ByRef RawDataRes As Single,
                               ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadCurrent
        Dim result As Short
        result = _mciRunM.ReadCurrent(DataQuality, RawDataCur, RawDataRes, FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    Public Function DeEnergizedCheck(ByRef CommPort As Short, ByRef FilePath As String, ByRef maxDischargeTime As Short, ByRef DisChargeMode As Short,
                          Optional ByRef MLocName As String = "De-Energized Motor Check", Optional ByRef IsPractice As Boolean = False, Optional ByRef CloseOpenAISPort As Boolean = True) As Short Implements ZenroLin.IMCERun.DeEnergizedCheck
        Dim result As Short
        result = _mciRunM.DeEnergizedCheck(CommPort, FilePath, maxDischargeTime, DisChargeMode, MLocName, IsPractice, CloseOpenAISPort)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    Public Function SetHVPowerSupplyOff(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetHVPowerSupplyOff
        ' Like SetHVPowerSupplyOn, this always returns 1 and does nothing else.
        Return 1
    End Function

    Public Function SetNewStepUISO(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetNewStepUISO
        Dim result As Short
        result = _mciRunM.SetNewStepUISO(Voltage, FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    Public Function ReadResistance(ByRef DataQuality As Short, ByRef RawData As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadResistance
        Dim result As Short
        result = _mciRunM.ReadResistance(DataQuality, RawData, FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    Public Function ReadResistancePlus(ByRef DataQuality As Short, ByRef RawData As Single, ByRef OutputVoltage As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadResistancePlus
        Dim result As Short
        result = _mciRunM.ReadResistancePlus(DataQuality, RawData, OutputVoltage, FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    Public Function LogData(ByRef Tag As String, ByRef Data As String) As Short Implements ZenroLin.IMCERun.LogData
        ' Logging wrappers forward directly, with no battery refresh.
        Return _mciRunM.LogData(Tag, Data)
    End Function

    Public Function LogResistance(ByRef Resistance As Single, ByRef AverageResistance As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogResistance
        Return _mciRunM.LogResistance(Resistance, AverageResistance, FilePath, IsPractice)
    End Function

    Public Function LogPI(ByRef RawDataPI As Single, ByRef PolynomialPI As Single, ByRef MovingAveragePI As Single, ByRef PIndex As Single,
                          ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogPI
        Return _mciRunM.LogPI(RawDataPI, PolynomialPI, MovingAveragePI, PIndex, FilePath, IsPractice)
    End Function

    Public Function LogDA(ByRef RawDataDA As Single, ByRef PolynomialDA As Single, ByRef MovingAverageDA As Single, ByRef DA As Single,
                          ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogDA
        Return _mciRunM.LogDA(RawDataDA, PolynomialDA, MovingAverageDA, DA, FilePath, IsPractice)
    End Function

    Public Function SetUISOWithRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetUISOWithRamping
        Dim result As Short
        result = _mciRunM.SetUISOWithRamping(Voltage, FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    Public Function HVPowerToleranceCheck(ByRef commandedVoltage As Short, ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.HVPowerToleranceCheck
        ' No battery refresh follows this check, unlike the voltage-setting calls.
        Return _mciRunM.HVPowerToleranceCheck(commandedVoltage, DataQuality, FilePath, IsPractice)
    End Function

    'Generic Resistance Capture Function
    ''' <summary>The lead check of MCIRunM, which takes the check mode first; the calibration values are not passed on.</summary>
    Public Function LeadCheck(ByRef CalValue() As Single, ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False, Optional ByVal CaptureMode As eLeadCheckMode = eLeadCheckMode.NotDefined) As Short Implements ZenroLin.IMCERun.LeadCheck
        ' CShort sends the enum's underlying number, so the NotDefined default reaches the
        ' component as that member's numeric value.
        Return _mciRunM.LeadCheck(CShort(CaptureMode), Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    Public Function CaptureResPhToPh(ByRef CalValue() As Single, ByVal ResistanceMode As Short, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String,
                      ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureResPhToPh
        Dim result As Short

        ' These two diagnostic reads run before the capture and sit outside any Try. A failure
        ' here aborts the capture.
        Debug.WriteLine("MCI.UseThreeToOneResistance: " & _mciRunM.offline.usethreetooneresistance())
        Debug.WriteLine("MCI.UseThreeToOneInductance: " & _mciRunM.offline.UseThreeToOneInductance())

        ' The component may change the ByRef arguments. The dump below therefore shows values
        ' after the capture, not the caller's inputs.
        result = _mciRunM.CaptureResPhToPh(CalValue, ResistanceMode, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)
        ' The dump and the battery refresh share a Try with an empty Catch. A failure in either is
        ' ignored, and the capture result is still returned.
        Try
            Debug.WriteLine("CaptureResPhToPh -------------------------------")
            If CalValue Is Nothing Then Debug.WriteLine("CalValue is nothing")
            Debug.WriteLine("ResistanceMode: " & ResistanceMode)
            Debug.WriteLine("PhToPh: " & PhToPh)
            Debug.WriteLine("ScaleFactor: " & ScaleFactor)
            Debug.WriteLine("InitialScale: " & InitialScale)
            Debug.WriteLine("ActualScale: " & ActualScale)
            Debug.WriteLine("TestValue: " & TestValue)
            Debug.WriteLine("DataQuality: " & DataQuality)
            Debug.WriteLine("FilePath: " & FilePath)
            Debug.WriteLine("MessageText: " & MessageText)
            Debug.WriteLine("IsPractice: " & IsPractice)
            Debug.WriteLine("------------------------------------------------")
            _mciRunM.UpdateBatteryStatus()
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Opens the HV port through the component. Any result other than 1 shows the component's
    ''' message and ends logging.
    ''' </summary>
    Public Function OpenHVCommport(ByRef CommPort As Short, ByRef FilePath As String,
                                   Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.OpenHVCommport
        Dim iresult As Short

        Dim imessage As String = ""
        ' The component receives a local copy, so any change it makes to the port number does not
        ' reach the caller's CommPort.
        Dim icommport As Short = CommPort
        iresult = _mciRunM.OpenHVCommport(icommport, FilePath, IsPractice, imessage)
        If iresult = 1 Then
            _mciRunM.UpdateBatteryStatus()
        Else
            MsgBox(imessage)
            ' On failure, logging begun by StartTest is ended here, so the caller should not
            ' expect FinishTest to still find an open log.
            _mciRunM.FinishLogging()
        End If
        Return iresult
    End Function

    ''' <summary>
    ''' Rounds dataValue to the resolution configured for a measurement-location type and formats it
    ''' with three decimals. The first row whose range contains the value wins. A DBNull bound
    ''' counts as unbounded on that side. If rows exist but none matches, defaultResolution is used.
    ''' </summary>
    Private Function FormatValueForResolution(dataValue As Single, belmemex_mloc_type_id As Integer, defaultResolution As Integer) As String
        Try
            Dim ds As DataSet = pdo.getMeasLocResolutionList()
            Dim msg As String = ""

            Dim res As Single = defaultResolution
            ' The type id is quoted inside the filter expression, for example
            ' belmemex_mloc_type_id='12'.
            Dim rows() As System.Data.DataRow = ds.Tables("q_belmemex_mloc_resolution").Select(String.Format("belmemex_mloc_type_id='{0}'", belmemex_mloc_type_id))
            Dim aRow As DataRow = Nothing

            If rows.Length > 0 Then
                Dim lowerRange As Single
                Dim upperRange As Single

                For Each row As DataRow In rows
                    If row("lower_range_value") Is System.DBNull.Value = False Then
                        lowerRange = CSng(row("lower_range_value"))
                    Else
                        lowerRange = Single.MinValue
                    End If

                    If row("upper_range_value") Is System.DBNull.Value = False Then
                        upperRange = CSng(row("upper_range_value"))
                    Else
                        upperRange = Single.MaxValue
                    End If

                    ' Both bounds are inclusive, so a value equal to one row's upper bound and the
                    ' next row's lower bound matches the earlier row.
                    If (dataValue >= lowerRange And dataValue <= upperRange) Then
                        aRow = row
                        Exit For
                    End If
                Next

                If aRow IsNot Nothing Then
                    res = CSng(aRow("resolution"))
                End If

                ' Math.Round on a Double rounds halves to even. With resolution 0.5, a value of
                ' 3.7 gives 7.4, which rounds to 7 and then becomes 3.5. A value of 3.75 gives
                ' 7.5, which rounds to 8 and becomes 4.0.
                Dim roundedValue As Single = CSng((Math.Round(dataValue / res) * res))
                ' The "#" digit drops a leading zero, so 0.25 formats as ".250" and 0 as ".000".
                FormatValueForResolution = roundedValue.ToString("#.000")

            Else
                ' With no rows for the type, the result is msg, which is still the empty string,
                ' rather than a formatted number.
                FormatValueForResolution = msg
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            ' Any failure, such as a missing table or a missing pdo, falls back to the unrounded
            ' value converted with CStr.
            FormatValueForResolution = CStr(dataValue)
        End Try

    End Function

    Public Function CaptureIndPhToPh(ByRef CalValue() As Single, ByRef ResisVal As Single, ByRef PhToPh As Short, ByRef TestFreq As Short,
                               ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureIndPhToPh
        Dim result As Short
        Dim msg As String = "-- Capture Inductance Phase to Phase"
        ' String.Format on an array prints its type name, System.Single[], not its contents. The
        ' same holds in the post-capture dump.
        msg &= Environment.NewLine & String.Format("   CalValue: {0}", CalValue)
        msg &= Environment.NewLine & String.Format("   ResisVal: {0}", ResisVal)
        msg &= Environment.NewLine & String.Format("   PhToPh: {0}", PhToPh)
        msg &= Environment.NewLine & String.Format("   TestFreq: {0}", TestFreq)
        msg &= Environment.NewLine & String.Format("   TestValue: {0}", TestValue)
        msg &= Environment.NewLine & String.Format("   DataQuality: {0}", DataQuality)
        msg &= Environment.NewLine & String.Format("   FilePath: {0}", FilePath)
        msg &= Environment.NewLine & String.Format("   MessageText: {0}", MessageText)
        msg &= Environment.NewLine & String.Format("   IsPractice: {0}", IsPractice)
        Debug.WriteLine(msg)

        ' The dumps before and after this call show which ByRef arguments the component changed.
        result = _mciRunM.CaptureIndPhToPh(CalValue, ResisVal, PhToPh, TestFreq, TestValue, DataQuality, FilePath, MessageText, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        msg = "-- After Capture Inductance Phase to Phase"
        msg &= Environment.NewLine & String.Format("   CalValue: {0}", CalValue)
        msg &= Environment.NewLine & String.Format("   ResisVal: {0}", ResisVal)
        msg &= Environment.NewLine & String.Format("   PhToPh: {0}", PhToPh)
        msg &= Environment.NewLine & String.Format("   TestFreq: {0}", TestFreq)
        msg &= Environment.NewLine & String.Format("   TestValue: {0}", TestValue)
        msg &= Environment.NewLine & String.Format("   DataQuality: {0}", DataQuality)
        msg &= Environment.NewLine & String.Format("   FilePath: {0}", FilePath)
        msg &= Environment.NewLine & String.Format("   MessageText: {0}", MessageText)
        msg &= Environment.NewLine & String.Format("   IsPractice: {0}", IsPractice)
        Debug.WriteLine(msg)
        Return result
    End Function

    Public Function ComboBoxGreenOn(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxGreenOn
        ' The four ComboBox lamp calls forward unchanged, with no battery refresh.
        Return _mciRunM.ComboBoxGreenOn(IsPractice)
    End Function

    Public Function ComboBoxGreenOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxGreenOff
        Return _mciRunM.ComboBoxGreenOff(IsPractice)
    End Function

    Public Function ComboBoxRedOn(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxRedOn
        Return _mciRunM.ComboBoxRedOn(IsPractice)
    End Function

    Public Function ComboBoxRedOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxRedOff
        Return _mciRunM.ComboBoxRedOff(IsPractice)
    End Function

    Public Function CaptureCapToGND(ByRef CalValue() As Single, ByRef LeadNum As Short, ByRef CapValue As Single, ByRef DataQuality As Short,
                               ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureCapToGND
        Dim result As Short
        result = _mciRunM.CaptureCapToGND(CalValue, LeadNum, CapValue, DataQuality, FilePath, MessageText, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    ''' <summary>
    ''' A 9999 in any phase value yields IndImb 9999 and DataQuality 4 without calling
    ''' calc_imbalance. Otherwise ModUtil.calc_imbalance supplies the imbalance and also receives
    ''' DataQuality. The method returns 1 in every case.
    ''' </summary>
    Public Function CalculateIndImbal(ByRef IndPH12 As Single, ByRef IndPH13 As Single, ByRef IndPH23 As Single, ByRef IndImb As Single, ByRef DataQuality As Short) As Short Implements ZenroLin.IMCERun.CalculateIndImbal
        If IsNothing(IndPH12) Or IsNothing(IndPH13) Or IsNothing(IndPH23) Then
            IndImb = 9999
            DataQuality = 4
        ElseIf IndPH12 = 9999 Or IndPH13 = 9999 Or IndPH23 = 9999 Then
            IndImb = 9999
            DataQuality = 4
        ElseIf IsNothing(IndPH12) Or IsNothing(IndPH13) Or IsNothing(IndPH23) Then
            IndImb = 9999
            DataQuality = 4
        Else
            IndImb = ModUtil.calc_imbalance(IndPH12, IndPH13, IndPH23, DataQuality)
        End If
        Dim result As Short = 1 'success

        ' The result is also written as an "InductiveImbalance" node through the component's
        ' Offline member. Any logging failure is ignored, so an unset _mciRunM does not change the
        ' return value.
        Try
            _mciRunM.Offline.StartLogNode("InductiveImbalance")
            _mciRunM.Offline.LogData("IndImb", IndImb.ToString)
            _mciRunM.Offline.LogData("IndPH12", IndPH12.ToString)
            _mciRunM.Offline.LogData("IndPH13", IndPH13.ToString)
            _mciRunM.Offline.LogData("IndPH23", IndPH23.ToString)
            _mciRunM.Offline.LogData("DataQuality", DataQuality.ToString)
            _mciRunM.Offline.FinishLogNode("InductiveImbalance")
        Catch ex As Exception
            'fail silently
        End Try


        Return result

    End Function

    ''' <summary>
    ''' Same sentinel rules and calc_imbalance call as CalculateIndImbal. No log node is written,
    ''' and the method always returns 1.
    ''' </summary>
    Public Function CalculateResImbal(ByRef ResPH12 As Single, ByRef ResPH13 As Single, ByRef ResPH23 As Single, ByRef ResImb As Single, ByRef DataQuality As Short) As Short Implements ZenroLin.IMCERun.CalculateResImbal
        If IsNothing(ResPH12) Or IsNothing(ResPH13) Or IsNothing(ResPH23) Then
            ResImb = 9999
            DataQuality = 4
        ElseIf ResPH12 = 9999 Or ResPH13 = 9999 Or ResPH23 = 9999 Then
            ResImb = 9999
            DataQuality = 4
        ElseIf IsNothing(ResPH12) Or IsNothing(ResPH13) Or IsNothing(ResPH23) Then
            ResImb = 9999
            DataQuality = 4
        Else
            ResImb = ModUtil.calc_imbalance(ResPH12, ResPH13, ResPH23, DataQuality)
        End If
        Return 1
    End Function

    Public Function SupplyShort(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SupplyShort
        Dim result As Short
        result = _mciRunM.SupplyShort(FilePath, IsPractice)
        _mciRunM.UpdateBatteryStatus()
        Return result
    End Function

    ''' <summary>
    ''' The body is empty, so this always returns 0, the default Short. The stubs above return 1.
    ''' </summary>
    Public Function ModSetupCheckBar(ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ModSetupCheckBar
        'not being used in modular mod
    End Function

    Public Function ContinuityCheck(ByVal LeadNum As Short, ByVal TestLimit As Single, ByRef TestValue As ValueType, ByRef DataQuality As ValueType,
                               ByVal FilePath As String, ByRef MessageText As String, ByVal IsPractice As Boolean) As Short Implements ZenroLin.IMCERun.ContinuityCheck
        ' Goes to the component's offline member rather than the component itself, and no battery
        ' refresh follows. TestValue and DataQuality are boxed ValueType arguments.
        Return _mciRunM.offline.continuitycheck(LeadNum, TestLimit, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    Public Function CaptureBarToBarResPhToPh(ByVal ResistanceMode As Short, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String,
                                        ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String,
                                        Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureBarToBarResPhToPh
        ' Reuses the component's CaptureResPhToPh with an empty calibration array. It skips the
        ' diagnostic output and the battery refresh that CaptureResPhToPh performs here.
        Return _mciRunM.CaptureResPhToPh(New Single() {}, ResistanceMode, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

End Class
