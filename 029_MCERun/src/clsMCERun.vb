' Fronts the test hardware behind the ZenroLin.IMCERun interface. Setup asks the late-bound ui
' object whether the unit is M-series and creates either a ModularMCERunImpl or a
' PSeriesMCERunImpl, and most members then simply forward to that object. Callers must hand in ui
' through setUiRef and run Setup, directly or through methodinterface "setup", before StartTest,
' the capture, check and logging calls, and FinishTest. A few members do their own work instead.
' StartTest builds the log file name from the active selection, the two resistance correction
' functions scale readings for temperature, and the bar and combo-box setup helpers call
' ModLowLevel directly. With Option Strict Off, members of ui are resolved at run time.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO

Imports System
Imports System.Reflection
Imports System.Windows.Forms

Partial Public Class clsMCERun
    Implements ZenroLin.IMCERun
    'ATA Application run class
    Protected report As Object
    Protected assemblyLocation As String
    Protected pdo As Object
    Protected ui As Object
    ''' <summary>
    ''' Label set by Setup together with the implementation choice and returned by GetHardwareType;
    ''' it is Nothing until Setup has run.
    ''' </summary>
    Protected _hardwareType As String
    ''' <summary>
    ''' Implementation chosen by Setup; it stays Nothing until Setup succeeds, so any forwarding
    ''' member called earlier throws NullReferenceException.
    ''' </summary>
    Private internalMCERun As ZenroLin.IMCERun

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
        Me.pdo = pdo
    End Sub

    ''' <summary>
    ''' Must be called before Setup and StartTest, which read ui.isMSeries and ui.activeSelection
    ''' through late binding.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Object) Implements ZenroLin.IMCERun.setUiRef
        Me.ui = UI
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Dispatches by name, ignoring case; only "setup" is recognised, any other name does nothing,
    ''' and o is not read. A Nothing interfaceName throws on ToLower.
    ''' </summary>
    Public Sub methodinterface(ByVal interfaceName As String, ByVal o As Object) Implements ZenroLin.IMCERun.methodinterface
        Select Case interfaceName.ToLower
            Case "setup"
                Setup()
        End Select
    End Sub

    ''' <summary>
    ''' Reads the dataset from Req\mcecfg.xml and raises a translated message when the file is
    ''' absent, rather than letting ReadXml fail with a file error.
    ''' </summary>
    Private Function GetHardwareDataset() As DataSet
        Dim ds As New DataSet
        Dim cap_bin_dir As String

        ' The folder comes from this assembly's own file location, not the current working
        ' directory.
        cap_bin_dir = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
        Dim cfgFile = System.IO.Path.Combine(cap_bin_dir, "Req", "mcecfg.xml")
        If File.Exists(cfgFile) Then
            ds.ReadXml(System.IO.Path.Combine(cap_bin_dir, "Req", "mcecfg.xml"))
        Else
            Throw New Exception(belmemex.util.MultiLang.Translate("Could not load the mcecfg.xml file"))
        End If

        Return ds
    End Function
    ''' <summary>
    ''' Picks the hardware implementation from ui.isMSeries and initialises it. Any failure inside,
    ''' including ui not yet set, reaches the caller as one generic exception with a fixed message.
    ''' </summary>
    Public Sub Setup() Implements ZenroLin.IMCERun.Setup
        Try
            'CHECK FOR NON PD UNITS
            Dim IsMseries = ui.isMSeries
            ' IsMseries is an Object, so the comparison is late-bound; any value that does not
            ' compare equal to True selects the P-series implementation.
            If IsMseries = True Then 'NOT MCEmax-P5 OR P6
                internalMCERun = New ModularMCERunImpl
                _hardwareType = "Modular MCEmax"
            Else
                internalMCERun = New PSeriesMCERunImpl
                _hardwareType = "MCEmax"
            End If

            ' ui is handed to the new implementation before its own Setup runs, so that Setup can
            ' already reach the user interface.
            internalMCERun.setUiRef(ui)

            internalMCERun.Setup()
        Catch ex As Exception
            Throw New Exception("Error loading the setup for internalMCERun")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the label stored by Setup, or Nothing if Setup has not yet run.
    ''' </summary>
    Public Function GetHardwareType(ByRef IsPractice As Boolean) As String
        Return _hardwareType
    End Function


    ''' <summary>
    ''' This and the following properties pass straight through to the implementation chosen in
    ''' Setup, so their values depend on which hardware type was detected.
    ''' </summary>
    Public ReadOnly Property UseDataSmoothing() As Boolean Implements ZenroLin.IMCERun.UseDataSmoothing
        Get
            Return internalMCERun.UseDataSmoothing
        End Get
    End Property
    Public ReadOnly Property UsePolynomialCurveFit() As Boolean Implements ZenroLin.IMCERun.UsePolynomialCurveFit
        Get
            Return internalMCERun.UsePolynomialCurveFit
        End Get
    End Property
    ''' <summary>
    ''' Setting this writes the flag on the selected implementation directly, so it only works after
    ''' Setup.
    ''' </summary>
    Public Property UseContinuousRead() As Boolean Implements ZenroLin.IMCERun.UseContinuousRead
        Get
            Return internalMCERun.UseContinuousRead
        End Get
        Set(ByVal value As Boolean)
            internalMCERun.UseContinuousRead = value
        End Set
    End Property
    Public ReadOnly Property PSeriesUnitID() As Short Implements ZenroLin.IMCERun.PSeriesUnitID
        Get
            Return internalMCERun.PSeriesUnitID
        End Get
    End Property
    Public ReadOnly Property PrePITestDischarge() As Boolean Implements ZenroLin.IMCERun.PrePITestDischarge
        Get
            Return internalMCERun.PrePITestDischarge
        End Get
    End Property
    Public ReadOnly Property PreStepVoltageTestDischarge() As Boolean Implements ZenroLin.IMCERun.PreStepVoltageTestDischarge
        Get
            Return internalMCERun.PreStepVoltageTestDischarge
        End Get
    End Property

    Public ReadOnly Property UseDeEnergizedVoltageCheckForPreTest() As Boolean Implements ZenroLin.IMCERun.UseDeEnergizedVoltageCheckForPreTest
        Get
            Return internalMCERun.UseDeEnergizedVoltageCheckForPreTest
        End Get
    End Property

    Public ReadOnly Property RtgInducedVoltageCheckOn() As Boolean Implements ZenroLin.IMCERun.RtgInducedVoltageCheckOn
        Get
            Return internalMCERun.RtgInducedVoltageCheckOn
        End Get
    End Property

    Public ReadOnly Property PreDischargeDeEnergizeOn() As Boolean Implements ZenroLin.IMCERun.PreDischargeDeEnergizeOn
        Get
            Return internalMCERun.PreDischargeDeEnergizeOn
        End Get
    End Property

    ''' <summary>
    ''' Write-only: the value can be pushed to the implementation but not read back through this
    ''' class.
    ''' </summary>
    Public WriteOnly Property DeEnergizeOverrideOn As Boolean Implements ZenroLin.IMCERun.DeEnergizeOverrideOn
        Set
            internalMCERun.DeEnergizeOverrideOn = value
        End Set
    End Property

    ''' <summary>
    ''' Smoothing is computed by the selected implementation; TestsCompleted and the results array
    ''' are passed through untouched.
    ''' </summary>
    Function SmoothData(ByVal TestsCompleted As Integer, ByVal TestResults(,) As Single) As Single Implements ZenroLin.IMCERun.SmoothData
        Return internalMCERun.SmoothData(TestsCompleted, TestResults)
    End Function

    Public ReadOnly Property LeadCheckOff() As Boolean Implements ZenroLin.IMCERun.LeadCheckOff
        Get
            Return internalMCERun.LeadCheckOff
        End Get
    End Property

    Public Property ShowVoltageStatusForm() As Boolean Implements ZenroLin.IMCERun.ShowVoltageStatusForm
        Get
            Return internalMCERun.ShowVoltageStatusForm
        End Get
        Set(ByVal value As Boolean)
            internalMCERun.ShowVoltageStatusForm = value
        End Set
    End Property
    Public ReadOnly Property MceTestLoopOn() As Boolean Implements ZenroLin.IMCERun.MceTestLoopOn
        Get
            Return internalMCERun.MceTestLoopOn
        End Get
    End Property

    Public ReadOnly Property MceTestLoopSaveOn() As Boolean Implements ZenroLin.IMCERun.MceTestLoopSaveOn
        Get
            Return internalMCERun.MceTestLoopSaveOn
        End Get
    End Property
    Public ReadOnly Property NumberOfMceTestLoops() As Integer Implements ZenroLin.IMCERun.NumberOfMceTestLoops
        Get
            Return internalMCERun.NumberOfMceTestLoops
        End Get
    End Property
    Public ReadOnly Property MceCapTestLoopOn() As Boolean Implements ZenroLin.IMCERun.MceCapTestLoopOn
        Get
            Return internalMCERun.MceCapTestLoopOn
        End Get
    End Property

    Public ReadOnly Property NumberOfCapTestLoops() As Integer Implements ZenroLin.IMCERun.NumberOfCapTestLoops
        Get
            Return internalMCERun.NumberOfCapTestLoops
        End Get
    End Property
    Public Property MagneticDischargeOn() As Boolean Implements ZenroLin.IMCERun.MagneticDischargeOn
        Get
            Return internalMCERun.MagneticDischargeOn
        End Get
        Set(ByVal value As Boolean)
            internalMCERun.MagneticDischargeOn = value
        End Set
    End Property
    Public ReadOnly Property MagneticDischargeOn_R() As Boolean Implements ZenroLin.IMCERun.MagneticDischargeOn_R
        Get
            Return internalMCERun.MagneticDischargeOn_R
        End Get
    End Property
    Public ReadOnly Property MagneticDischargeTime_R() As Integer Implements ZenroLin.IMCERun.MagneticDischargeTime_R
        Get
            Return internalMCERun.MagneticDischargeTime_R
        End Get
    End Property
    Public ReadOnly Property RtgTestLoopOn() As Boolean Implements ZenroLin.IMCERun.RtgTestLoopOn
        Get
            Return internalMCERun.RtgTestLoopOn
        End Get
    End Property

    Public ReadOnly Property PITestLoopSaveOn() As Boolean Implements ZenroLin.IMCERun.PITestLoopSaveOn
        Get
            Return internalMCERun.PITestLoopSaveOn
        End Get
    End Property

    ''' <summary>
    ''' Builds the initial log file name from the active selection and records it on
    ''' ui.activeSelection, then starts the test on the selected implementation. If anything throws,
    ''' including a missing selection or Setup not having run, it shows an error box and returns
    ''' False instead of throwing.
    ''' </summary>
    Public Function StartTest(ByVal assemblyLocation As String, ByVal AssetUUID As String, ByVal TestName As String, ByVal AssetName As String) As Boolean
        Try
            Dim TestNum As Integer
            Dim fileName As String
            ' The match ignores case, so "MCE Auto" also gets test number 17; every other test
            ' name takes the type id of the selected test.
            If TestName.ToLower = "mce auto" Then
                TestNum = 17
            Else
                TestNum = ui.activeSelection.test.test_type_id
            End If

            ' Name layout: "I_", the selected asset's UUID (taken from ui, not the AssetUUID
            ' argument), the test number padded to two digits, the date as yyyyMMdd, the time as
            ' HHmmss, then the test name. The date part is local time, while the time part is UTC.
            ' Test 7 gives "07", and a three-digit number is kept in full.
            fileName = "I_" & ui.activeSelection.asset.asset_UUID & "_" & TestNum.ToString("00") & "_" & Format$(Now, "yyyyMMdd") & "_" _
                        & Format$(Now.ToUniversalTime, "HHmmss") & "_" & TestName

            ' Stored before the hardware call, so the name stays on the selection even when the
            ' implementation's StartTest fails.
            ui.activeSelection.initialLogFileName = fileName

            Dim asetOrgSite As String = ""
            Dim assetLocation As String = ""
            ' Org site and site name default to empty strings when the asset, the site or their
            ' fields are Nothing, so the modular call never receives Nothing for them.
            With ui.activeselection
                If Not .asset Is Nothing Then
                    If Not .asset.asset_org_site Is Nothing Then
                        asetOrgSite = .asset.asset_org_site
                    End If
                End If
                If Not .site Is Nothing Then
                    If Not .site.site_name Is Nothing Then
                        assetLocation = .site.site_name
                    End If
                End If
            End With

            ' Only the modular path receives the asset details; the P-series call gets empty
            ' strings for all four asset fields.
            If ui.isMseries Then

                'Added assetname, assetlocation, assetUUID, assetOrgSite as per the new function call.
                Return internalMCERun.StartTest(assemblyLocation, fileName, TestName, AssetName, assetLocation, AssetUUID, asetOrgSite)
            Else
                Return internalMCERun.StartTest(assemblyLocation, fileName, TestName, "", "", "", "")
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' Failures are reported to the user and returned as False rather than thrown, so
            ' callers must check the Boolean result.
            MessageBox.Show(belmemex.util.MultiLang.Translate("New Start Test Function FAILED!"), belmemex.util.MultiLang.Translate("Modular Hardware"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Pre-test and post-test steps are left entirely to the selected implementation.
    ''' </summary>
    Public Sub RunPreTestLogic() Implements ZenroLin.IMCERun.RunPreTestLogic
        internalMCERun.RunPreTestLogic()
    End Sub
    Public Sub RunPostTestLogic() Implements ZenroLin.IMCERun.RunPostTestLogic
        internalMCERun.RunPostTestLogic()
    End Sub
    ''' <summary>
    ''' The backlight, power and comm-port calls below return the implementation's Short status
    ''' unchanged. Their IsPractice and other ByRef arguments pass by reference, so any change the
    ''' implementation makes reaches the caller.
    ''' </summary>
    Public Function TurnOnReadyForTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnReadyForTestingBacklight
        Return internalMCERun.TurnOnReadyForTestingBacklight(FilePath, IsPractice)
    End Function

    Public Function MCEPowerUp(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerUp
        Return internalMCERun.MCEPowerUp(FilePath, IsPractice)
    End Function

    Public Function MCEPowerDown(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerDown
        Return internalMCERun.MCEPowerDown(FilePath, IsPractice)
    End Function

    Public Function MCEPowerOn(ByRef CommPort As Short, ByRef UnitID As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerOn
        Return internalMCERun.MCEPowerOn(CommPort, UnitID, FilePath, IsPractice)
    End Function

    Public Function MCEPowerOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.MCEPowerOff
        Return internalMCERun.MCEPowerOff(IsPractice)
    End Function

    Public Function CloseCommport(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CloseCommport
        Return internalMCERun.CloseCommport(IsPractice)
    End Function

    Public Function UnitIDCheck(ByRef zChipID As Long, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.UnitIDCheck
        Return internalMCERun.UnitIDCheck(zChipID, IsPractice)
    End Function

    Public Function CloseHVCommport(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False, Optional leavePowerOn As Boolean = True) As Short Implements ZenroLin.IMCERun.CloseHVCommport
        Return internalMCERun.CloseHVCommport(FilePath, IsPractice, True)
    End Function

    Public Function OpenHVCommport(ByRef CommPort As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.OpenHVCommport
        Return internalMCERun.OpenHVCommport(CommPort, FilePath, IsPractice)
    End Function

    Public Function SetFunction(ByRef Code As String, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetFunction
        Return internalMCERun.SetFunction(Code, FilePath, IsPractice)
    End Function

    Public Function SetUISONonRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetUISONonRamping
        Return internalMCERun.SetUISONonRamping(Voltage, FilePath, IsPractice)
    End Function

    Public Function SetHVPowerSupplyOn(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetHVPowerSupplyOn
        Return internalMCERun.SetHVPowerSupplyOn(FilePath, IsPractice)
    End Function

    Public Function ReadCurrent(ByRef DataQuality As Short, ByRef RawDataCur As Single, ByRef RawDataRes As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadCurrent
        Return internalMCERun.ReadCurrent(DataQuality, RawDataCur, RawDataRes, FilePath, IsPractice)
    End Function

    'FUNCTION: DeEnergizedCheck
    'PURPOSE: Measures the Voltage in the Motor
    '   DataQuality -- Checks to ensure a successful read in the MCE was taken
    '   RawData     -- Stores the Voltage (in kV) measured in the Motor
    '   FilePath    -- PDMAxp Logging file location
    '   IsPractice  -- Running the Practice Test?

    Function DeEnergizedCheck(ByRef CommPort As Short, ByRef FilePath As String, ByRef maxDischargeTime As Short, ByRef DisChargeMode As Short, Optional ByRef MLocName As String = "De-Energized Motor Check", Optional ByRef IsPractice As Boolean = False, Optional ByRef CloseOpenAISPort As Boolean = True) As Short Implements ZenroLin.IMCERun.DeEnergizedCheck
        Dim maxDischargeTimeSeconds As Short = 300
        Return internalMCERun.DeEnergizedCheck(CommPort, FilePath, maxDischargeTimeSeconds, DisChargeMode, MLocName, IsPractice, CloseOpenAISPort)
    End Function

    Public Function SetHVPowerSupplyOff(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetHVPowerSupplyOff
        Return internalMCERun.SetHVPowerSupplyOff(FilePath, IsPractice)
    End Function

    Public Function SetNewStepUISO(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetNewStepUISO
        Return internalMCERun.SetNewStepUISO(Voltage, FilePath, IsPractice)
    End Function

    Public Function ReadResistance(ByRef DataQuality As Short, ByRef RawData As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadResistance
        Return internalMCERun.ReadResistance(DataQuality, RawData, FilePath, IsPractice)
    End Function

    Public Function ReadResistancePlus(ByRef DataQuality As Short, ByRef RawData As Single, ByRef OutputVoltage As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ReadResistancePlus
        Return internalMCERun.ReadResistancePlus(DataQuality, RawData, OutputVoltage, FilePath, IsPractice)
    End Function

    Public Function LogData(ByRef Tag As String, ByRef Data As String) As Short Implements ZenroLin.IMCERun.LogData
        Return internalMCERun.LogData(Tag, Data)
    End Function

    Public Function LogResistance(ByRef Resistance As Single, ByRef AverageResistance As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogResistance
        Return internalMCERun.LogResistance(Resistance, AverageResistance, FilePath, IsPractice)
    End Function

    Public Function LogPI(ByRef RawDataPI As Single, ByRef PolynomialPI As Single, ByRef MovingAveragePI As Single, ByRef PIndex As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogPI
        Return internalMCERun.LogPI(RawDataPI, PolynomialPI, MovingAveragePI, PIndex, FilePath, IsPractice)
    End Function

    Public Function LogDA(ByRef RawDataDA As Single, ByRef PolynomialDA As Single, ByRef MovingAverageDA As Single, ByRef DA As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.LogDA
        Return internalMCERun.LogDA(RawDataDA, PolynomialDA, MovingAverageDA, DA, FilePath, IsPractice)
    End Function

    Public Function SetUISOWithRamping(ByRef Voltage As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SetUISOWithRamping
        Return internalMCERun.SetUISOWithRamping(Voltage, FilePath, IsPractice)
    End Function

    Public Function HVPowerToleranceCheck(ByRef commandedVoltage As Short, ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.HVPowerToleranceCheck
        Return internalMCERun.HVPowerToleranceCheck(commandedVoltage, DataQuality, FilePath, IsPractice)
    End Function

    ''' <summary>
    ''' Forwards every argument, CaptureMode included; the wrappers below call this with a fresh
    ''' one-element CalValue array and a fixed mode.
    ''' </summary>
    Public Function LeadCheck(ByRef CalValue() As Single, ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False, Optional ByVal CaptureMode As eLeadCheckMode = eLeadCheckMode.Normal) As Short Implements ZenroLin.IMCERun.LeadCheck
        Return internalMCERun.LeadCheck(CalValue, Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice, CaptureMode)
    End Function

    Public Function StandardLeadCheck(ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim CalValue(0) As Single
        Return LeadCheck(CalValue, 0, TestValue, DataQuality, FilePath, MessageText, IsPractice, eLeadCheckMode.Normal)
    End Function

    ''' <summary>
    ''' Same as LeadCheck with a new single-element CalValue and eLeadCheckMode.FirstCheck.
    ''' ContinuedLeadCheck and LastLeadCheck differ only in passing Continued and LastCheck.
    ''' </summary>
    Public Function FirstLeadCheck(ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim CalValue(0) As Single
        Return LeadCheck(CalValue, Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice, eLeadCheckMode.FirstCheck)
    End Function

    Public Function ContinuedLeadCheck(ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim CalValue(0) As Single
        Return LeadCheck(CalValue, Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice, eLeadCheckMode.Continued)
    End Function

    Public Function LastLeadCheck(ByRef Lead As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim CalValue(0) As Single
        Return LeadCheck(CalValue, Lead, TestValue, DataQuality, FilePath, MessageText, IsPractice, eLeadCheckMode.LastCheck)
    End Function

    ''' <summary>
    ''' The impedance limits are held by the selected implementation; reading or setting them before
    ''' Setup throws.
    ''' </summary>
    Public Property MinimumLeadCheckImpedance() As Single Implements ZenroLin.IMCERun.MinimumLeadCheckImpedance
        Get
            Return internalMCERun.MinimumLeadCheckImpedance
        End Get
        Set(ByVal value As Single)
            internalMCERun.MinimumLeadCheckImpedance = value
        End Set
    End Property

    Public Property MaximumLeadCheckImpedance() As Single Implements ZenroLin.IMCERun.MaximumLeadCheckImpedance
        Get
            Return internalMCERun.MaximumLeadCheckImpedance
        End Get
        Set(ByVal value As Single)
            internalMCERun.MaximumLeadCheckImpedance = value
        End Set
    End Property

    Function CaptureResPhToPh(ByRef CalValue() As Single, ByVal ResistanceMode As Short, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureResPhToPh
        Return internalMCERun.CaptureResPhToPh(CalValue, ResistanceMode, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    ''' <summary>
    ''' Calls CaptureResPhToPh with ResistanceMode 1 and a one-element calibration array.
    ''' CaptureBarToBarResistance below is identical except that it passes mode 2.
    ''' </summary>
    Function CaptureFirstBarToBarResistance(ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim CalVal(0) As Single
        Return internalMCERun.CaptureResPhToPh(CalVal, 1, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function
    Function CaptureBarToBarResistance(ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim CalVal(0) As Single
        Return internalMCERun.CaptureResPhToPh(CalVal, 2, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    Public Function CaptureIndPhToPh(ByRef CalValue() As Single, ByRef ResisVal As Single, ByRef PhToPh As Short, ByRef TestFreq As Short, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureIndPhToPh
        Return internalMCERun.CaptureIndPhToPh(CalValue, ResisVal, PhToPh, TestFreq, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    ''' <summary>
    ''' Unlike most members, this calls ModLowLevel directly instead of going through
    ''' internalMCERun, so it does not use the implementation chosen in Setup.
    ''' </summary>
    Function ModSetupCheckBar(ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ModSetupCheckBar
        Return ModLowLevel.ModSetupCheckBar(DataQuality, FilePath, IsPractice)
    End Function

    ''' <summary>
    ''' Also goes to ModLowLevel directly. IsConnected and returnValue come back by reference
    ''' alongside the Short status.
    ''' </summary>
    Function LeadCheckBar(ByRef IsConnected As Boolean, ByRef returnValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Return ModLowLevel.ModLeadCheckBar(IsConnected, returnValue, DataQuality, FilePath, IsPractice)
    End Function

    Public Function ComboBoxGreenOn(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxGreenOn
        Return internalMCERun.ComboBoxGreenOn(IsPractice)
    End Function

    Public Function ComboBoxGreenOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxGreenOff
        Return internalMCERun.ComboBoxGreenOff(IsPractice)
    End Function
    Public Function ComboBoxRedOn(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxRedOn
        Return internalMCERun.ComboBoxRedOn(IsPractice)
    End Function

    Public Function ComboBoxRedOff(Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.ComboBoxRedOff
        Return internalMCERun.ComboBoxRedOff(IsPractice)
    End Function

    ''' <summary>
    ''' ComboBoxSetup and ComboBoxShutDown also call ModLowLevel directly, whereas the combo-box
    ''' light switches above go through the selected implementation.
    ''' </summary>
    Function ComboBoxSetup(Optional ByRef IsPractice As Boolean = False) As Short
        Return ModLowLevel.ModComboBoxSetup(IsPractice)
    End Function

    Function ComboBoxShutDown(Optional ByRef IsPractice As Boolean = False) As Short
        Return ModLowLevel.ModComboBoxShutDown(IsPractice)
    End Function

    Public Function CaptureCapToGND(ByRef CalValue() As Single, ByRef LeadNum As Short, ByRef CapValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureCapToGND
        Return internalMCERun.CaptureCapToGND(CalValue, LeadNum, CapValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    ''' <summary>
    ''' Imbalance is computed by the selected implementation; the result comes back through IndImb
    ''' or ResImb, and the quality flag through DataQuality.
    ''' </summary>
    Public Function CalculateIndImbal(ByRef IndPH12 As Single, ByRef IndPH13 As Single, ByRef IndPH23 As Single, ByRef IndImb As Single, ByRef DataQuality As Short) As Short Implements ZenroLin.IMCERun.CalculateIndImbal
        Return internalMCERun.CalculateIndImbal(IndPH12, IndPH13, IndPH23, IndImb, DataQuality)
    End Function

    Function CalculateResImbal(ByRef ResPH12 As Single, ByRef ResPH13 As Single, ByRef ResPH23 As Single, ByRef ResImb As Single, ByRef DataQuality As Short) As Short Implements ZenroLin.IMCERun.CalculateResImbal
        Return internalMCERun.CalculateResImbal(ResPH12, ResPH13, ResPH23, ResImb, DataQuality)
    End Function

    ''' <summary>
    ''' Temperature-corrects a resistance-to-ground reading to a 40-degree base, writes each stage
    ''' to the log at FilePath, and always returns 1. At exactly 40 the reading is copied unchanged,
    ''' and only the final rounded line is logged.
    ''' </summary>
    Function CalculateResToGNDCorrected(ByRef Meg_Result As Single, ByRef Meg_Corrected As Single, ByRef AmbTemp As Single, ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short
        Dim LOGLine(0) As String

        If AmbTemp = 40 Then
            Meg_Corrected = Meg_Result

            LOGLine(0) = " , Meg_1_G    ,            , Corr Rnd'd  , " & Format$(Meg_Corrected, "####0.000") & NEWLINE(0)
            LogString(LOGLine, FilePath, 1, IsPractice)
            Return 1
        Else
            'Correct MEG for temperature.
            AmbTemp = AmbTemp * 10
            ' Together with the lines around it, this rounds AmbTemp to one decimal: 25.34 becomes
            ' 253.4, CInt gives 253, and dividing back gives 25.3. CInt rounds halves to even, so
            ' 25.25 gives 25.2. Because AmbTemp is ByRef, the caller's variable is rounded too.
            AmbTemp = CInt(AmbTemp)
            AmbTemp = AmbTemp / 10

            LOGLine(0) = " , Meg_1_G    ,            , Amb Temp    , " & Format$(AmbTemp, "##0.0") & NEWLINE(0)
            LogString(LOGLine, FilePath, 1, IsPractice)

            ' The reading is halved for every 10 degrees below 40 and doubled for every 10 above.
            ' At 30 degrees a reading of 100 becomes 100 × 2^-1 = 50, and at 50 degrees it becomes
            ' 200.
            Meg_Corrected = Meg_Result * (2 ^ ((AmbTemp - 40) / 10))

            LOGLine(0) = " , Meg_1_G    ,            , Temp Cor'd  , " & Format$(Meg_Corrected, "####0.000") & NEWLINE(0)
            LogString(LOGLine, FilePath, 1, IsPractice)

            ' The unrounded corrected value has already been logged, so the log shows the values
            ' before and after MegRoundOff.
            Meg_Corrected = MegRoundOff(Meg_Corrected, IsPractice)

            LOGLine(0) = " , Meg_1_G    ,            , Corr Rnd'd  , " & Format$(Meg_Corrected, "####0.000") & NEWLINE(0)
            LogString(LOGLine, FilePath, 1, IsPractice)
            Return 1
        End If   'AmbTemp = 40
    End Function

    ''' <summary>
    ''' Scales a phase-to-phase resistance from ambient temperature to the section's reference
    ''' temperature as Result × (234.5 + reference) / (234.5 + AmbTemp). For section 3 (reference
    ''' 25) at 40, a reading of 10 becomes 10 × 259.5 / 274.5 ≈ 9.454. Any other section (reference
    ''' 40) at 25 gives about 10.578. Nothing is logged, and it always returns 1.
    ''' </summary>
    Public Function CalculateResPhToPhCorrected(ByRef Result As Single, ByRef CorrectedResult As Single, ByRef AmbTemp As Single, ByVal belmemex_as_section_id As Integer) As Short
        Dim coldWindingTemp As Integer

        ' The Single constant is stored in an Integer; both possible values, 25 and 40, are whole
        ' numbers, so nothing is lost.
        coldWindingTemp = GetColdWindingTemperatureConstant(belmemex_as_section_id)

        CorrectedResult = Result * ((234.5 + coldWindingTemp) / (234.5 + AmbTemp))
        Return 1
    End Function

    ''' <summary>
    ''' Sections 3, 5, 19 and 21 use 25; every other id, unknown ones included, uses 40.
    ''' </summary>
    Private Function GetColdWindingTemperatureConstant(ByVal assetSectionId As Integer) As Single
        Select Case assetSectionId
            Case 3, 5, 19, 21
                Return 25
            Case Else
                Return 40
        End Select
    End Function

    Function SupplyShort(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.SupplyShort
        Return internalMCERun.SupplyShort(FilePath, IsPractice)
    End Function

    ''' <summary>
    ''' TestValue and DataQuality are typed as System.ValueType, so they reach the implementation as
    ''' boxed values passed by reference.
    ''' </summary>
    Function ContinuityCheck(ByVal LeadNum As Short, ByVal TestLimit As Single, ByRef TestValue As System.ValueType, ByRef DataQuality As System.ValueType, ByVal FilePath As String, ByRef MessageText As String, ByVal IsPractice As Boolean) As Short Implements ZenroLin.IMCERun.ContinuityCheck
        Return internalMCERun.ContinuityCheck(LeadNum, TestLimit, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    Function CaptureBarToBarResPhToPh(ByVal ResistanceMode As Short, ByRef PhToPh As Short, ByRef ScaleFactor As Single, ByRef InitialScale As String, ByRef ActualScale As String, ByRef TestValue As Single, ByRef DataQuality As Short, ByRef FilePath As String, ByRef MessageText As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.CaptureBarToBarResPhToPh
        Return internalMCERun.CaptureBarToBarResPhToPh(ResistanceMode, PhToPh, ScaleFactor, InitialScale, ActualScale, TestValue, DataQuality, FilePath, MessageText, IsPractice)
    End Function

    ''' <summary>
    ''' The parameterless form finishes with Nothing as the GMT test time and testCompleted set to
    ''' True.
    ''' </summary>
    Public Function FinishTest() As Boolean Implements ZenroLin.IMCERun.FinishTest
        Return FinishTest(Nothing, True)
    End Function

    Public Function FinishTest(gmtTestTime As String, testCompleted As Boolean) As Boolean Implements ZenroLin.IMCERun.FinishTest
        Return internalMCERun.FinishTest(gmtTestTime, testCompleted)
    End Function

    ''' <summary>
    ''' Interface form of StartTest. It routes to the four-argument overload, which derives the log
    ''' file name, site name and org site from ui.activeSelection itself, so logName, assetLocation
    ''' and assetOrgSite are not passed on.
    ''' </summary>
    Public Function StartTest(assemblyLocation As String, logName As String, TestName As String, Optional assetName As String = "", Optional assetLocation As String = "", Optional AssetUUID As String = "", Optional assetOrgSite As String = "") As Boolean Implements ZenroLin.IMCERun.StartTest
        Return StartTest(assemblyLocation, AssetUUID, TestName, assetName)
    End Function
    Public Function TurnOnEmaxTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnEmaxTestingBacklight
        Return internalMCERun.TurnOnEmaxTestingBacklight(FilePath, IsPractice)
    End Function
    Public Function TurnOnMceTestingBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnMceTestingBacklight
        Return internalMCERun.TurnOnMceTestingBacklight(FilePath, IsPractice)
    End Function
    Public Function TurnOnPowerOnBacklight(ByRef FilePath As String, Optional ByRef IsPractice As Boolean = False) As Short Implements ZenroLin.IMCERun.TurnOnPowerOnBacklight
        Return internalMCERun.TurnOnPowerOnBacklight(FilePath, IsPractice)
    End Function

    ''' <summary>
    ''' Battery status is read by the selected implementation, and its Boolean result is returned
    ''' unchanged.
    ''' </summary>
    Public Function UpdateBatteryStatus(Optional ByRef IsPractice As Boolean = False) As Boolean Implements ZenroLin.IMCERun.UpdateBatteryStatus
        Return internalMCERun.UpdateBatteryStatus(IsPractice)
    End Function
End Class
