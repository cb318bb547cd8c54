' Runs one automatic DC capture and turns its raw data into two saved tests: a rotor-evaluation
' test under cardiacTypeId and a power test under demodTypeId. RunDCAutoTest picks the setup
' dataset, reads test definitions and the carrier frequency, and calls ClsTest.AutoCapture once.
' It then fills a fresh ActiveTestData for each test type, calculates it and saves it, in that
' order, and warns about any save that failed. The constructor stores the shared references, the
' setup object and one CalculationLog. Each calculation, whether in RunDCAutoTest or in the
' calculate-and-save helpers, sets up that log before it runs. The other helpers copy setup rows
' onto a test object, set the active selection or report unsaved tests.
Imports Emax.belmemex.emax.calculations.sql
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.modular_setups

Public Class DCAutoTestCapture
    ''' <summary>
    ''' Capture-wide test object. RunDCAutoTest tags it, passes it to AutoCapture and returns it on
    ''' success, and copies its m_TestDataQuality onto both derived tests.
    ''' </summary>
    Public Property ATD As New ActiveTestData
    ''' <summary>
    ''' Declared without a type, so it holds whatever the "MCIRunM" component reports for Online.
    ''' </summary>
    Public Property Online

    Public Property DemodATD As New ActiveTestData
    Public Property RotEvalATD As New ActiveTestData
    Public Property EccenATD As New ActiveTestData
    ''' <summary>
    ''' DisplayFailedTestSaves reads PowerATD's asset UUID, so PowerATD's common data must be set
    ''' before that call.
    ''' </summary>
    Public Property PowerATD As New ActiveTestData

    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Created once with the UI reference. Every calculation first passes its test object to
    ''' SetupCalculationLog.
    ''' </summary>
    Private _calculationLog As CalculationLog

    ''' <summary>
    ''' Supplies the preloaded setup dataset, the asset identity (org site and UUID),
    ''' UseMtap2Voltage and the asset section type used for templates.
    ''' </summary>
    Private testSetup As ZenroLin.Emax.Test.DCEmaxAutoTestSetup

    ''' <summary>
    ''' _refs is assigned first because the component lookup and the log construction both read it.
    ''' </summary>
    Sub New(ByVal emaxTestSetup As ZenroLin.Emax.Test.DCEmaxAutoTestSetup, ByVal refs As ReferenceObjects)
        _refs = refs
        testSetup = emaxTestSetup
        Online = _refs.GetComponentRef("MCIRunM").Online
        _calculationLog = New CalculationLog(_refs.UI)
    End Sub

    ''' <summary>
    ''' Compares case-insensitively against the two special selections. "autofaultzones" gives False
    ''' and "AutoShowGraphs" gives True. A Nothing selection throws on ToLower.
    ''' </summary>
    Private Function IsTestSelectionTest(ByVal selection As String) As Boolean
        If selection.ToLower() <> "AutoFaultZones".ToLower() And selection.ToLower() <> "AutoTestXMLResults".ToLower() Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For ordinary selections this returns the setup's UseMtap2Voltage; for the two special
    ''' selections it returns True unconditionally.
    ''' </summary>
    Private Function ShouldSetMtapPT(ByVal selection As String) As Boolean
        If IsTestSelectionTest(selection) Then
            Return testSetup.UseMtap2Voltage
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True at once when calibration values are found for the dataset. Otherwise it shows
    ''' the probe-settings dialog modally, and only Cancel yields False; any other dialog result
    ''' counts as found.
    ''' </summary>
    Private Function FoundCalValues(testSetupDS As DataSet) As Boolean
        If Not preModularCalValues.findCalValueForAuto(testSetupDS, _refs.Location, _refs.UI) Then
            Dim frmSPS As New FormSelectProbeSettings(_refs)
            frmSPS.setUiRef(_refs.UI)
            frmSPS.setpdoRef(_refs.Pdo)
            frmSPS.setAssemblyLocation = _refs.Location
            frmSPS.FormInitialize(testSetupDS)
            frmSPS.StartPosition = FormStartPosition.CenterScreen
            If frmSPS.ShowDialog = DialogResult.Cancel Then Return False
        End If
        Return True
    End Function

    Private Sub PromptUserForTestLocation(testSetupDS As DataSet)
        ' Reaches the AssetManager component through its generic methodinterface call, passing the
        ' dataset, test type 16 cast to BelmemexTestTypes, and False as an object array.
        _refs.GetComponentRef("AssetManager").methodinterface("showTestLocSelection", {testSetupDS, CType(16, BelmemexTestTypes), False}, True)
    End Sub

    ''' <summary>
    ''' Sets the flag on the shared ATD without reading the dataset. RunDCAutoTest sets the same
    ''' flag directly.
    ''' </summary>
    Private Sub SetWyeConnectionSwitch(ByVal dsTestSetup As DataSet)
        ATD.com.WyeConnection = True
    End Sub

    ''' <summary>
    ''' Takes the first location row with test_type_id '16' and returns its test_loc_item_id, or 0
    ''' when there is no such row.
    ''' </summary>
    Private Function GetSelectedTestLocation(testSetupDS As DataSet) As Integer
        Dim rows = testSetupDS.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '16'")
        If rows.Length > 0 Then
            Return rows(0).Item("test_loc_item_id")
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns ATD after a successful capture and both calculations. It returns Nothing when test
    ''' definitions are missing, the capture fails or either calculation fails. If the user cancels
    ''' the probe dialog, it returns ATD untouched before any capture. Any exception is displayed
    ''' with a fixed context text and then rethrown.
    ''' </summary>
    Friend Function RunDCAutoTest(ByRef selection As String, Optional ByVal IsScheduled As Int32 = 0) As ActiveTestData
        Try
            Dim saveTestNumber As Int16
            Dim testDS As DataSet = New DataSet
            ' Auto testing
            If selection.ToLower() <> "AutoFaultZones".ToLower() And selection.ToLower() <> "AutoTestXMLResults".ToLower() Then
                testDS = testSetup.TestSetupDS
            Else
                testDS = _refs.Pdo.getTestSetupDatasetByAsset(testSetup.SelectionIdentification.AssetOrgSite, testSetup.SelectionIdentification.AssetUUID)

                If Not preModularCalValues.findCalValueForAuto(testDS, _refs.Location, _refs.UI) Then
                    ' The Using block disposes the dialog on every path, including the early
                    ' Return on Cancel.
                    Using frmSPS As New FormSelectProbeSettings(_refs)
                    frmSPS.setUiRef(_refs.UI)
                    frmSPS.setpdoRef(_refs.Pdo)
                    frmSPS.setAssemblyLocation = _refs.Location
                    frmSPS.FormInitialize(testDS)
                    frmSPS.StartPosition = FormStartPosition.CenterScreen
                    If frmSPS.ShowDialog = DialogResult.Cancel Then Return ATD
                    End Using
                End If
            End If

            Dim testCapture = New ClsTest(_refs)
            ' The property initializer normally creates ATD, so this only rebuilds it if a caller
            ' cleared it.
            If ATD Is Nothing Then ATD = New ActiveTestData()
            ATD.setpdoRef(_refs.Pdo)
            ATD.setUiRef(_refs.UI)
            ' The capture-wide object carries the Auto type and the asset identity; each derived
            ' test gets its own type id later.
            ATD.com.m_TestTypeId = BelmemexTestTypes.Auto
            ATD.com.m_AssetUUID = testSetup.SelectionIdentification.AssetUUID
            ATD.com.m_AssetOrgSite = testSetup.SelectionIdentification.AssetOrgSite

            ATD.com.WyeConnection = True
            ATD.assemblyLocation = _refs.Location
            Dim powRawData As Int32()
            Dim demodRawData As Int32()
            Dim eccenRawData As Int32()
            Dim rotEvalRawData As Int32()
            Dim powSampFreq As Single
            Dim demodSampFreq As Single
            Dim eccenSampFreq As Single
            Dim rotEvalSampFreq As Single
            Dim powSampNum As Long
            Dim powSampFreqFactor As Single
            Dim samples As Single
            Dim rotEvalSampFreqFactor As Single
            Dim eccenSaveStatus As Boolean
            Dim powerSaveStatus As Boolean
            ATD.setUiRef(_refs.UI)

            ' The raw arrays start as Nothing and are handed to AutoCapture. Its output is what
            ' the derived tests later receive as raw data.
            powRawData = Nothing
            demodRawData = Nothing
            eccenRawData = Nothing
            rotEvalRawData = Nothing
            Dim demodTypeId As Byte = 19
            Dim cardiacTypeId As Byte = 20
            Dim probeSetting As String(,) = Nothing
            Dim tstTypesIgnoreProbe As String() = {"11", "13", "14", "15"}
            Dim emaxDef As New EmaxDefinition(ATD.assemblyLocation)
            ' If GetTestDefArray reports failure, the method returns Nothing before anything is
            ' captured. On success, probeSetting holds the array that AutoCapture receives.
            Dim tstDefs As Boolean = emaxDef.GetTestDefArray(probeSetting, tstTypesIgnoreProbe)
            If Not tstDefs Then Return Nothing
            ' The demod definition supplies the power test's sample count and frequency factor,
            ' and the cardiac definition supplies the rotor-evaluation ones.
            emaxDef.GetTestDef(demodTypeId, powSampNum, powSampFreqFactor, "")
            emaxDef.GetTestDef(cardiacTypeId, samples, rotEvalSampFreqFactor, "")

            ' carrFreq defaults to 60 and is replaced by the first row with ts_nc_id '24' and
            ' test_type_id '18'. With no matching row, AutoCapture receives 60.
            Dim vals As DataRow() = testDS.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND test_type_id='18'")
            Dim carrFreq As Integer = 60
            If vals.Length > 0 Then
                carrFreq = vals(0)("data_value")
            End If

            ' This factor of 2 goes to AutoCapture, to RotEval.CalcSpectrum and to CalcPower. The
            ' standalone helpers below pass 1 instead.
            Dim hsDemodSampFreqFactor As Int16 = 2
            ' One call yields all four raw arrays and sample frequencies. Only the power and
            ' rotor-evaluation outputs are used afterwards, and the Boolean result alone decides
            ' CaptureStatus.
            Dim demodStatus As Boolean = testCapture.AutoCapture(probeSetting, carrFreq, powRawData, powSampFreq, demodRawData, demodSampFreq, eccenRawData, eccenSampFreq, rotEvalRawData, rotEvalSampFreq, samples, rotEvalSampFreqFactor, ATD, IsScheduled, hsDemodSampFreqFactor)
            If demodStatus Then
                ATD.CaptureStatus = eCaptureStatus.Succeed
            Else
                ATD.CaptureStatus = eCaptureStatus.Failed
            End If

            If demodStatus Then
                Dim frmTestStatus = New FormTestStatus
                frmTestStatus.ShowInTaskbar = True
                frmTestStatus.BringToFront()
                ' DoEvents lets pending UI messages be handled before the database and calculation
                ' work that follows.
                Application.DoEvents()

                ' The power test is saved a second after the current test: they share measurement
                ' locations, whose events are keyed by location and time.
                Dim dt = Now.ToUniversalTime

                ' Test names come from the asset's tech summary. rows(0) throws when a type has no
                ' row, and the Catch below displays and rethrows that error.
                Dim dsAssetTechSummary As DataSet = _refs.Pdo.getBelmeMexTechSummaryByAssetList(testSetup.SelectionIdentification.AssetUUID)
                Dim rows As DataRow() = dsAssetTechSummary.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & demodTypeId)
                Dim demodTstName As String = rows(0)("test_name")
                rows = dsAssetTechSummary.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & cardiacTypeId)
                Dim cardiacTstName As String = rows(0)("test_name")

                ' Both derived tests start unsaved, auto and compact. m_IsTestSaved turns True
                ' only after a successful save.
                Dim cardiacATD As New ActiveTestData
                Dim powerTestATD As New ActiveTestData
                cardiacATD.com.m_IsTestSaved = False
                powerTestATD.com.m_IsTestSaved = False
                cardiacATD.com.isAutoTest = True
                powerTestATD.com.isAutoTest = True
                cardiacATD.com.FormSizeIsCompact = True
                powerTestATD.com.FormSizeIsCompact = True

                Dim testLocItemId As Short = 0
                Dim tlRows As DataRow() = testDS.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '18'")
                ' Both derived tests share the first location row for test_type_id '18', or 0 when
                ' there is none.
                If tlRows.Length > 0 Then testLocItemId = tlRows(0).Item("test_loc_item_id")

                cardiacATD.com.m_testLocItemID = testLocItemId
                powerTestATD.com.m_testLocItemID = testLocItemId

                rows = dsAssetTechSummary.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & cardiacTypeId)

                cardiacATD.setUiRef(_refs.UI)
                cardiacATD.assemblyLocation = _refs.Location
                cardiacATD.setpdoRef(_refs.Pdo)
                ' The capture outputs for rotor evaluation (sample count, frequency, factor and
                ' raw data) are copied onto the cardiac test before any calculation.
                cardiacATD.RotEval.SampNum = samples
                cardiacATD.RotEval.SampFreq = rotEvalSampFreq
                cardiacATD.RotEval.SampFreqFactor = rotEvalSampFreqFactor
                cardiacATD.RotEval.rawData = rotEvalRawData
                ' The stored times differ by one second. For example, with dt at 12:00:00 UTC the
                ' cardiac test stores 12:00:00 and the power test 12:00:01, while both display
                ' values are formatted from the unshifted dt.
                cardiacATD.com.m_GMTTestDateTime = Global.belmemex.util.General.convertTestDateTime(dt, cardiacTypeId)
                cardiacATD.com.m_GMTDisplayTestDateTime = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(dt)
                cardiacATD.com.m_TestTypeId = cardiacTypeId
                cardiacATD.com.m_TestName = cardiacTstName

                cardiacATD.com.m_TestDataQuality = ATD.com.m_TestDataQuality

                ' The getter loads the type-specific setup from testDS into the test object and is
                ' reused for the power test. Common data and the template are then fetched for the
                ' type, section type and asset.
                Dim testSetupGetter = New GetTestSetup(Nothing)
                testSetupGetter.getTestSetUp(cardiacATD, cardiacTypeId, testDS)
                cardiacATD.com.dsTestSetup = testDS
                cardiacATD.com.m_Mode = Mode.Standard
                Dim commonDataRetriever = New ATDRetriever(_refs)
                commonDataRetriever.GetCommonActiveData(cardiacATD, Nothing, False)

                cardiacATD.com.m_TestDataTemplate = _refs.Pdo.getBelmeMexTestTemplate(cardiacTypeId, CInt(testSetup.AssetSectionType), testSetup.SelectionIdentification.AssetUUID, testSetup.SelectionIdentification.AssetOrgSite)
                _calculationLog.SetupCalculationLog(cardiacATD)

                Dim rotEvalCalc = New Global.Emax.belmemex.emax.calculations.RotEval(_refs, cardiacATD)
                ' If the calculation fails, the whole method returns Nothing: the power test is
                ' never computed and no save warning appears. If only the save fails,
                ' eccenSaveStatus stays False and the warning below names this test.
                If rotEvalCalc.CalcSpectrum(True, False, hsDemodSampFreqFactor) Then
                    EmaxCalculations.SetDefaultValues(cardiacATD)
                    Dim saveRotor = New SaveRotorEvaluationData(cardiacATD)
                    If saveRotor.Save(False, Nothing, True) Then
                        eccenSaveStatus = True
                        cardiacATD.com.m_IsTestSaved = True
                    End If
                Else
                    Return Nothing
                End If

                rows = dsAssetTechSummary.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & demodTypeId)

                powerTestATD.setUiRef(_refs.UI)
                powerTestATD.assemblyLocation = _refs.Location
                powerTestATD.setpdoRef(_refs.Pdo)
                ' The capture outputs for power are copied the same way, using the sample count
                ' and factor from the demod definition.
                powerTestATD.power.SampNum = powSampNum
                powerTestATD.power.SampFreq = powSampFreq
                powerTestATD.power.SampFreqFactor = powSampFreqFactor
                powerTestATD.power.RawData = powRawData
                powerTestATD.com.m_GMTTestDateTime = Global.belmemex.util.General.convertTestDateTime(dt.AddSeconds(1), demodTypeId)
                powerTestATD.com.m_GMTDisplayTestDateTime = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(dt)
                powerTestATD.com.m_TestTypeId = demodTypeId
                powerTestATD.com.m_TestName = demodTstName

                powerTestATD.com.m_TestDataQuality = ATD.com.m_TestDataQuality


                testSetupGetter.getTestSetUp(powerTestATD, demodTypeId, testDS)

                powerTestATD.com.dsTestSetup = testDS

                ' Fixed at 1 for the auto power test rather than read from setup rows as
                ' SetAutoTestPropertiesOnAtd does for other types.
                powerTestATD.power.PhaseConfiguration = 1
                powerTestATD.com.m_Mode = Mode.Standard
                commonDataRetriever.GetCommonActiveData(powerTestATD, Nothing, False)
                powerTestATD.com.m_TestDataTemplate = _refs.Pdo.getBelmeMexTestTemplate(demodTypeId, CInt(testSetup.AssetSectionType), testSetup.SelectionIdentification.AssetUUID, testSetup.SelectionIdentification.AssetOrgSite)
                _calculationLog.SetupCalculationLog(powerTestATD)

                Dim powerCalc = New Global.Emax.belmemex.emax.calculations.Power(_refs, powerTestATD)
                ' The cardiac test is already saved by this point, so if this calculation fails it
                ' stays saved even though the method returns Nothing.
                If powerCalc.CalcPower(True, hsDemodSampFreqFactor) Then
                    EmaxCalculations.SetDefaultValues(powerTestATD)
                    Dim powerSave As New SavePowerData(powerTestATD)
                    If powerSave.Save(False, Nothing, True) Then
                        powerSaveStatus = True
                        powerTestATD.com.m_IsTestSaved = True
                    End If
                Else
                    Return Nothing
                End If

                Dim errorMessage As String = ""
                ' Steps 0 and 1 add nothing; step 2 checks the rotor-evaluation save and step 3
                ' the power save. If both fail, the list reads "cardiacName, powerName".
                For saveTestNumber = 0 To 3
                    Select Case (saveTestNumber)
                        Case 0
                        Case 1
                        Case 2
                            If Not eccenSaveStatus Then
                                If errorMessage <> "" Then errorMessage &= ", "
                                errorMessage &= cardiacATD.com.m_TestName
                            End If
                        Case 3
                            If Not powerSaveStatus Then
                                If errorMessage <> "" Then errorMessage &= ", "
                                errorMessage &= powerTestATD.com.m_TestName
                            End If
                    End Select
                Next

                ' The list is wrapped in a translated format and shown as a warning. ATD is still
                ' returned after a failed save.
                If errorMessage <> "" Then
                    errorMessage = Global.belmemex.util.MultiLang.TranslateFormat("The following test did not save: {0}", errorMessage)
                    MessageBox.Show(errorMessage, Global.belmemex.util.MultiLang.Translate("Save Failed"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                Return ATD
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "in EmaxInterface.RunCurrentTest")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns 8 when the UI reports an M series, otherwise 0.
    ''' </summary>
    Private Function GetCorrectTechTypeId() As Integer
        If _refs.UI.isMseries Then
            Return 8
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Copies setup values onto the sub-object for the given test type, always from the first
    ''' matching row. A missing row leaves that property unchanged. Mtap info is applied afterwards
    ''' for every type, including types that match no case.
    ''' </summary>
    Private Sub SetAutoTestPropertiesOnAtd(atd As ActiveTestData, ByVal testTypeId As Integer, ByVal ds As DataSet)
        Dim rows As DataRow()

        ' The parentheses keep the OR inside the filter once it is appended, for example
        ' "ts_nc_id='1' AND (test_type_id='16' OR test_type_id='18')".
        Dim capNumAutoTestCriteria = "(test_type_id='16' OR test_type_id='18')"

        Select Case testTypeId

            Case BelmemexTestTypes.Eccentricity

                ' The carrier-frequency row uses ts_nc_id '19' when testTypeId equals 11 and '24'
                ' otherwise. The later cases follow the same pattern with 13, 14 and 15.
                If testTypeId = 11 Then
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & capNumAutoTestCriteria)
                Else
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & capNumAutoTestCriteria)
                End If

                If rows.Length > 0 Then atd.eccen.CarrierFreq = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.eccen.CurrentTransformer = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_probe").Select(capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.eccen.ProbeSetting = rows(0).Item("probe_id")


            ' Inrush numeric values come only from test_type_id '12' rows, but its probe lookup
            ' still uses the 16/18 criteria.
            Case BelmemexTestTypes.Inrush
                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='19'")
                If rows.Length > 0 Then atd.inrush.CarrierFreq = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='1'")
                If rows.Length > 0 Then atd.inrush.CurrentTransformer = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='2'")
                If rows.Length > 0 Then atd.inrush.TriggerType = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='4'")
                If rows.Length > 0 Then atd.inrush.Channel = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='5'")
                If rows.Length > 0 Then atd.inrush.CaptureLength = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='6'")
                If rows.Length > 0 Then atd.inrush.PreTriggerLengthIndex = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_probe").Select(capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.inrush.ProbeSetting = rows(0).Item("probe_id")

            ' These three types share the power sub-object. Besides carrier frequency and CT, they
            ' also read PT, phase configuration, rotation sequence, phase angle and missing
            ' currents.
            Case BelmemexTestTypes.RotorEval, BelmemexTestTypes.ExpertPQElectricalPower, BelmemexTestTypes.Current_Analytics_Auto
                If testTypeId = 13 Then
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & capNumAutoTestCriteria)
                Else
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & capNumAutoTestCriteria)
                End If

                If rows.Length > 0 Then atd.power.CarrierFreq = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.power.CurrentTransformer = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='7' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.power.PotentialTransformer = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='8' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.power.PhaseConfiguration = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='9' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.power.PhaseRotationSeq = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='21' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.power.PhaseAngle = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='12' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.power.MissingCurrents = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_probe").Select(capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.power.ProbeSetting = rows(0).Item("probe_id")


            ' Both cardiac types fill the RotEval sub-object with carrier frequency, CT and probe.
            Case BelmemexTestTypes.DeltaQCardiac, BelmemexTestTypes.Cardiac_Analytics_Auto

                If testTypeId = 14 Then
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & capNumAutoTestCriteria)
                Else
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & capNumAutoTestCriteria)
                End If
                If rows.Length > 0 Then atd.RotEval.CarrierFreq = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.RotEval.CurrentTransformer = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_probe").Select(capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.RotEval.ProbeSetting = rows(0).Item("probe_id")

            Case BelmemexTestTypes.SidebandDemodulation
                If testTypeId = 15 Then
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " & capNumAutoTestCriteria)
                Else
                    rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " & capNumAutoTestCriteria)
                End If

                If rows.Length > 0 Then atd.demod.CarrierFreq = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " & capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.demod.CurrentTransformer = rows(0).Item("data_value")

                rows = ds.Tables("q_belmemex_ts_probe").Select(capNumAutoTestCriteria)
                If rows.Length > 0 Then atd.demod.ProbeSetting = rows(0).Item("probe_id")

        End Select
        ' Runs after every branch, so Mtap info is set whatever the test type.
        Mtap.SetMtapInfoOnATD(atd)

    End Sub
    ''' <summary>
    ''' Refreshes the UI for PowerATD's asset first, even when nothing failed. It then joins the
    ''' names of unsaved tests with ", " and reports them through InformUser.ProgramError.
    ''' </summary>
    Private Sub DisplayFailedTestSaves(testATDs As List(Of ZenroLin.belmemex.emax.ActiveTestData))

        _refs.UI.RefreshAndUpdateInfo(PowerATD.com.m_AssetUUID)
        Dim errorMessage As String

        errorMessage = ""
        For Each testAtd In testATDs
            If Not testAtd.com.m_IsTestSaved Then
                If errorMessage <> "" Then errorMessage &= ", "
                errorMessage &= testAtd.com.m_TestName
            End If
        Next

        If errorMessage <> "" Then
            errorMessage = Global.belmemex.util.MultiLang.TranslateFormat("The following test did not save: {0}", errorMessage)
            InformUser.ProgramError(errorMessage, Global.belmemex.util.MultiLang.Translate("Save Failed"))
        End If
    End Sub

    ''' <summary>
    ''' Copies the section id, section name and class name from the first tech summary row for the
    ''' type, and sets tech_type_id to 2. It throws when no row exists.
    ''' </summary>
    Private Sub SetActiveselectionPropertiesToCurrentTest(ByVal dsAssetTechSummary As DataSet, ByVal testTypeId As Integer)
        Dim rows As DataRow()
        rows = dsAssetTechSummary.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & testTypeId)

        _refs.ActiveSelection.test.belmemex_as_sect_id = rows(0).Item("belmemex_as_sect_id")
        _refs.ActiveSelection.test.tech_type_id = 2
        _refs.ActiveSelection.test.belmemex_as_sect_name = rows(0).Item("belmemex_as_sect_name")
        _refs.ActiveSelection.test.belmemex_class_name = rows(0).Item("belmemex_class_name")
    End Sub

    ''' <summary>
    ''' Uses factor 1, unlike the factor 2 in RunDCAutoTest. When the calculation or the save fails,
    ''' m_IsTestSaved keeps its prior value.
    ''' </summary>
    Private Sub CalculateAndSavePowerTest(ByVal powerTestATD As ActiveTestData)
        _calculationLog.SetupCalculationLog(powerTestATD)
        Dim powerCalc = New Global.Emax.belmemex.emax.calculations.Power(_refs, powerTestATD)
        If powerCalc.CalcPower(True, 1) Then
            EmaxCalculations.SetDefaultValues(powerTestATD)
            Dim powerSave = New SavePowerData(powerTestATD)
            If powerSave.Save(False, Nothing, True) Then
                powerTestATD.com.m_IsTestSaved = True
            End If
        Else
            Return
        End If
    End Sub

    Private Sub CalculateAndSaveEccentricityTest(ByVal eccenTestATD As ActiveTestData, ByVal demodData As ActiveTestData.clsDemodulation)
        ' The speed is taken from the demod result first, so the override below replaces it when
        ' the demod speed is flagged.
        eccenTestATD.eccen.Speed = demodData.Speed
        eccenTestATD.eccen.Spec.NPBars = eccenTestATD.com.m_NPBars

        _calculationLog.SetupCalculationLog(eccenTestATD)

        Dim EccenCalc = New Global.Emax.belmemex.emax.calculations.Eccen(_refs, eccenTestATD)
        ' When the demod speed is flagged, the eccentricity status is set to 1 and Speed to 4
        ' before the spectrum is calculated.
        If demodData.Speed_lc_status Then
            eccenTestATD.eccen.Speed_lc_status = 1
            eccenTestATD.eccen.Speed = 4
        End If

        ' On success the steps run in this order: defaults, chart max/min, eccentricity points,
        ' then save. A failed spectrum leaves the test unsaved.
        If EccenCalc.CalcSpectrum(True, False, False, False, Nothing) Then
            EmaxCalculations.SetDefaultValues(eccenTestATD)

            EccenCalc.calcChartMaxMin()
            EccenCalc.CalcSpectrumEccenPoints(False, False, True)
            Dim saveEccen = New SaveEccentricityData(eccenTestATD)
            If saveEccen.Save(False, Nothing, True) Then
                eccenTestATD.com.m_IsTestSaved = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the demod speed. A flagged demod speed sets both speed and slip statuses to 1, with
    ''' Slip 2 and Speed 4.
    ''' </summary>
    Private Sub CalculateAndSaveRotorEvalTest(ByVal RotEvalATD As ActiveTestData, ByVal demodData As ActiveTestData.clsDemodulation)
        RotEvalATD.RotEval.Speed = demodData.Speed
        If demodData.Speed_lc_status Then
            RotEvalATD.RotEval.Speed_lc_status = 1
            RotEvalATD.RotEval.Slip_lc_status = 1
            RotEvalATD.RotEval.Slip = 2
            RotEvalATD.RotEval.Speed = 4
        End If
        _calculationLog.SetupCalculationLog(RotEvalATD)
        Dim RotEvalCalc = New Global.Emax.belmemex.emax.calculations.RotEval(_refs, RotEvalATD)
        If RotEvalCalc.CalcSpectrum(True, False, 1) Then
            ' PFAmp runs only for a positive, unflagged speed. A demod speed of 1780 with no flag
            ' runs it; a flagged demod sets Speed 4 with status 1, so it is skipped.
            If RotEvalATD.RotEval.Speed > 0 And RotEvalATD.RotEval.Speed_lc_status = 0 Then
                EmaxCalculations.PFAmp(RotEvalATD)
            End If
            EmaxCalculations.SetDefaultValues(RotEvalATD)
            Dim saveRotor = New SaveRotorEvaluationData(RotEvalATD)
            If saveRotor.Save(False, Nothing, True) Then
                RotEvalATD.com.m_IsTestSaved = True
            End If
        Else
            Return
        End If
    End Sub

    Private Sub CalculateAndSaveDemodTest(ByVal DemodATD As ActiveTestData, ByVal dsTestSetup As DataSet, ByVal testTime As DateTime, ByVal selection As String)
        Dim speed_scanned As Single
        ' The nameplate speed is copied first so it is available to the calculation and to speed
        ' verification.
        DemodATD.demod.NPOperatingSpeed = DemodATD.com.m_NPSpeed
        _calculationLog.SetupCalculationLog(DemodATD)
        Dim DemodCalc = New Global.Emax.belmemex.emax.calculations.Demod(_refs, DemodATD, Nothing)
        If DemodCalc.CalcSpectrum(True, False, Nothing, False) Then
            ' VerifySpeed returns a verdict and fills speed_scanned. Verdicts not listed below
            ' leave that value as returned.
            Dim verify = DemodCalc.VerifySpeed(DemodATD, speed_scanned)
            ' The selection is compared ignoring case to decide whether to take the graph
            ' branch.
            If selection.ToLower() = "AutoShowGraphs".ToLower() Then
                Select Case verify
                    Case SpeedVerification.UseORDemodValue
                        DemodATD.demod.Speed = speed_scanned
                    Case SpeedVerification.NeedToUserVerify
                        speed_scanned = DemodCalc.UserVerifySpeed(_refs.UI)
                    Case SpeedVerification.UseNameplate
                        speed_scanned = DemodCalc.UserVerifySpeed(_refs.UI)
                    Case SpeedVerification.UserVerified
                        speed_scanned = DemodCalc.UserVerifySpeed(_refs.UI)
                End Select
            Else
                ' Without graphs, only UseORDemodValue keeps the scanned speed; every other
                ' verdict zeroes it.
                If verify = SpeedVerification.UseORDemodValue Then
                    DemodATD.demod.Speed = speed_scanned
                Else
                    speed_scanned = 0
                End If
            End If

            ' Speed and status are settled from the scanned value. For example, without graphs and
            ' a UseNameplate verdict, Speed becomes 0 with status 1; a scanned 1780 gives Speed
            ' 1780 with status 0.
            If speed_scanned > 0 Then
                DemodATD.demod.Speed = speed_scanned
                DemodATD.demod.Speed_lc_status = 0
            Else
                DemodATD.demod.Speed = 0
                DemodATD.demod.Speed_lc_status = 1
            End If
            EmaxCalculations.SetDefaultValues(DemodATD)
            Dim saveDemod = New SaveDemodData(DemodATD)
            ' Only a successful save marks the test saved. A failed spectrum calculation skips
            ' both the speed handling and the save.
            If saveDemod.Save(False, Nothing, True) Then
                DemodATD.com.m_IsTestSaved = True
            End If
        End If
    End Sub
End Class
