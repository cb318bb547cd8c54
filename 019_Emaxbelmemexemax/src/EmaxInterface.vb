' Runs EMAX tests for the host program. The host first hands in the main window, the data object,
' the report, the online object and the install location through the setters. The class then
' builds the test-selection panel, and for each kind of test it captures data from the tester,
' runs the matching calculation and shows the result form. Most demand runs follow the same order:
' build an ActiveTestData from the active selection and the panel's set-up, fill in the common
' data and the set-up, look up the test location, capture, stamp the UTC time, calculate, apply
' defaults, and open the form named by the start form's Interface column. The _refs wrapper made
' in setUiRef must exist before any capture path runs. The shared hardware capabilities must be
' set, by testSelection or RunDataCapture, before an in-rush run reads them. Asset and model
' template work, chart lookup and tester discovery are passed on to helper classes.
Option Explicit On
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.common
Imports System.Drawing.Point
Imports System.Runtime.InteropServices
Imports ZenroLin.belmemex.common.asset
Imports belmemex.util


Partial Public Class EmaxInterface
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    Private Shared myInstance As EmaxInterface
    ''' <summary>
    ''' Install location given through setLocation. It is copied onto each ActiveTestData built
    ''' here, and it is passed to EmaxDefinition and to the probe settings form in the DC auto test.
    ''' </summary>
    Friend assemblyLocation As String
    Friend returnObject As Object
    ''' <summary>
    ''' Data access object, typed as Object. Calls such as getBelmeMexTestTemplate and
    ''' getTestSetupDatasetByAsset are therefore bound at run time, and a member it lacks only fails
    ''' when that call is reached.
    ''' </summary>
    Private _pdoObj As Object
    ''' <summary>
    ''' Report reference. It is only passed on to child forms by SetChildAttributes.
    ''' </summary>
    Private _reportObj As Object
    ''' <summary>
    ''' Set through setActiveTestDataRef. SetChildAttributes reads its FormSizeIsCompact flag, so it
    ''' must be assigned before any child form is prepared.
    ''' </summary>
    Private _activeTestData As ActiveTestData
    Public progressbar As frmProgressBar
    ''' <summary>
    ''' Test set-up dataset. setdsTestSetup writes it, and it is overwritten by the asset-based
    ''' RunPowerTest and by RunDCAutoTest. Whichever of these ran last decides what it holds.
    ''' </summary>
    Private _dsTestSetup As DataSet
    ''' <summary>
    ''' Online object, handed to TesterFinder when RunFindEmaxTest looks for a tester.
    ''' </summary>
    Private _onlineObj As Object
    Private _autoTestController As EmaxAutoTestFormController
    ''' <summary>
    ''' Wrapper built from the main window in setUiRef. Every capture, calculation and helper class
    ''' here takes it, so nothing that uses it works before setUiRef has run.
    ''' </summary>
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Replaced by a new controller on every testSelection call. No other member here reads it.
    ''' </summary>
    Private _testSelectController As FormTestSelectController
    Private _calcLog As CalculationLog
    ''' <summary>
    ''' Shared across all instances, so the last SetHardwareCapabilities call decides what every
    ''' caller of GetHadwareCapabilities sees. It stays Nothing until that method first runs.
    ''' </summary>
    Private Shared _hardwareCapabilities As ZenroLin.belmemex.emax.tester.IHardwareCapabilities

    ''' <summary>
    ''' Created on first use and bound to the UI held at that moment. Later runs in the same
    ''' instance write to this same log object.
    ''' </summary>
    Private ReadOnly Property CalculationLog As CalculationLog
        Get
            If _calcLog Is Nothing Then
                _calcLog = New CalculationLog(UI)
            End If
            Return _calcLog
        End Get
    End Property

    ''' <summary>
    ''' Picks the capability set from the main window's M-series flag: the M-series object when the
    ''' flag is set, the pre-M-series one otherwise. The object is stored in the shared field rather
    ''' than returned.
    ''' </summary>
    Private Sub SetHardwareCapabilities()
        If _refs.UI.ismseries Then
            _hardwareCapabilities = New ZenroLin.belmemex.emax.tester.MSeriesHardwareCapabilities
        Else
            _hardwareCapabilities = New ZenroLin.belmemex.emax.tester.PreMSeriesHardwareCapabilities
        End If
    End Sub

    ''' <summary>
    ''' Only stores the path; nothing is checked or loaded when it is set.
    ''' </summary>
    Public WriteOnly Property setLocation As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Calls the base class first so that the UI property used by the run methods is set, then
    ''' rebuilds _refs from the same window object. The two stay consistent only if the window is
    ''' always changed through this method.
    ''' </summary>
    Public Overloads Sub setUiRef(ByRef ui_object As Object)
        MyBase.setUiRef(ui_object)
        _refs = ReferenceObjects.CreateReferenceObject(ui_object)
    End Sub

    ''' <summary>
    ''' Stores the data object that each run copies onto its ActiveTestData and queries for
    ''' templates and set-up datasets.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo_object As Object)
        _pdoObj = pdo_object
    End Sub

    Public WriteOnly Property setReportRef As Object
        Set(ByVal value As Object)
            _reportObj = value
        End Set
    End Property

    Public WriteOnly Property setTestSelectionRef As FormTestSelectController
        Set(value As FormTestSelectController)
        End Set
    End Property

    ''' <summary>
    ''' The EMAX set-up panel of the main program's test selection (which takes its PanelMain, fills it with
    ''' forminitialize(UI, test set-up) and saves the set-up it edits): a new one each call, on the simplified
    ''' or the classic view as the main window runs. The panel reads the tester's capabilities, set here from the
    ''' signed-in main window (P-series or M-series). The panel is kept: the selection's Test button runs its test on it.
    ''' </summary>
    Public Function testSelection() As FormTestSelectController
        SetHardwareCapabilities()
        If _refs.UI.RunningInSimplified() Then
            _testSelectController = New FormTestSelectController(New FormTestSelectSimple)
        Else
            _testSelectController = New FormTestSelectController(New FormTestSelectOriginal)
        End If
        Return _testSelectController
    End Function

    Public Function GetTestSelectionRef() As FormTestSelectController
        Debug.DisplayError(New Exception("Attempting to get the test selection in EmaxInterface which no longer exists"), "")
    End Function

    ''' <summary>
    ''' Stores the test data that SetChildAttributes applies to each child form and reads for the
    ''' compact-size choice.
    ''' </summary>
    Public WriteOnly Property setActiveTestDataRef As ActiveTestData
        Set(ByVal value As ActiveTestData)
            _activeTestData = value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites the shared set-up dataset. A later asset-based power test or DC auto test
    ''' replaces this value again.
    ''' </summary>
    Public WriteOnly Property setdsTestSetup As DataSet
        Set(ByVal value As DataSet)
            _dsTestSetup = value
        End Set
    End Property

    ''' <summary>
    ''' Kept only for RunFindEmaxTest, which passes it to the tester finder.
    ''' </summary>
    Public WriteOnly Property setOnline As Object
        Set(value As Object)
            _onlineObj = value
        End Set
    End Property

    'Run power test as part of the pre emax import
    Public Function RunPreEmaxPowerTest(ByRef test_select_controller As FormTestSelectController, use_test_setup_dataset As Boolean, Optional ByVal test_setup_dataset As DataSet = Nothing) As Boolean
        Dim power_test As New PowerTest(test_select_controller, _refs)
        Dim mtap_connected As Boolean = False

        If test_select_controller.UsingMTapPT Then
            'no need to bug them if they do not have an M Cir or M Tap connected
            mtap_connected = Mtap.IsConnected(_refs.GetComponentRef("MCIRunM"))
        End If

        'RunPreEmaxAutoPowerTest
        Return power_test.RunPreEmaxAutoPowerTest(use_test_setup_dataset, test_setup_dataset, mtap_connected)
    End Function

    'Run power test before the simplified GUI's EMAX auto test, on the set-up it hands over (its M Tap choice as the auto test's capture takes it)
    Public Function RunPreEmaxPowerTest(test_setup As ITestSetup) As Boolean
        Dim power_test As New PowerTest(Nothing, _refs)
        Return power_test.RunPreEmaxAutoPowerTest(True, test_setup.TestSetupDS, CType(test_setup, ZenroLin.Emax.Test.BaseEmaxTestSetup).UseMtap2Voltage)
    End Function

    'Whether an M Tap is on the tester, for the simplified GUI's stand-alone auto test
    Public Function IsTesterConnectedToMtap() As Boolean
        ' Asks Mtap whether the tester reached through the "MCIRunM" component has an M Tap
        ' attached.
        Return Mtap.IsConnected(_refs.GetComponentRef("MCIRunM"))
    End Function

    'Capture and calculate the simplified GUI's test by its set-up type; the AC auto test gives its capture (AutoTestCapture.RunTest), its four tests saved
    Public Function RunDataCapture(test_setup As ITestSetup, verify_pre_test_mtap_linking As Boolean) As ActiveTestData
        SetHardwareCapabilities() 'the simplified GUI opens no test selection panel (testSelection), and the in-rush calculation reads them
        Dim capture As New EmaxDataCapture(_refs)
        ' Select Case True tries the cases from top to bottom and takes the first TypeOf that
        ' matches. A set-up type that derives from another listed type must therefore appear above
        ' that base type, or it is routed to the base type's capture.
        Select Case True
            Case TypeOf test_setup Is ZenroLin.Emax.Test.PowerTestSetup : Return capture.Power(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.DCPowerTestSetup : Return capture.DCPower(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.DemodTestSetup : Return capture.Demod(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.RotorEvaluationTestSetup : Return capture.RotorEval(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.InRushTestSetup : Return capture.InRush(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.EccentricityTestSetup : Return capture.Eccentricity(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.DCCurrentAnalysisTestSetup : Return capture.DCCurrentAnalysis(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.DriveInputTestSetup : Return capture.DriveInput(test_setup)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.DCInRushTestSetup : Return capture.DCInRush(test_setup)
            ' The DC auto test gets its own capture object built from the set-up, and is told the
            ' set-up's test name.
            Case TypeOf test_setup Is ZenroLin.Emax.Test.DCEmaxAutoTestSetup : Return New DCAutoTestCapture(test_setup, _refs).RunDCAutoTest(test_setup.TestName)
            Case TypeOf test_setup Is ZenroLin.Emax.Test.EmaxAutoTestSetup : Return New AutoTestCapture(test_setup, _refs).RunTest()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs the panel's power test on the first start-form row. PowerTest does the capture, the
    ''' calculation and the display itself.
    ''' </summary>
    Public Sub RunPowerTest(ByRef test_select_controller As FormTestSelectController)
        Dim start_form As DataRow = test_select_controller.StartForm(0)
        Dim power_test As New PowerTest(test_select_controller, _refs)
        power_test.RunPowerTest(start_form)
    End Sub

    'Actually do not think that the interface should run a power test. It should not be this complicated. This should support calling in the TestFinder, testing properly and making sure that the capture and calculation are successful. Data should then be returned. No assumptions abou displaying. However, this was kind of what the case (Pdo) statement was doing for the other hardware interfaces.
    ' However, should we create another interface for RIM hardware in which it talks directly with the RIM hardware. Do not think that class is called RIMHardwareCapture is nota fully fledged interface.
    Public Function RunPowerTest(test_select_controller As FormTestSelectController, asset_UUID As String, asset_org_site As String) As ActiveTestData
        Dim power_test As New PowerTest(test_select_controller, _refs)
        _dsTestSetup = _refs.Pdo.getTestSetupDatasetByAsset(asset_org_site, asset_UUID)
        Dim mtap_connected = Mtap.IsConnected(_refs.GetComponentRef("MCIRunM"))
        Return power_test.RunPowerTestInternal("PowerPhasor", "Power", _dsTestSetup, True, BelmemexTestTypes.PowerTest, CaptureDesign.ACPowerSix, mtap_connected)

    End Function

    ''' <summary>
    ''' Returns Nothing when there is no test data. Otherwise it first tries the power phasor form,
    ''' built with a fresh ReferenceObjects wrapper from UI rather than _refs. Any exception while
    ''' building or initializing that form is ignored, and the form is then looked up by interface
    ''' name instead.
    ''' </summary>
    Public Function GetPowerTestDisplay(active_test_data As ActiveTestData, interface_name As String) As Form
        If active_test_data Is Nothing Then
            Return Nothing
        End If
        Try
            Dim form = New PowerPhasorForm(ReferenceObjects.CreateReferenceObject(UI), active_test_data)
            form.FormInitialize()
            Return form
        Catch
            'do nothing. Just try the other approach
        End Try

        Return FormInitializer.InitForm(active_test_data, interface_name)
    End Function

    ''' <summary>
    ''' DC power counterpart of RunPowerTest. It also takes only the first start-form row.
    ''' </summary>
    Public Sub RunDCPower(ByRef test_select_controller As FormTestSelectController)
        Dim start_form As DataRow = test_select_controller.StartForm(0)
        Dim power_test As New PowerTest(test_select_controller, _refs)
        power_test.RunDCPower(start_form)
    End Sub

    ''' <summary>
    ''' Demand demodulation run from the panel. It assembles the test data, captures, calculates the
    ''' spectrum and shows the form, then asks the user to verify the speed on that form. Failed
    ''' captures and calculations leave without a message from this method.
    ''' </summary>
    Friend Sub RunDemodTest(ByRef test_select_controller As FormTestSelectController)
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            ' Form name used later by FormInitializer.InitForm to choose the result form.
            Dim interface_name As String = start_form.Item("Interface")
            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
            atd.com.m_TestName = UI.activeSelection.test.test_name
            atd.com.controlDefTestName = start_form.Item("name")
            atd.com.m_Mode = Mode.demand
            atd.com.m_IsTestSaved = False
            atd.com.dsTestSetup = test_select_controller.Test_SetUp
            ' The template is fetched from the test type, the asset section, the asset UUID and
            ' the asset org site of the active selection.
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
            Dim active_test_data_retriever As New ATDRetriever(_refs)
            ' Runs before the speed copy and the location lookup below, both of which read fields
            ' of atd.com.
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)
            ' Copies the common nameplate speed onto the demodulation section before the capture
            ' and calculation use it.
            atd.demod.NPOperatingSpeed = atd.com.m_NPSpeed
            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
            Dim dsTestSetup = test_select_controller.Test_SetUp
            ' Builds a filter from the test type and the asset section, both quoted. For type 7
            ' and section 3 the filter is "test_type_id = '7' and belmemex_as_sect_id = '3'". The
            ' first matching row gives the location id, and no match leaves it at 0.
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)

            ' The capture runs with argument 1. A failed capture ends the run before the log, the
            ' time stamp or any form is set up.
            If Not (ref_Test.DemodCapture(atd, 1)) Then

                Exit Sub
            End If

            ' The calculation log is set up only after a good capture here. The in-rush runs set
            ' it up before capturing.
            CalculationLog.SetupCalculationLog(atd)

            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

            Dim ref_Calc As New calculations.Demod(ReferenceObjects.CreateReferenceObject(UI), atd, Nothing)

            ' Leaves without showing a form when the spectrum cannot be calculated.
            If Not ref_Calc.CalcSpectrum(True, False, Nothing, False) Then
                Exit Sub
            End If

            CalculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph")

            ' The form is handled as Object, so show and UpdateSpeedOnGui are late-bound calls
            ' that fail at run time if the chosen form lacks them.
            Dim DemodSpec As Object = FormInitializer.InitForm(atd, interface_name)
            DemodSpec.show() ' remove once form displays constants


            ' The form is shown before the speed is verified because UserVerifySpeed is given that
            ' form. The verified speed is stored and then pushed back onto the form.
            atd.demod.Speed = ref_Calc.UserVerifySpeed(DemodSpec)
            DemodSpec.UpdateSpeedOnGui()

            ' Flagged only after the speed is settled, and before the defaults are applied.
            atd.demod.Spec.LoadedOnceBefore = True
            EmaxCalculations.SetDefaultValues(atd)
            ' Points the main window's log time at this test's stored time and then refreshes the
            ' window.
            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Demand in-rush run from the panel. Unlike the demodulation run it copies the trigger level
    ''' and the capture type from the panel, sets up the log before capturing, and may switch to the
    ''' six-channel form.
    ''' </summary>
    Friend Sub RunInRushTest(ByRef test_select_controller As FormTestSelectController)
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            Dim interface_name As String = start_form.Item("Interface")
            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
            atd.com.m_TestName = UI.activeSelection.test.test_name
            atd.com.controlDefTestName = start_form.Item("name")
            atd.com.m_Mode = Mode.demand
            atd.com.dsTestSetup = test_select_controller.Test_SetUp
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
            atd.inrush.TriggerCurrent = test_select_controller.TriggerCurrentLevel
            atd.inrush.CaptureType = test_select_controller.CaptureType
            ' The potential transformer, phase angle, phase configuration and missing currents are
            ' only copied when the shared capabilities support six-channel in-rush.
            ' GetHadwareCapabilities must already be set, or this line fails on Nothing.
            If GetHadwareCapabilities.SupportsSixChannelInrush Then
                ' The panel's potential transformer text is parsed in the invariant culture, so
                ' the stored number does not depend on the user's decimal separator.
                atd.inrush.PotentialTransformer = MultiLang.ParseNumberToInvariantCulture(test_select_controller.PotentialTransformer)
                atd.inrush.PhaseAngle = test_select_controller.PhaseConfigAngle
                atd.inrush.PhaseConfiguration = test_select_controller.PhaseConfiguration
                atd.inrush.MissingCurrents = test_select_controller.PhaseConfigMissing
            End If
            atd.com.m_IsTestSaved = False

            Dim active_test_data_retriever As New ATDRetriever(_refs)
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)

            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
            Dim dsTestSetup = test_select_controller.Test_SetUp
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)

            ' Set up before the capture, so a failed capture still leaves the log prepared for
            ' this test data.
            CalculationLog.SetupCalculationLog(atd)

            If Not (ref_Test.InRushCapture(atd, 1)) Then

                Exit Sub
            End If

            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)


            Dim ref_Calc As New calculations.InRush(_refs, atd)

            ' Calculates with argument 1 as the sample-rate choice, the same value given to the
            ' capture. A false result ends the run without a form.
            If Not (ref_Calc.CalcSpectrum(False, 1, False, Nothing, False)) Then
                Exit Sub
            End If

            EmaxCalculations.SetDefaultValues(atd)

            ' A six-channel waveform capture overrides the start form's interface name. Every
            ' other capture type keeps the form named on the start form.
            If atd.inrush.CaptureType = eInRushCaptureType.SixChannelWaveform Then
                interface_name = "InRushSpectrumSixChannel"
            End If

            CalculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph")
            Dim InRushSpec As Object = FormInitializer.InitForm(atd, interface_name)

            InRushSpec.show() 'remove once form displays constants
            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()
        Catch ex As Exception
            ' Shows the error with this method's name and rethrows it, so the caller sees the
            ' failure too.
            Debug.DisplayError(ex, "in EmaxInterface.RunInRushTest")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Drive-input start-up in-rush run. It takes the same steps, capture and calculation as
    ''' RunInRushTest, including the six-channel handling and the form switch, and differs only in
    ''' the name shown with an error.
    ''' </summary>
    Friend Sub RunDriveInputInRushStartUpTest(ByRef test_select_controller As FormTestSelectController)
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            Dim interface_name As String = start_form.Item("Interface")
            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
            atd.com.m_TestName = UI.activeSelection.test.test_name
            atd.com.controlDefTestName = start_form.Item("name")
            atd.com.m_Mode = Mode.demand
            atd.com.dsTestSetup = test_select_controller.Test_SetUp
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
            atd.inrush.TriggerCurrent = test_select_controller.TriggerCurrentLevel
            atd.inrush.CaptureType = test_select_controller.CaptureType
            If GetHadwareCapabilities.SupportsSixChannelInrush Then
                atd.inrush.PotentialTransformer = MultiLang.ParseNumberToInvariantCulture(test_select_controller.PotentialTransformer)
                atd.inrush.PhaseAngle = test_select_controller.PhaseConfigAngle
                atd.inrush.PhaseConfiguration = test_select_controller.PhaseConfiguration
                atd.inrush.MissingCurrents = test_select_controller.PhaseConfigMissing
            End If
            atd.com.m_IsTestSaved = False

            Dim active_test_data_retriever As New ATDRetriever(_refs)
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)

            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
            Dim dsTestSetup = test_select_controller.Test_SetUp
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)

            CalculationLog.SetupCalculationLog(atd)

            If Not (ref_Test.InRushCapture(atd, 1)) Then

                Exit Sub
            End If

            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

            Dim ref_Calc As New calculations.InRush(_refs, atd)

            If Not (ref_Calc.CalcSpectrum(False, 1, False, Nothing, False)) Then
                Exit Sub
            End If

            EmaxCalculations.SetDefaultValues(atd)

            If atd.inrush.CaptureType = eInRushCaptureType.SixChannelWaveform Then
                interface_name = "InRushSpectrumSixChannel"
            End If

            CalculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph")
            Dim InRushSpec As Object = FormInitializer.InitForm(atd, interface_name)

            InRushSpec.show() 'remove once form displays constants
            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "in EmaxInterface.RunDriveInputInRushStartUpTest")
            Throw ex
        End Try
    End Sub

    '--------------------------------------------------------------------------------------------
    'Purpose: Controls the flow and processing of a RotEval Current Waveform capture. Note: it does not setup any forms. Utilized by the rotorevaluation routine
    'Inputs: test selected on the pseudo form
    Friend Function RunRotorEvalTestOnly(ByRef i_test_setup As ITestSetup) As ActiveTestData
        Try

            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = i_test_setup.TestType
            atd.com.m_TestName = i_test_setup.TestName
            atd.com.m_Mode = Mode.demand
            atd.com.m_IsTestSaved = False
            atd.com.dsTestSetup = i_test_setup.TestSetupDS
            ' The test type and the asset section type are converted to Integer for the template
            ' lookup. The asset comes from the set-up's selection identification.
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(CType(i_test_setup.TestType, Integer), CType(i_test_setup.AssetSectionType, Integer), i_test_setup.SelectionIdentification.AssetUUID, i_test_setup.SelectionIdentification.AssetOrgSite)
            Dim active_test_data_retriever As New ATDRetriever(_refs)
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)

            ' No panel is given, so the set-up dataset is passed explicitly as the third argument.
            Dim get_test_setup As New GetTestSetup(Nothing)
            get_test_setup.getTestSetUp(atd, i_test_setup.TestType, i_test_setup.TestSetupDS)
            Dim dsTestSetup = i_test_setup.TestSetupDS
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)
            ' A failed capture returns the partly filled object before the log and the time stamp
            ' are set.
            If Not (ref_Test.RotEvalCurrentCapture(atd, 1)) Then
                Return atd
            End If
            CalculationLog.SetupCalculationLog(atd)
            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, i_test_setup.TestType)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

            Dim ref_Calc As New calculations.RotEval(_refs, atd)
            Dim displayData As Boolean = False


            ' Calculates with argument 1. A failure returns the object without the defaults or the
            ' graph log entry.
            If Not (ref_Calc.CalcSpectrum(True, False, 1)) Then

                Return atd

            End If

            EmaxCalculations.SetDefaultValues(atd)

            CalculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph")
            Return atd
        Catch ex As Exception
            Debug.DisplayError(ex, "in EmaxInterface.RunCurrentTest")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Demand rotor evaluation current run from the panel. It captures and calculates with argument
    ''' 1, applies the defaults and shows the form named on the start form.
    ''' </summary>
    Friend Sub RunCurrentTest(ByRef test_select_controller As FormTestSelectController)
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            Dim interface_name As String = start_form.Item("Interface")
            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
            atd.com.m_TestName = UI.activeSelection.test.test_name
            atd.com.controlDefTestName = start_form.Item("name")
            atd.com.m_Mode = Mode.demand
            atd.com.m_IsTestSaved = False
            atd.com.dsTestSetup = test_select_controller.Test_SetUp
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
            Dim active_test_data_retriever As New ATDRetriever(_refs)
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)

            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
            Dim dsTestSetup = test_select_controller.Test_SetUp
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)

            ' Capture with argument 1. On failure the run ends without a form or a log entry.
            If Not (ref_Test.RotEvalCurrentCapture(atd, 1)) Then

                Exit Sub
            End If

            CalculationLog.SetupCalculationLog(atd)

            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

            Dim ref_Calc As New calculations.RotEval(ReferenceObjects.CreateReferenceObject(UI), atd)
            Dim displayData As Boolean = False

            ' Spectrum calculation with argument 1. On failure nothing is shown.
            If Not (ref_Calc.CalcSpectrum(True, False, 1)) Then

                Exit Sub
            End If

            EmaxCalculations.SetDefaultValues(atd)

            CalculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph")
            Dim RotEvalSpec As Object = FormInitializer.InitForm(atd, interface_name)

            RotEvalSpec.show() ' remove once form displays constants

            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "in EmaxInterface.RunCurrentTest")
            Throw ex
        End Try

    End Sub


    '--------------------------------------------------------------------------------------------
    'Purpose: Controls the flow and processing of a Eccentricy test.
    'Inputs: test selected on the pseudo form
    Friend Sub RunEccenTest(ByRef test_select_controller As FormTestSelectController)
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            Dim interface_name As String = start_form.Item("Interface")

            ' Must be set before ThreadEccenTest, which fills this object rather than creating its
            ' own.
            atd = New ActiveTestData
            atd.com.controlDefTestName = start_form.Item("name")
            ' False means either the capture or the calculation failed. In both cases no form is
            ' shown.
            Dim results As Boolean = ThreadEccenTest(test_select_controller)

            If Not results Then
                Exit Sub
            End If


            CalculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph")
            Dim EccenSpec As Object = FormInitializer.InitForm(atd, interface_name)
            EccenSpec.show()

            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "in EmaxInterface.RunEccenTest")
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' Fills the shared atd from the active selection and the panel, captures eccentricity current,
    ''' calculates the spectrum and applies the defaults. Returns False from the capture or the
    ''' calculation, whichever fails first, and True only when both succeed.
    ''' </summary>
    Private Function ThreadEccenTest(ByRef test_select_controller As FormTestSelectController) As Boolean
        Dim displayData As Boolean
        atd.setUiRef(UI)
        atd.assemblyLocation = assemblyLocation
        atd.setpdoRef(_pdoObj)
        atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
        atd.com.m_TestName = UI.activeSelection.test.test_name
        atd.com.m_Mode = Mode.demand
        atd.com.m_IsTestSaved = False
        atd.com.dsTestSetup = test_select_controller.Test_SetUp
        atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
        Dim active_test_data_retriever As New ATDRetriever(_refs)
        active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)
        Dim get_test_setup As New GetTestSetup(test_select_controller)
        get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
        Dim dsTestSetup = test_select_controller.Test_SetUp
        Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
        If rows.Length > 0 Then
            atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
        Else
            atd.com.m_testLocItemID = 0
        End If

        Dim ref_Test As New ClsTest(_refs)
        ' Unlike the other captures, this one takes no sample-rate argument.
        displayData = ref_Test.EccenCurrentCapture(atd)
        If Not (displayData) Then
            Return displayData
        End If
        CalculationLog.SetupCalculationLog(atd)
        Dim datet As Date = Now.ToUniversalTime
        'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
        'Time is not coming properly from the MSeries hardware
        atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
        atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

        Dim ref_Calc As New calculations.Eccen(ReferenceObjects.CreateReferenceObject(UI), atd)
        ' The calculation's result becomes this method's return value when it fails, so the caller
        ' only learns that a step failed, not which one.
        displayData = ref_Calc.CalcSpectrum(True, False, False, False, Nothing)
        If Not (displayData) Then
            Return displayData
        End If

        EmaxCalculations.SetDefaultValues(atd)

        Return displayData


    End Function

    ''' <summary>
    ''' Runs the AC auto test with argument 1 and, on success, shows the results from the four
    ''' ActiveTestData objects the AutoTest holds. An exception is shown to the user and not
    ''' rethrown.
    ''' </summary>
    Friend Function RunAutoTest(ByRef test_select_controller As FormTestSelectController, ByRef selection As String, Optional ByVal is_scheduled As Integer = 0) As Boolean
        Try
            ' Wait cursor for the whole run. The Finally below restores the default cursor on
            ' success, failure and exception alike.
            _refs.UI.SetCursorToWait()

            Dim is_successful As Boolean
            Dim auto_test As New AutoTest(test_select_controller, _refs)
            is_successful = auto_test.RunTest(selection, 1)
            If is_successful Then
                'Assume that the display will work. Will add error catch and indicate whether there was an error in the future
                Dim auto_test_display As New AutoTestDisplay(_refs)
                ' Results are passed in the order rotor evaluation, power, eccentricity,
                ' demodulation, with the selected forms from the panel.
                auto_test_display.DisplayTestResults(selection, test_select_controller.SelectedForms, auto_test.RotEvalATD, auto_test.PowerATD, auto_test.EccenATD, auto_test.DemodATD)
                Return True
            End If

            Return False

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            _refs.UI.SetToDefaultCursor()
        End Try

    End Function

    ''' <summary>
    ''' DC auto test. It captures drive data once, derives a rotor-evaluation record (driveTwoAtd)
    ''' and a power record (driveOneAtd) from it, calculates and saves each one, warns about any
    ''' record that did not save, and shows both. It returns False when definitions, capture or a
    ''' calculation fail.
    ''' </summary>
    Friend Function RunDCAutoTest(ByRef test_select_controller As FormTestSelectController, ByRef selection As String, Optional ByVal is_scheduled As Integer = 0) As Boolean
        Dim TestStatusForm As FormTestStatus = Nothing
        Try
            ' Both sides are lowercased, so the selection match ignores case. Any other selection
            ' uses the panel's set-up, while these two load the asset's set-up by UUID and org
            ' site.
            If selection.ToLower <> "AutoFaultZones".ToLower And selection.ToLower <> "AutoTestXMLResults".ToLower Then 'AutoFaultZones and AutoTestXMLResults run are run against historical data. We will collect the current dataset
                _dsTestSetup = test_select_controller.Test_SetUp
            Else
                'add forms for 'select probe settings'
                Dim asset_org_site As String = UI.activeSelection.asset.asset_org_site
                Dim asset_UUID As String = UI.activeSelection.asset.asset_UUID
                _dsTestSetup = _pdoObj.getTestSetupDatasetByAsset(asset_org_site, asset_UUID)
                ' When no calibration value is found for the auto test, the user picks probe
                ' settings in a modal dialog. Cancel leaves through Exit Function, which returns
                ' False.
                If Not PreModularCalValues.findCalValueForAuto(_dsTestSetup, assemblyLocation, UI) Then
                    'open form
                    Dim selProbeSettngs As New FormSelectProbeSettings(_refs)
                    selProbeSettngs.setUiRef(UI)
                    selProbeSettngs.setpdoRef(_pdoObj)
                    selProbeSettngs.setAssemblyLocation = assemblyLocation
                    selProbeSettngs.FormInitialize(_dsTestSetup)
                    selProbeSettngs.StartPosition = FormStartPosition.CenterScreen
                    If selProbeSettngs.ShowDialog() = DialogResult.Cancel Then
                        Exit Function
                    End If

                End If
            End If

            Dim testClass As New ClsTest(_refs)
            Dim select_Atd As New ActiveTestData
            select_Atd.com.WyeConnection = True
            select_Atd.assemblyLocation = assemblyLocation
            select_Atd.setUiRef(UI)
            Dim belmemexRotEvalArray As Integer() = Nothing
            Dim belmemexPowerArray As Integer() = Nothing
            Dim belmemexDemodArray As Integer() = Nothing
            Dim belmemexInrushArray As Integer() = Nothing
            ' These two ids serve three purposes: the definition lookups, the tech summary row
            ' filters, and the test types stored on the two records.
            Dim liveDataPowerTestID As Byte = 19
            Dim liveDataRotorTestID As Byte = 20
            Dim rawDataFoundRemember As Boolean
            Dim samplingFrequency, samplingFrequencyFactor, rotEvalSamplingFrequency, inrushSamplingFrequency As Single
            Dim sampleNumber As Long
            Dim numSampPts As Int32
            Dim samplingFrequencyRemember, samplingFrequencyFactorRemember, samplingNumberRemember As Single
            Dim EmaxDef1 As New EmaxDefinition(select_Atd.assemblyLocation)
            Dim driveVals(,) As String = Nothing
            Dim driveIDList() As String = {"11", "13", "14", "15"}
            Dim SampRate As Short
            ' GetTestDefArray is given the four drive ids and the driveVals array. A False result
            ' stops the run before any capture.
            rawDataFoundRemember = EmaxDef1.GetTestDefArray(driveVals, driveIDList)
            If Not rawDataFoundRemember Then
                Return False
            End If
            ' Definition lookups for the power id and the rotor id. Their sample-number and factor
            ' variables are used later on the power and rotor records.
            EmaxDef1.GetTestDef(liveDataPowerTestID, sampleNumber, samplingFrequencyFactor, "")
            EmaxDef1.GetTestDef(liveDataRotorTestID, samplingNumberRemember, samplingFrequencyFactorRemember, "")
            ' The capture length defaults to 60 points. When the set-up has a row matching this
            ' filter, the first row's data_value replaces the default.
            Dim numDriveInputDeftSeldrows = _dsTestSetup.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND test_type_id='18'")
            numSampPts = 60
            If numDriveInputDeftSeldrows.Length > 0 Then
                numSampPts = CType(numDriveInputDeftSeldrows(0).Item("data_value"), Integer)
            End If
            ' The same sample rate of 2 is passed to AutoCapture, to the rotor spectrum
            ' calculation and to the power calculation.
            SampRate = 2
            ' The rotor record is later built from belmemexDemodArray with the "Remember"
            ' frequency, number and factor. The power record is built from belmemexPowerArray with
            ' samplingFrequency, sampleNumber and samplingFrequencyFactor. The in-rush and
            ' rotor-evaluation outputs of the capture are not used further here.
            rawDataFoundRemember = testClass.AutoCapture(driveVals, numSampPts, belmemexPowerArray, samplingFrequency, belmemexRotEvalArray, rotEvalSamplingFrequency, belmemexInrushArray, inrushSamplingFrequency, belmemexDemodArray, samplingFrequencyRemember, samplingNumberRemember, samplingFrequencyFactorRemember, select_Atd, is_scheduled, SampRate)
            If Not rawDataFoundRemember Then
                Return False
            End If
            ' The status form is shown after a good capture. DoEvents and Refresh let it paint
            ' before the calculations and saves block the UI thread.
            TestStatusForm = New FormTestStatus
            TestStatusForm.ShowInTaskbar = True
            TestStatusForm.Show()
            TestStatusForm.BringToFront()
            Application.DoEvents()
            UI.Refresh()
            ' The power test is saved a second after the current test: they share measurement
            ' locations, whose events are keyed by location and time.
            Dim date_time = Now.ToUniversalTime()
            ' Tech summary rows for the selected asset. These supply each record's test name and
            ' asset section.
            Dim emaxDS As DataSet = _pdoObj.getBelmeMexTechSummaryByAssetList(UI.activeSelection.Test.asset_UUID)

            Dim derivedEmaxDriveOneTestName As String
            Dim derivedEmaxDriveTwoTestName As String

            ' Only the first row for each id is used. If the summary has no row for an id, the (0)
            ' index throws, and the Catch shows and rethrows the error.
            Dim emaxRows = emaxDS.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & liveDataPowerTestID)
            derivedEmaxDriveOneTestName = emaxRows(0)("test_name")
            emaxRows = emaxDS.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & liveDataRotorTestID)
            derivedEmaxDriveTwoTestName = emaxRows(0)("test_name")

            Dim driveOneAtd As New ActiveTestData
            Dim driveTwoAtd As New ActiveTestData
            Dim isDriveOneSaved As Boolean
            Dim isDriveTwoSaved As Boolean
            driveOneAtd.com.m_IsTestSaved = False
            driveTwoAtd.com.m_IsTestSaved = False
            driveOneAtd.com.isAutoTest = True
            driveTwoAtd.com.isAutoTest = True
            driveOneAtd.com.FormSizeIsCompact = True
            driveTwoAtd.com.FormSizeIsCompact = True
            Dim test_loc_item_id As Short = 0
            ' The location id is taken from the first row with test type '18', and is 0 when there
            ' is none. Both records get the same id.
            Dim autoTestDrvRows() = _dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '18'")
            If autoTestDrvRows.Length > 0 Then
                test_loc_item_id = CType(autoTestDrvRows(0).Item("test_loc_item_id"), Short)
            End If
            driveOneAtd.com.m_testLocItemID = test_loc_item_id
            driveTwoAtd.com.m_testLocItemID = test_loc_item_id

            emaxRows = emaxDS.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & liveDataRotorTestID)
            ' The active selection's section fields are overwritten with the rotor row before the
            ' rotor template fetch and save. They are overwritten again with the power row further
            ' down, so the selection keeps the power values after the run.
            UI.activeSelection.test.belmemex_as_sect_id = emaxRows(0).Item("belmemex_as_sect_id")
            UI.activeSelection.test.tech_type_id = 2
            UI.activeSelection.test.belmemex_as_sect_name = emaxRows(0).Item("belmemex_as_sect_name")
            UI.activeSelection.test.belmemex_class_name = emaxRows(0).Item("belmemex_class_name")
            '-------------------Setup Sections to run calcs from RotorEvaluation data----------------------------------------------------------
            driveTwoAtd.setUiRef(UI)
            driveTwoAtd.assemblyLocation = assemblyLocation
            driveTwoAtd.setpdoRef(_pdoObj)
            driveTwoAtd.RotEval.SampNum = samplingNumberRemember
            driveTwoAtd.RotEval.SampFreq = samplingFrequencyRemember
            driveTwoAtd.RotEval.SampFreqFactor = samplingFrequencyFactorRemember
            driveTwoAtd.RotEval.rawData = belmemexDemodArray
            ' The rotor record is stamped at date_time and the power record one second later. Both
            ' display times use date_time without that extra second.
            driveTwoAtd.com.m_GMTTestDateTime = General.convertTestDateTime(date_time, liveDataRotorTestID)
            driveTwoAtd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(date_time)
            driveTwoAtd.com.m_TestTypeId = CType(liveDataRotorTestID, BelmemexTestTypes)
            driveTwoAtd.com.m_TestName = derivedEmaxDriveTwoTestName
            ' Both records take the data quality that AutoCapture left on select_Atd.
            driveTwoAtd.com.m_TestDataQuality = select_Atd.com.m_TestDataQuality

            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(driveTwoAtd, liveDataRotorTestID, _dsTestSetup)
            driveTwoAtd.com.dsTestSetup = _dsTestSetup
            driveTwoAtd.com.m_Mode = Mode.demand
            Dim active_test_data_retriever As New ATDRetriever(_refs)

            active_test_data_retriever.GetCommonActiveData(driveTwoAtd, Nothing, False)
            driveTwoAtd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(liveDataRotorTestID,
                                UI.activeSelection.test.belmemex_as_sect_id,
                                UI.activeSelection.asset.asset_UUID,
                                UI.activeSelection.asset.asset_org_site)
            CalculationLog.SetupCalculationLog(driveTwoAtd)
            Dim ref_Calc As New calculations.RotEval(ReferenceObjects.CreateReferenceObject(UI), driveTwoAtd)
            ' A failed rotor calculation returns False before the power record is built. The
            ' status form is still disposed in Finally.
            Dim displayData = ref_Calc.CalcSpectrum(True, False, SampRate)
            If Not displayData Then

                Return False
            Else
                EmaxCalculations.SetDefaultValues(driveTwoAtd)
                Dim save As New SaveRotorEvaluationData(driveTwoAtd)
                ' A failed save does not stop the run. It only leaves isDriveTwoSaved False, so
                ' the record is named in the warning below.
                If save.Save(False, Nothing, True) Then
                    isDriveTwoSaved = True
                    driveTwoAtd.com.m_IsTestSaved = True
                End If
            End If

            emaxRows = emaxDS.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & liveDataPowerTestID)
            UI.activeSelection.test.belmemex_as_sect_id = emaxRows(0).Item("belmemex_as_sect_id")
            UI.activeSelection.test.tech_type_id = 2

            UI.activeSelection.test.belmemex_as_sect_name = emaxRows(0).Item("belmemex_as_sect_name")
            UI.activeSelection.test.belmemex_class_name = emaxRows(0).Item("belmemex_class_name")
            driveOneAtd.setUiRef(UI)
            driveOneAtd.assemblyLocation = assemblyLocation
            driveOneAtd.setpdoRef(_pdoObj)
            driveOneAtd.power.SampNum = sampleNumber
            driveOneAtd.power.SampFreq = samplingFrequency
            driveOneAtd.power.SampFreqFactor = samplingFrequencyFactor
            driveOneAtd.power.RawData = belmemexPowerArray
            driveOneAtd.com.m_GMTTestDateTime = General.convertTestDateTime(date_time.AddSeconds(1), liveDataPowerTestID)
            driveOneAtd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(date_time)
            driveOneAtd.com.m_TestTypeId = CType(liveDataPowerTestID, BelmemexTestTypes)
            driveOneAtd.com.m_TestName = derivedEmaxDriveOneTestName
            driveOneAtd.com.m_TestDataQuality = select_Atd.com.m_TestDataQuality


            get_test_setup.getTestSetUp(driveOneAtd, liveDataPowerTestID, _dsTestSetup)
            driveOneAtd.com.dsTestSetup = _dsTestSetup
            ' The power record's phase configuration is fixed at 1 rather than read from the
            ' set-up.
            driveOneAtd.power.PhaseConfiguration = 1
            driveOneAtd.com.m_Mode = Mode.demand
            active_test_data_retriever.GetCommonActiveData(driveOneAtd, Nothing, False)
            driveOneAtd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(liveDataPowerTestID,
                                UI.activeSelection.test.belmemex_as_sect_id,
                                UI.activeSelection.asset.asset_UUID,
                                UI.activeSelection.asset.asset_org_site)
            CalculationLog.SetupCalculationLog(driveOneAtd)
            Dim ref_PowerCalc As New calculations.Power(ReferenceObjects.CreateReferenceObject(UI), driveOneAtd)
            displayData = ref_PowerCalc.CalcPower(True, SampRate)

            ' When the power calculation fails, False is returned, but a rotor record saved above
            ' stays saved.
            If Not displayData Then
                Return False
            Else
                EmaxCalculations.SetDefaultValues(driveOneAtd)
                Dim save As New SavePowerData(driveOneAtd)
                If save.Save(False, Nothing, True) Then
                    isDriveOneSaved = True
                    driveOneAtd.com.m_IsTestSaved = True
                End If
            End If
            UI.RefreshAndUpdateInfo(driveOneAtd.com.m_AssetUUID)
            Dim firstPartOfErrMsg As String = ""

            ' Rows 0 and 1 add nothing. Row 2 adds the rotor record's name and row 3 the power
            ' record's name, each only if its save failed, separated by ", ". For example, with
            ' both saves failing the list is "rotor name, power name".
            For iRowIndex As Int16 = 0 To 3

                Select Case iRowIndex
                    Case 0

                    Case 1

                    Case 2
                        If isDriveTwoSaved = False Then
                            If firstPartOfErrMsg <> "" Then
                                firstPartOfErrMsg = firstPartOfErrMsg & ", "
                            End If
                            firstPartOfErrMsg = firstPartOfErrMsg & driveTwoAtd.com.m_TestName
                        End If
                    Case 3
                        If isDriveOneSaved = False Then
                            If firstPartOfErrMsg <> "" Then
                                firstPartOfErrMsg = firstPartOfErrMsg & ", "
                            End If
                            firstPartOfErrMsg = firstPartOfErrMsg & driveOneAtd.com.m_TestName
                        End If
                End Select
            Next
            If firstPartOfErrMsg <> "" Then 'At least one of the tests did not save properly
                firstPartOfErrMsg = MultiLang.TranslateFormat("The following test did not save: {0}", firstPartOfErrMsg)
                MessageBox.Show(firstPartOfErrMsg, MultiLang.Translate("Save Failed"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            Dim auto_test_display As New AutoTestDisplay(_refs)
            ' The rotor record is passed in the rotor-evaluation slot and the power record in the
            ' power slot, with no eccentricity or demodulation data, matching the argument order
            ' used by RunAutoTest.
            auto_test_display.DisplayTestResults(selection, test_select_controller.SelectedForms, driveTwoAtd, driveOneAtd, Nothing, Nothing)
            ' The main window's log time follows the power record, which is the later of the two
            ' time stamps.
            UI.activeSelection.actualLogFileTime = driveOneAtd.com.m_GMTTestDateTime
            TestStatusForm.Dispose()
            UI.Refresh()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "in EmaxInterface.RunCurrentTest")
            Throw ex
        Finally
            If TestStatusForm IsNot Nothing Then
                TestStatusForm.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' DC current run. It follows the rotor evaluation current flow with argument 2 for both the
    ''' capture and the spectrum calculation, and uses a fixed graph log title.
    ''' </summary>
    Friend Sub RunDCCurrentTest(ByRef test_select_controller As FormTestSelectController)
        'Use the same design as DemodTest
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            Dim interface_name As String = start_form.Item("Interface")
            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
            atd.com.m_TestName = UI.activeSelection.test.test_name
            atd.com.controlDefTestName = start_form.Item("name")
            atd.com.m_Mode = Mode.demand
            atd.com.m_IsTestSaved = False
            atd.com.dsTestSetup = test_select_controller.Test_SetUp
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
            Dim active_test_data_retriever As New ATDRetriever(_refs)
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)

            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
            Dim dsTestSetup = test_select_controller.Test_SetUp
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)

            ' Argument 2 here, where the AC current run uses 1.
            If Not (ref_Test.RotEvalCurrentCapture(atd, 2)) Then

                Exit Sub
            End If

            CalculationLog.SetupCalculationLog(atd)

            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

            Dim ref_Calc As New calculations.RotEval(ReferenceObjects.CreateReferenceObject(UI), atd)
            Dim samp_rate As Short = 2
            If Not (ref_Calc.CalcSpectrum(True, False, samp_rate)) Then

                Exit Sub
            End If

            EmaxCalculations.SetDefaultValues(atd)

            CalculationLog.SetupCalculationLog("DC Current Test Graphs")
            Dim RotEvalSpec As Object = FormInitializer.InitForm(atd, interface_name)

            RotEvalSpec.show() ' remove once form displays constants

            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' DC drive-input run. It captures and calculates power with argument 1, shows the form named
    ''' on the start form, and then checks the capture for imbalance.
    ''' </summary>
    Friend Sub RunDCDriveInput(ByRef test_select_controller As FormTestSelectController)
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            Dim interface_name As String = start_form.Item("Interface")
            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
            atd.com.m_TestName = UI.activeSelection.test.test_name
            atd.com.controlDefTestName = start_form.Item("name")
            atd.com.m_Mode = Mode.demand
            atd.com.m_IsTestSaved = False
            atd.com.dsTestSetup = test_select_controller.Test_SetUp
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
            Dim active_test_data_retriever As New ATDRetriever(_refs)
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)

            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
            Dim dsTestSetup = test_select_controller.Test_SetUp
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)

            If Not (ref_Test.PowerCapture(atd, 1)) Then

                Exit Sub
            End If

            CalculationLog.SetupCalculationLog(atd)

            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

            Dim ref_Calc As New calculations.Power(ReferenceObjects.CreateReferenceObject(UI), atd)

            If Not (ref_Calc.CalcPower(True, 1)) Then

                Exit Sub
            End If

            EmaxCalculations.SetDefaultValues(atd)

            CalculationLog.SetupCalculationLog("DC Drive Input Graphs")
            Dim PowerSpec As Object = FormInitializer.InitForm(atd, interface_name)

            PowerSpec.show() ' remove once form displays constants

            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()
            ' m_Mode was set to demand above, so this check runs unless a call in between changed
            ' it. An invalid capture is reported after the form is already open, and the form
            ' stays shown.
            If atd.com.m_Mode = Mode.demand Then
                Dim err_msg As String = ""
                If PowerTestImbalanceCheck.IsPowerTestCaptureValid(atd.com, err_msg) = False Then
                    InformUser.ProgramError(err_msg, MultiLang.Translate("Invalid Data Capture"))
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' DC in-rush run. It copies only the trigger level from the panel, with no six-channel fields
    ''' and no form switch. It captures and calculates with argument 2 and uses a fixed graph log
    ''' title.
    ''' </summary>
    Friend Sub RunDCInRushTest(ByRef test_select_controller As FormTestSelectController)
        Try
            Dim start_form As DataRow = test_select_controller.StartForm(0)
            Dim interface_name As String = start_form.Item("Interface")
            Dim atd = New ActiveTestData
            atd.setUiRef(UI)
            atd.assemblyLocation = assemblyLocation
            atd.setpdoRef(_pdoObj)
            atd.com.m_TestTypeId = UI.activeSelection.test.test_type_id
            atd.com.m_TestName = UI.activeSelection.test.test_name
            atd.com.controlDefTestName = start_form.Item("name")
            atd.com.m_Mode = Mode.demand
            atd.com.dsTestSetup = test_select_controller.Test_SetUp
            atd.com.m_TestDataTemplate = _pdoObj.getBelmeMexTestTemplate(UI.activeSelection.test.test_type_id, UI.activeSelection.test.belmemex_as_sect_id, UI.activeSelection.asset.asset_UUID, UI.activeSelection.asset.asset_org_site)
            atd.inrush.TriggerCurrent = test_select_controller.TriggerCurrentLevel
            atd.com.m_IsTestSaved = False

            Dim active_test_data_retriever As New ATDRetriever(_refs)
            active_test_data_retriever.GetCommonActiveData(atd, Nothing, False)

            Dim get_test_setup As New GetTestSetup(test_select_controller)
            get_test_setup.getTestSetUp(atd, UI.activeSelection.test.test_type_id, Nothing)
            Dim dsTestSetup = test_select_controller.Test_SetUp
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & CType(atd.com.m_TestTypeId, Integer) & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            If rows.Length > 0 Then
                atd.com.m_testLocItemID = CType(rows(0).Item("test_loc_item_id"), Integer)
            Else
                atd.com.m_testLocItemID = 0
            End If

            Dim ref_Test As New ClsTest(_refs)


            CalculationLog.SetupCalculationLog(atd)


            ' Argument 2 here, where the AC in-rush runs use 1. The log was already set up before
            ' this capture.
            If Not (ref_Test.InRushCapture(atd, 2)) Then

                Exit Sub
            End If

            Dim datet As Date = Now.ToUniversalTime
            'Store the GMT time on the atd and also the display time. Display time important because in desktop mode
            'Time is not coming properly from the MSeries hardware
            atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, UI.activeSelection.test.test_type_id)
            atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

            Dim ref_Calc As New calculations.InRush(_refs, atd)

            If Not (ref_Calc.CalcSpectrum(False, 2, False, Nothing, False)) Then
                Exit Sub
            End If

            EmaxCalculations.SetDefaultValues(atd)

            CalculationLog.SetupCalculationLog("DC Inrush Graphs")

            Dim InRushSpec As Object = FormInitializer.InitForm(atd, interface_name)

            InRushSpec.show() 'remove once form displays constants
            UI.activeSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
            UI.refresh()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Wires a late-bound child form to this instance's UI, data object, report, location and test
    ''' data, then initializes it. When initialization reports False, Nothing is returned and the
    ''' form is not registered. _activeTestData must be set before this runs, because its compact
    ''' flag is read.
    ''' </summary>
    Private Function SetChildAttributes(ByRef child_object As Object) As Object
        Try
            child_object.Hide()
            child_object.setUiRef(UI)
            child_object.setpdoRef(_pdoObj)

            child_object.setReportRef = _reportObj
            child_object.setLocation = assemblyLocation
            child_object.ActiveTestData = _activeTestData

            If child_object.FormInitialize = True Then
                ' The two checks differ only in the simplified flag, so any non-compact form is
                ' registered with the open-form list and the main window exactly once, whichever
                ' view is running.
                If Not _activeTestData.com.FormSizeIsCompact And UI.RunningInSimplified = True Then
                    UI.openFormData.addForm(child_object.GetHashCode, Emax.name, child_object)
                    'could reverse the above lines of code due to the images that the forms depend on .. but since we want to take that dependancy out then just leave this as is for now.
                    UI.addform(child_object)
                End If
                If Not _activeTestData.com.FormSizeIsCompact And UI.RunningInSimplified = False Then

                    UI.openFormData.addForm(child_object.GetHashCode, Emax.name, child_object)
                    'could reverse the above lines of code due to the images that the forms depend on .. but since we want to take that dependancy out then just leave this as is for now.
                    UI.addform(child_object)
                End If

                ' A compact form is not registered with the main window. It is only resized to the
                ' graph-only layout.
                If _activeTestData.com.FormSizeIsCompact = True Then
                    ResizeGraphOnlyStartup(child_object)
                End If
                Return child_object
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sets the form to 400 by 300. The panels are only hidden, and the graph-only menu item only
    ''' checked, when the form allows graph-only resizing.
    ''' </summary>
    Private Shared Sub ResizeGraphOnlyStartup(ByVal graph_object As Object)
        ' default size when only graph is displayed
        graph_object.Width = 400
        graph_object.Height = 300

        If graph_object.ResizeGraphOnlyAllowed = True Then 'This condition will be true if this form has multiple graph displayed in the single window.
            graph_object.PanelTop.Visible = False
            graph_object.PanelBottom.Visible = False
            graph_object.PanelRight.Visible = False
            graph_object.ctxtMenuShowGraphOnly.Checked = True
            graph_object.ctxtMenuShowAll.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Passes the chart lookup on to ChartForReport together with this instance's wrapper.
    ''' </summary>
    Friend Function getChartForReport(ByVal chart_id As String, ByVal active_test_data As ActiveTestData) As Object()
        Return ChartForReport.getChartForReport(_refs, chart_id, active_test_data)
    End Function

    ''' <summary>
    ''' Applies the global alert and alarm dataset to an asset template.
    ''' </summary>
    Friend Sub setAssetAA(ByRef asset_template_dataset As DataSet, ByRef global_aa_dataset As DataSet)
        AssetProperties.SetAssetAlertAlarm(asset_template_dataset, global_aa_dataset)
    End Sub

    ''' <summary>
    ''' Fills an asset template's test set-up, using the UI and the data object.
    ''' </summary>
    Friend Sub setAssetTS(ByRef asset_template_dataset As DataSet)
        AssetProperties.SetAssetTestSetup(asset_template_dataset, UI, _pdoObj)
    End Sub

    ''' <summary>
    ''' Model counterpart of setAssetAA.
    ''' </summary>
    Friend Sub setModelAA(ByRef model_template_dataset As DataSet, ByRef global_aa_dataset As DataSet)
        ModelProperties.SetModelAlertAlarm(model_template_dataset, global_aa_dataset)
    End Sub

    ''' <summary>
    ''' Model counterpart of setAssetTS.
    ''' </summary>
    Friend Sub setModelTS(ByRef model_template_dataset As DataSet)
        ModelProperties.SetModelTestSetup(model_template_dataset, UI, _pdoObj)
    End Sub

    ''' <summary>
    ''' Sets the found and match flags together from a single FindEmax result, so they are always
    ''' equal after this call.
    ''' </summary>
    Friend Sub RunFindEmaxTest()
        Dim tf = New tester.TesterFinder(_refs, _onlineObj)
        If tf.FindEmax Then
            UI.ActiveSelection.hardWare.TesterFound = True
            UI.ActiveSelection.hardWare.TesterMatch = True
        Else
            UI.ActiveSelection.hardWare.TesterFound = False
            UI.ActiveSelection.hardWare.TesterMatch = False
        End If
    End Sub

    ''' <summary>
    ''' Chooses the capture class from the Modular column of the first row of the active selection's
    ''' "emax" table. A modular tester also needs the Online object of the "MCIRunM" component, read
    ''' by a late-bound call. Values that no case lists throw an exception.
    ''' </summary>
    Public Shared Function GetHardwareCapture(reference_objects As ReferenceObjects) As tester.IHardwareCapture
        Dim hardware_capture As tester.IHardwareCapture

        Select Case CInt(reference_objects.ActiveSelection.TechComponent.Tables("emax").Rows(0)("Modular"))
            Case ModularType.PreMoudlar 'Pseries
                hardware_capture = New tester.PseriesHardwareCapture(reference_objects)
            Case ModularType.Modular
                Dim modular_ref As Object = reference_objects.GetComponentRef("MCIRunM")
                Dim online As Object = modular_ref.Online
                hardware_capture = New tester.ModularHardwareCapture(reference_objects, online)
            Case ModularType.MSeries
            Case Else
                Throw New Exception("An unknown hardware type was requested. Error 1839ATF")
        End Select

        Return hardware_capture

    End Function

    ''' <summary>
    ''' Returns the shared capabilities. This is Nothing until SetHardwareCapabilities has run in
    ''' some instance.
    ''' </summary>
    Public Shared Function GetHadwareCapabilities() As ZenroLin.belmemex.emax.tester.IHardwareCapabilities
        Return _hardwareCapabilities
    End Function

    ''' <summary>
    ''' The interface method exists only to satisfy ISaveTestData. Every call throws, because this
    ''' class is not itself test data.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        Throw New Exception("Attempting to save EmaxInterface as test data")
    End Function

    ''' <summary>
    ''' The M-series check comes first, so an M-series window gives 8 whatever the Modular column
    ''' says. Otherwise a Modular value gives 5 and anything else gives 2.
    ''' </summary>
    Private Function GetCorrectTechTypeId() As Integer
        If _refs.UI.isMseries Then
            Return 8
        End If

        If _refs.ActiveSelection.TechComponent.Tables("emax").Rows(0)("Modular") = ModularType.Modular Then
            Return 5
        Else
            Return 2
        End If
    End Function

End Class
