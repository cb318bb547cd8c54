' Runs power tests on the selected asset and either shows the result or returns it. Each entry
' point calls RunPowerTestInternal, which builds an ActiveTestData, fills its set-up through
' GetTestSetup, captures through ClsTest, stamps the time and calculates the power results. The
' entry points then show the result in a modeless form, show it in the modal FormQuickPower
' dialog, or only check the capture with PowerTestImbalanceCheck. The AC runs keep their result in
' the shared ATD property, while the DC run keeps its result local. GetTestSetup fills per-test
' set-up fields either from the test-selection controller's current values or, for auto runs, from
' rows of a test set-up DataSet.
Option Explicit On

Imports System.Collections.Generic
Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports belmemex.util.selection.TestType
Imports belmemex.util
Imports TicTocTimer
Imports belmemex.util.selection

Public Class PowerTest

    ''' <summary>
    ''' Result of the latest AC run. RunPowerTest and RunPowerTestNoForm overwrite it even with
    ''' Nothing, RunPreEmaxAutoPowerTest sets it only when the dialog returns OK, and RunDCPower
    ''' never touches it.
    ''' </summary>
    Public Property ATD As ActiveTestData

    ''' <summary>
    ''' Taken from the "MCIRunM" component's Online member when the object is constructed.
    ''' </summary>
    Public Property Online As Object

    Private _testSelection As FormTestSelectController
    Private _getTestSetup As GetTestSetup
    Private _calculationLog As CalculationLog
    Private _refs As ReferenceObjects

    ''' <summary>
    ''' Order matters here: GetTestSetup needs the controller, and CalculationLog needs _refs.UI, so
    ''' both are created after the fields are stored.
    ''' </summary>
    Public Sub New(ByRef testSelection As FormTestSelectController, ByRef refObjects As ReferenceObjects)
        _testSelection = testSelection
        _refs = refObjects
        _getTestSetup = New GetTestSetup(_testSelection)
        Online = _refs.GetComponentRef("MCIRunM").Online
        _calculationLog = New CalculationLog(_refs.UI)
    End Sub

    Public Sub RunPowerTest(ByVal interfaceName As String, controlDefTestName As String, dsTestSetup As DataSet)
        ' Passing False for useTestSetupDataset means the set-up comes from the controller's
        ' current values, not from dsTestSetup. dsTestSetup is still stored on the result and used
        ' for the test location lookup. On a failed capture or calculation, ATD becomes Nothing
        ' and the display step returns without showing anything.
        ATD = RunPowerTestInternal(interfaceName, controlDefTestName, dsTestSetup, False, Convert.ToInt32(_refs.UI.activeSelection.test.test_type_id), POWER, False)
        DisplayPowerTestForm(ATD, interfaceName)
    End Sub

    Public Sub RunPowerTest(ByVal SelectedControlDefRow As DataRow)
        Dim interfaceName As String = SelectedControlDefRow("Interface")
        ' The set-up dataset comes from the controller's Test_SetUp; the interface and control-def
        ' name come from the selected row's "Interface" and "name" columns.
        RunPowerTest(interfaceName, SelectedControlDefRow("name"), _testSelection.Test_SetUp)
    End Sub

    Public Function RunPreEmaxAutoPowerTest(useTestSetupDataset As Boolean, Optional ByVal dsTestSetup As DataSet = Nothing, Optional useMtapPTs As Boolean = True) As Boolean
        Try
            ' The Using block disposes the dialog on every return path. ATD keeps only the
            ' ActiveTestData the dialog held.
            Using form As New FormQuickPower(_refs, Me)
            ' When the caller gives no set-up dataset, one is fetched for the active asset's site
            ' and UUID.
            If dsTestSetup Is Nothing Then
                dsTestSetup = _refs.Pdo.getTestSetupDatasetByAsset(_refs.ActiveSelection.test.asset_org_site, _refs.ActiveSelection.test.asset_UUID)
            End If

            ' The interface, control-def name and test type 13 are fixed here, whatever test the
            ' active selection names.
            form.ActiveTestData = RunPowerTestInternal("PowerPhasor", "Power", dsTestSetup, useTestSetupDataset, 13, POWER, useMtapPTs)

            If form.ActiveTestData Is Nothing Then
                Return False

            Else
                form.FormInitialize()
                ' Only OK accepts the result. Any other dialog result returns False and leaves ATD
                ' unchanged.
                If form.ShowDialog() = DialogResult.OK Then
                    ' The result is read back from the form, so any replacement the dialog made is
                    ' the one kept.
                    ATD = form.ActiveTestData
                    Return True
                Else
                    Return False
                End If

            End If
            End Using
        Catch ex As Exception
            ' Every exception, including a failed dataset fetch, is reported to the user and turns
            ' into False rather than propagating.
            InformUser.ProgramError(ex.Message, MultiLang.Translate("Error"))
            Return False
        End Try
    End Function

    Friend Sub RunDCPower(ByVal SelectedControlDefRow As DataRow)
        Try
            Dim interfaceName As String = SelectedControlDefRow("Interface")
            ' Same path as RunPowerTest, but with the DC capture design. The result is held
            ' locally, so ATD is not changed.
            Dim dcPowerAtd As ActiveTestData = RunPowerTestInternal(interfaceName, SelectedControlDefRow("name"), _testSelection.Test_SetUp, False, _refs.ActiveSelection.test.test_type_id,
            DCCurrent, False)
            DisplayPowerTestForm(dcPowerAtd, interfaceName)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' The error is shown first and then rethrown, so the caller still has to handle it.
            Throw ex
        End Try
    End Sub

    Public Function RunPowerTestNoForm(ByRef outMessage As String, useTestSetupDataset As Boolean, Optional ByVal dsTestSetup As DataSet = Nothing) As Boolean
        Dim site As String = _refs.ActiveSelection.test.asset_org_site
        Dim asset_uuid As String = _refs.ActiveSelection.test.asset_UUID


        ' Looks up the asset's tech summary to find its Power (type 13) row.
        Dim ds As DataSet = CType(_refs.Pdo.getBelmeMexTechSummaryByAssetList(asset_uuid), DataSet)
        ' Expects at least one row with test_type_id 13. If there is none, rows(0) below throws
        ' IndexOutOfRangeException.
        Dim rows() As DataRow = ds.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = 13")
        ' Sets the active selection's test to Power before the run: section id and class come from
        ' the first type-13 summary row, the tech type is 2 and the test type is 13.
        With _refs.ActiveSelection.test
            .belmemex_as_sect_id = rows(0)("belmemex_as_sect_id")
            .belmemex_as_sect_name = rows(0)("belmemex_as_sect_name")
            .belmemex_class_name = rows(0)("belmemex_class_name")
            .tech_type_id = 2
            .test_type_id = 13
            .test_name = "Power"
        End With
        If dsTestSetup Is Nothing Then
            dsTestSetup = _refs.Pdo.getTestSetupDatasetByAsset(site, asset_uuid)
        End If

        ' Runs without MTap PTs. The validity message comes back through outMessage.
        ATD = RunPowerTestInternal("PowerPhasor", "Power", dsTestSetup, useTestSetupDataset, 13, POWER, False)
        ' A missing capture gives False with a message; otherwise ATD.com is checked.
        If ATD Is Nothing Then
            outMessage = MultiLang.Translate("Invalid Data Capture")
            Return False
        End If
        Return PowerTestImbalanceCheck.IsPowerTestCaptureValid(ATD.com, outMessage)

    End Function

    ''' <summary>
    ''' atd is Nothing when the capture or the calculation failed, and then nothing is shown.
    ''' </summary>
    Private Sub DisplayPowerTestForm(ByRef atd As ActiveTestData, ByVal interfaceName As String)
        If atd Is Nothing Then
            Exit Sub
        End If

        Dim form = FormInitializer.InitForm(atd, interfaceName)
        ' The form is modeless, so the code below runs while it is open.
        form.show()

        ' Records the capture's GMT test time on the active selection before the UI refresh, so
        ' the refresh can see it.
        _refs.ActiveSelection.actualLogFileTime = atd.com.m_GMTTestDateTime
        _refs.UI.refresh()

        Dim msg As String = ""
        ' The check fills msg with the reason when the capture is rejected.
        If Not PowerTestImbalanceCheck.IsPowerTestCaptureValid(atd.com, msg) Then
            If atd.com.isAutoTest Then
                ' some auto popup are not yet handled by the event queue's pop when autotest.  Expected to hang.
                Exit Sub
            End If
            InformUser.ProgramError(msg, MultiLang.Translate("Invalid Data Capture"))
            ' After an invalid capture the form asks before saving its data.
            form.prompttosavedata = True
        End If

    End Sub

    ''' <summary>The capture kinds: an AC power capture (six channels) and a DC power capture.</summary>
    Private Const POWER As Short = CaptureDesign.ACPowerSix
    Private Const DCCurrent As Short = CaptureDesign.DCPower

    ''' <summary>
    ''' Builds an ActiveTestData for a power test of test type test_type_id from the asset selected in
    ''' the main window (its test template and common data), takes the set-up from dsTestSetup when
    ''' use_test_setup_dataset is set (else from the test selection), captures through ClsTest (capture
    ''' design 1 AC, 2 DC), stamps the test time and calculates the power results. Nothing when the
    ''' capture or the calculation fails.
    ''' </summary>
    Public Function RunPowerTestInternal(ByVal interfaceName As String, ByVal controlDefTestName As String, ByVal dsTestSetup As DataSet,
                                         ByVal useTestSetupDataset As Boolean, ByVal testTypeId As Integer, ByVal captureDesign As Short,
                                         ByVal useMtapPTs As Boolean) As ActiveTestData
        ' Held as Object, so the activeSelection members below are resolved at run time.
        Dim ui As Object = _refs.UI
        Dim atd As New ActiveTestData
        atd.setUiRef(ui)
        atd.assemblyLocation = _refs.Location
        atd.setpdoRef(_refs.Pdo)
        ' These fields go on atd.com before the template and set-up steps. m_UsingMtapPT can still
        ' be overwritten by the stand-alone set-up for modular units (see GetStandAloneTestSetup).
        atd.com.m_TestTypeId = testTypeId
        atd.com.m_TestName = ui.activeSelection.test.test_name
        atd.com.controlDefTestName = controlDefTestName
        atd.com.m_Mode = Mode.demand
        atd.com.m_IsTestSaved = False
        atd.com.dsTestSetup = dsTestSetup
        atd.com.m_UsingMtapPT = useMtapPTs
        ' The template is keyed by test type, the selected test's section id, and the selected
        ' asset's UUID and site.
        atd.com.m_TestDataTemplate = _refs.Pdo.getBelmeMexTestTemplate(testTypeId, ui.activeSelection.test.belmemex_as_sect_id, ui.activeSelection.asset.asset_UUID, ui.activeSelection.asset.asset_org_site)
        Dim retriever As New ATDRetriever(_refs)
        retriever.GetCommonActiveData(atd, Nothing, False)
        ' When useTestSetupDataset is False, Nothing is passed and the set-up comes from the
        ' controller. getTestSetUp catches its own exceptions, so a failed set-up does not stop
        ' the run.
        _getTestSetup.getTestSetUp(atd, CStr(testTypeId), If(useTestSetupDataset, dsTestSetup, Nothing))

        ' The location id is left untouched when there is no dataset or it lacks the locations
        ' table. It becomes 0 when no row matches.
        If dsTestSetup IsNot Nothing AndAlso dsTestSetup.Tables.Contains("q_belmemex_ts_test_locations_by_asset_id") Then
            ' The filter compares as quoted strings. For example, type 13 and section 7 give
            ' "test_type_id = '13' and belmemex_as_sect_id = '7'".
            Dim rows = dsTestSetup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & testTypeId & "' and belmemex_as_sect_id = '" & atd.com.m_BelmemexAssetSectionId & "'")
            atd.com.m_testLocItemID = If(rows.Length > 0, CType(rows(0).Item("test_loc_item_id"), Integer), 0)
        End If

        Dim test As New ClsTest(_refs)
        ' A failed capture returns Nothing before the log is set up or the time is stamped.
        If Not test.PowerCapture(atd, captureDesign) Then Return Nothing

        _calculationLog.SetupCalculationLog(atd)
        ' One UTC instant feeds both the stored and the display time, so the two always match.
        Dim datet As Date = Now.ToUniversalTime
        atd.com.m_GMTTestDateTime = General.convertTestDateTime(datet, testTypeId)
        atd.com.m_GMTDisplayTestDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(datet)

        Dim calc As New calculations.Power(_refs, atd)
        ' The power results must calculate before the FFTs. A failure returns Nothing and skips
        ' the graph log and the defaults.
        If Not calc.CalcPower(True, captureDesign) Then Return Nothing
        calc.Calc_pw_FFT()
        calc.Calc_vc_FFT()
        ' A second log section is opened, named after the test with " Graph" appended.
        _calculationLog.SetupCalculationLog(atd.com.m_TestName + " Graph")
        EmaxCalculations.SetDefaultValues(atd)
        Return atd
    End Function

    ''' <summary>
    ''' Returns 8 for M-series units, 5 when the emax table's first row has Modular = 1, and 2
    ''' otherwise.
    ''' </summary>
    Private Function GetCorrectTechTypeId() As Integer
        Dim testTypeId = 2
        If _refs.UI.isMseries Then
            testTypeId = 8
        Else
            If _refs.ActiveSelection.TechComponent.Tables("emax").Rows(0)("Modular") = 1 Then
                testTypeId = 5
            Else
                testTypeId = 2
            End If
        End If
        Return testTypeId
    End Function
End Class

''' <summary>The capture design of a power test: 1 an AC power capture of six channels, 2 a DC power capture (ClsTest.PowerCapture's PowerType).</summary>
Public Enum CaptureDesign As Short
    ACPowerSix = 1
    DCPower = 2
End Enum

''' <summary>
''' Copies per-test set-up values onto an ActiveTestData, taken either from the selection controller
''' it wraps or from an auto-run set-up DataSet.
''' </summary>
Public Class GetTestSetup
    Private Property TestSelection As FormTestSelectController
    Public Sub New(ByRef testSelection As FormTestSelectController)
        Me.TestSelection = testSelection
    End Sub

    ''' <summary>
    ''' A Nothing ds selects the stand-alone path, and any other value selects the auto path. The
    ''' result is Nothing in every case. Any exception, including a non-numeric TestTypeID failing
    ''' CInt, is swallowed, so atd may be left partly filled.
    ''' </summary>
    Public Function getTestSetUp(ByRef atd As ActiveTestData, TestTypeID As String, Optional ByVal ds As DataSet = Nothing) As Object
        Dim RC As Object
        Try
            If ds Is Nothing Then
                GetStandAloneTestSetup(atd, CInt(TestTypeID))
            Else
                GetAutoTestSetup(atd, CInt(TestTypeID), ds)
            End If
            RC = Nothing
        Catch ex As Exception
            RC = Nothing
        End Try

        Return RC
    End Function

    Private Sub GetStandAloneTestSetup(ByRef atd As ActiveTestData, testTypeId As Integer)
        ' Only modular units (emax Modular = 1) whose release status is False take the wye
        ' connection and MTap PT flag from the controller. This replaces the m_UsingMtapPT value
        ' RunPowerTestInternal set earlier.
        If atd.GetUIRef.activeSelection.TechComponent.tables("emax").rows(0).item("Modular") = 1 Then
            If Not EmaxConfiguration.GetReleaseStatus(atd.assemblyLocation) Then
                atd.com.WyeConnection = TestSelection.WyeConnection
                atd.com.m_UsingMtapPT = TestSelection.UsingMTapPT
                Mtap.SetMtapInfoOnATD(atd)
            End If
        End If

        ' Test types not listed here get no set-up values.
        Select Case testTypeId
            Case 11 'Eccen
                atd.eccen.CarrierFreq = CInt(TestSelection.CarrierFreq)
                atd.eccen.CurrentTransformer = TestSelection.CurrentTransformer
                atd.eccen.ProbeSetting = CInt(TestSelection.ProbeSetting)
            Case 12, 22, 24 'Inrush, DCInrush, DCInrushForm
                atd.inrush.CarrierFreq = CInt(TestSelection.CarrierFreq)
                atd.inrush.CurrentTransformer = TestSelection.CurrentTransformer
                atd.inrush.Channel = CInt(TestSelection.Channel)
                atd.inrush.TriggerType = CInt(TestSelection.TriggerType)
                atd.inrush.PreTriggerLengthIndex = CInt(TestSelection.TriggerLength)
                atd.inrush.ProbeSetting = CInt(TestSelection.ProbeSetting)
                atd.inrush.CaptureLength = CInt(TestSelection.CaptureLength)
            ' Power and PowerForm get the full power set-up: transformers, phase configuration,
            ' rotation sequence, phase angle and missing currents.
            Case 13, 21 'Power, PowerForm
                atd.power.CarrierFreq = TestSelection.CarrierFreq
                atd.power.CurrentTransformer = TestSelection.CurrentTransformer
                atd.power.PotentialTransformer = TestSelection.PotentialTransformer
                atd.power.PhaseConfiguration = TestSelection.PhaseConfiguration
                atd.power.PhaseRotationSeq = TestSelection.PhaseDirection
                atd.power.PhaseAngle = TestSelection.PhaseConfigAngle
                Debug.WriteLine("TestSelection.PhaseConfigMissing: " & TestSelection.PhaseConfigMissing)
                atd.power.MissingCurrents = TestSelection.PhaseConfigMissing
                atd.power.ProbeSetting = CInt(TestSelection.ProbeSetting)
            Case 14, 20 'Rot Eval, RotESetUpForm
                atd.RotEval.CarrierFreq = TestSelection.CarrierFreq
                atd.RotEval.CurrentTransformer = TestSelection.CurrentTransformer
                atd.RotEval.ProbeSetting = CInt(TestSelection.ProbeSetting)
            Case 15 'Demodulator
                atd.demod.CarrierFreq = CInt(TestSelection.CarrierFreq)
                atd.demod.CurrentTransformer = TestSelection.CurrentTransformer
                atd.demod.ProbeSetting = CInt(TestSelection.ProbeSetting)
            ' Type 19 fills only carrier frequency, CT, PT and probe on atd.power, with no phase
            ' settings.
            Case 19
                atd.power.CarrierFreq = TestSelection.CarrierFreq
                atd.power.CurrentTransformer = TestSelection.CurrentTransformer
                atd.power.PotentialTransformer = TestSelection.PotentialTransformer
                atd.power.ProbeSetting = CInt(TestSelection.ProbeSetting)

        End Select

        ' Logged for every test type, including types that never set power values.
        Debug.WriteLine("Missing Currents: " & atd.power.MissingCurrents)

    End Sub

    ''' <summary>
    ''' Each value is taken from the first matching row; when no row matches, the field keeps its
    ''' previous value. Unlike the stand-alone path, MTap info is applied at the end for every test
    ''' type.
    ''' </summary>
    Private Sub GetAutoTestSetup(ByRef atd As ActiveTestData, testTypeId As Integer, ds As DataSet)
        Dim testSetupRows() As DataRow
        ' Limits rows to test types 16 and 18; every case except the numeric Inrush rows uses this
        ' filter.
        Dim AutoRunTestFilter As String = "(test_type_id='16' OR test_type_id='18')"

        Select Case testTypeId
            Case 11 'Eccen
                If testTypeId = 11 Then
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & AutoRunTestFilter) '19 Carrier freq for eccen
                Else
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & AutoRunTestFilter) '24 Carrier Freq
                End If
                If testSetupRows.Length > 0 Then
                    atd.eccen.CarrierFreq = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & AutoRunTestFilter) '1 Current Transformer
                If testSetupRows.Length > 0 Then
                    atd.eccen.CurrentTransformer = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_probe").Select(AutoRunTestFilter)
                If testSetupRows.Length > 0 Then
                    atd.eccen.ProbeSetting = testSetupRows(0)("probe_id")
                End If


            ' Inrush reads numeric rows filtered by test_type_id 12 instead of the auto-run
            ' filter, but its probe row still uses that filter. Types 22 and 24 have no case here,
            ' so they get no values.
            Case 12 'Inrush
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='19'") '19 Carrier freq
                If (testSetupRows.Length > 0) Then
                    atd.inrush.CarrierFreq = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='1'") '1 Current Transformer
                If (testSetupRows.Length > 0) Then
                    atd.inrush.CurrentTransformer = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='2'") ' 2 Trigger Type
                If (testSetupRows.Length > 0) Then
                    atd.inrush.TriggerType = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='4'") 'Channel Number
                If (testSetupRows.Length > 0) Then
                    atd.inrush.Channel = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='5'") '5 Capture Length
                If (testSetupRows.Length > 0) Then
                    atd.inrush.CaptureLength = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='6'") '6 Pre Trigger length index 
                If (testSetupRows.Length > 0) Then
                    atd.inrush.PreTriggerLengthIndex = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_probe").Select(AutoRunTestFilter)
                If testSetupRows.Length > 0 Then
                    atd.inrush.ProbeSetting = testSetupRows(0)("probe_id")
                End If


            ' Type 13 takes its carrier frequency from code 19, while 19 and 21 use code 24. All
            ' other power fields use the same codes for all three types.
            Case 13, 19, 21 'Power, DCPower, DCPowerForm
                If testTypeId = 13 Then
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & AutoRunTestFilter) '19 Carrier freq
                Else
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & AutoRunTestFilter) '24 Carrier Freq
                End If
                If testSetupRows.Length > 0 Then
                    atd.power.CarrierFreq = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & AutoRunTestFilter) '1 CT
                If testSetupRows.Length > 0 Then
                    atd.power.CurrentTransformer = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='7' AND " & AutoRunTestFilter) '7 PT
                If testSetupRows.Length > 0 Then
                    atd.power.PotentialTransformer = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='8' AND " & AutoRunTestFilter) '8 Phase config
                If testSetupRows.Length > 0 Then
                    atd.power.PhaseConfiguration = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='9' AND " & AutoRunTestFilter) '9 = rota res
                If testSetupRows.Length > 0 Then
                    atd.power.PhaseRotationSeq = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='21' AND " & AutoRunTestFilter) '21 phase angle
                If testSetupRows.Length > 0 Then
                    atd.power.PhaseAngle = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='12' AND " & AutoRunTestFilter) '12 Missing currents
                If testSetupRows.Length > 0 Then
                    atd.power.MissingCurrents = testSetupRows(0)("data_value")
                End If

                testSetupRows = ds.Tables("q_belmemex_ts_probe").Select(AutoRunTestFilter)
                If testSetupRows.Length > 0 Then
                    atd.power.ProbeSetting = testSetupRows(0)("probe_id")
                End If
            ' Rot Eval (14) reads carrier frequency from code 19 and DCRotEval (20) from code 24.
            Case 14, 20 'Rot Eval, DCRotEval
                If testTypeId = 14 Then
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & AutoRunTestFilter) '19 Carrier freq for RotEVal
                Else
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & AutoRunTestFilter) '24 Carrier Freq for DCrotEval
                End If
                If testSetupRows.Length > 0 Then
                    atd.RotEval.CarrierFreq = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & AutoRunTestFilter) '1 Current Transformer
                If testSetupRows.Length > 0 Then
                    atd.RotEval.CurrentTransformer = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_probe").Select(AutoRunTestFilter)
                If testSetupRows.Length > 0 Then
                    atd.RotEval.ProbeSetting = testSetupRows(0)("probe_id")
                End If

            Case 15 'Demodulator
                If testTypeId = 15 Then
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & AutoRunTestFilter) '19 Carrier freq
                Else
                    testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & AutoRunTestFilter) '24 Carrier Freq
                End If
                If testSetupRows.Length > 0 Then
                    atd.demod.CarrierFreq = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & AutoRunTestFilter) '1 Current Transformer
                If testSetupRows.Length > 0 Then
                    atd.demod.CurrentTransformer = testSetupRows(0)("data_value")
                End If
                testSetupRows = ds.Tables("q_belmemex_ts_probe").Select(AutoRunTestFilter)
                If testSetupRows.Length > 0 Then
                    atd.demod.ProbeSetting = testSetupRows(0)("probe_id")
                End If

        End Select

        ' Runs for every test type, including types that matched no case.
        Mtap.SetMtapInfoOnATD(atd)
    End Sub

End Class
