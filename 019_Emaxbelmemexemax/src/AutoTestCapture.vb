' Runs one automatic online capture for the selected asset and turns it into four saved tests:
' demodulation, rotor evaluation, eccentricity and power. RunTest drives the work. It fills the
' OnlineCapture header in ATD and reads the sampling definitions. It then captures all four raw
' buffers in one call, copies common data and per-test set-up values onto each test's
' ActiveTestData, and calculates and saves each test in a fixed order. Demodulation runs first
' because its speed and status feed the rotor evaluation and eccentricity steps. Any test that
' fails to calculate or save stays unsaved and is named in a single error message.
Imports System.Math
Imports ZenroLin.belmemex.emax
Imports Emax.belmemex.emax.calculations

Public Class AutoTestCapture
    ''' <summary>
    ''' Header of the capture itself, typed OnlineCapture in RunTest; it is what RunTest returns in
    ''' every non-throwing path, including early exits.
    ''' </summary>
    Public Property ATD As ZenroLin.belmemex.emax.ActiveTestData = New ZenroLin.belmemex.emax.ActiveTestData
    ''' <summary>
    ''' Holds the MCIRunM component's Online value, read once in the constructor.
    ''' </summary>
    Public Property Online
    ''' <summary>
    ''' Each of the four per-test holders gets its test type in RunTest and receives its share of
    ''' the single capture; they are listed together in RunTest's testATDs list.
    ''' </summary>
    Public Property DemodATD As ZenroLin.belmemex.emax.ActiveTestData = New ZenroLin.belmemex.emax.ActiveTestData
    Public Property RotEvalATD As ZenroLin.belmemex.emax.ActiveTestData = New ZenroLin.belmemex.emax.ActiveTestData
    Public Property EccenATD As ZenroLin.belmemex.emax.ActiveTestData = New ZenroLin.belmemex.emax.ActiveTestData
    Public Property PowerATD As ZenroLin.belmemex.emax.ActiveTestData = New ZenroLin.belmemex.emax.ActiveTestData
    Dim _refs As ReferenceObjects
    ''' <summary>
    ''' One log shared by all four calculation steps; each step calls SetupCalculationLog with its
    ''' own ActiveTestData before calculating, so the log follows the test currently being
    ''' calculated.
    ''' </summary>
    Dim _calculationLog As CalculationLog
    ''' <summary>
    ''' Source of the asset identity, line frequency, Mtap flag, phase angle and set-up DataSet used
    ''' throughout RunTest.
    ''' </summary>
    Dim testSetup As ZenroLin.Emax.Test.EmaxAutoTestSetup

    Sub New(emaxTestSetup As ZenroLin.Emax.Test.EmaxAutoTestSetup, refs As ReferenceObjects)
        _refs = refs
        testSetup = emaxTestSetup
        ' Late-bound lookup by component name; the value is read now, so later changes to that
        ' component are not seen by this object.
        Online = _refs.GetComponentRef("MCIRunM").Online
        _calculationLog = New CalculationLog(_refs.UI)
    End Sub

    ''' <summary>
    ''' One online capture, then demodulation (its speed serves the others), rotor evaluation,
    ''' eccentricity and power calculated and saved for the selected asset. Returns the capture
    ''' (OnlineCapture), also when the definitions or the capture fail.
    ''' </summary>
    Public Function RunTest() As ActiveTestData
        Try
            ' ATD is a public settable property, so it is rebuilt only when a caller cleared it;
            ' an existing header is reused and overwritten field by field.
            If ATD Is Nothing Then ATD = New ActiveTestData
            ATD.setpdoRef(_refs.Pdo)
            ATD.setUiRef(_refs.UI)
            ATD.assemblyLocation = _refs.Location
            ATD.com.m_TestTypeId = BelmemexTestTypes.OnlineCapture
            ATD.com.m_AssetUUID = testSetup.SelectionIdentification.AssetUUID
            ATD.com.m_AssetOrgSite = testSetup.SelectionIdentification.AssetOrgSite
            Dim dsTestSetup As DataSet = testSetup.TestSetupDS
            ' The wye flag comes from testSetup.PhaseAngle alone: 0 gives False, any other value
            ' gives True.
            SetWyeConnectionSwitch(dsTestSetup)
            Dim usingMtapPT As Boolean = testSetup.UseMtap2Voltage
            ATD.com.m_UsingMtapPT = usingMtapPT
            Mtap.SetMtapInfoOnATD(ATD)

            DemodATD.com.m_TestTypeId = BelmemexTestTypes.OnlineBroken
            RotEvalATD.com.m_TestTypeId = BelmemexTestTypes.OnlineRotorR
            EccenATD.com.m_TestTypeId = BelmemexTestTypes.OnlineAirGapEccen
            PowerATD.com.m_TestTypeId = BelmemexTestTypes.OnlinePowerQuality
            ' This order drives the per-test time offsets at the date step (Demod +0 s, RotEval +1
            ' s, Eccen +2 s, Power +3 s) and the order of names in the failed-save message.
            Dim testATDs As New List(Of ActiveTestData) From {DemodATD, RotEvalATD, EccenATD, PowerATD}

            Dim testDefs(,) As String = Nothing
            Dim emaxDef As New EmaxDefinition(ATD.assemblyLocation)
            ' If the definition array can't be read, the header ATD is returned before any capture
            ' and none of the four tests is touched.
            If Not emaxDef.GetTestDefArray(testDefs, New String() {"11", "13", "14", "15"}) Then Return ATD
            Dim revSpaceIndex As Long
            Dim rotEvalFactor As Single
            emaxDef.GetTestDef(BelmemexTestTypes.OnlineBroken, DemodATD.demod.SampNum, DemodATD.demod.SampFreqFactor)
            ' The rotor evaluation's count and factor are kept in locals. They go to AutoCapture
            ' and are only stored on RotEvalATD.RotEval after the capture returns.
            emaxDef.GetTestDef(BelmemexTestTypes.OnlineRotorR, revSpaceIndex, rotEvalFactor)
            emaxDef.GetTestDef(BelmemexTestTypes.OnlineAirGapEccen, EccenATD.eccen.SampNum, EccenATD.eccen.SampFreqFactor)
            emaxDef.GetTestDef(BelmemexTestTypes.OnlinePowerQuality, PowerATD.power.SampNum, PowerATD.power.SampFreqFactor)

            ' The capture fills all four raw buffers in one pass, the rotor evaluation's taken from the demodulation's at
            ' its definition's count and rate (a rate of 0 overflowed).
            Dim powerRaw(), eccenRaw(), demodRaw(), rotEvalRaw() As Integer
            Dim powerFreq, eccenFreq, demodFreq, rotEvalFreq As Single
            Dim noError As Boolean = New ClsTest(_refs).AutoCapture(testDefs, testSetup.LineFrequency, powerRaw, powerFreq, eccenRaw, eccenFreq,
                                                                    demodRaw, demodFreq, rotEvalRaw, rotEvalFreq, revSpaceIndex, rotEvalFactor, ATD)
            PowerATD.power.RawData = powerRaw
            PowerATD.power.SampFreq = powerFreq
            EccenATD.eccen.rawData = eccenRaw
            EccenATD.eccen.SampFreq = eccenFreq
            DemodATD.demod.rawData = demodRaw
            DemodATD.demod.SampFreq = demodFreq
            RotEvalATD.RotEval.rawData = rotEvalRaw
            RotEvalATD.RotEval.SampFreq = rotEvalFreq
            RotEvalATD.RotEval.SampNum = revSpaceIndex
            RotEvalATD.RotEval.SampFreqFactor = rotEvalFactor
            ' The buffers and rates are copied onto the four tests before this check. A failed
            ' capture therefore still leaves whatever AutoCapture returned on them, and RunTest
            ' returns without calculating or saving anything.
            If Not noError Then Return ATD

            ' One UTC instant is the time base for all four tests; only the stored times are
            ' offset from it.
            Dim testTime As DateTime = Now.ToUniversalTime
            ' The summary is looked up by the active selection's asset, not testSetup's; it
            ' supplies each test's name and section fields later.
            Dim dsAssetTechSummary As DataSet = _refs.Pdo.getBelmeMexTechSummaryByAssetList(_refs.ActiveSelection.test.asset_UUID)
            ' A single location id is shared by all four tests; it is 0 when the set-up has no
            ' matching location row.
            Dim testLocId As Integer = GetSelectedTestLocation(dsTestSetup)
            For Each testATD As ActiveTestData In testATDs
                testATD.setUiRef(_refs.UI)
                testATD.assemblyLocation = _refs.Location
                testATD.setpdoRef(_refs.Pdo)
                ' Reset to False here; only a successful Save sets it True. A test whose
                ' calculation fails is therefore reported as not saved as well.
                testATD.com.m_IsTestSaved = False
                testATD.com.isAutoTest = True
                testATD.com.FormSizeIsCompact = True
                testATD.com.m_UsingMtapPT = usingMtapPT
                testATD.com.m_testLocItemID = testLocId
                ' Takes the first summary row for the test type; with no row the (0) index throws,
                ' and the outer Catch shows and rethrows the error.
                testATD.com.m_TestName = dsAssetTechSummary.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " & testATD.com.m_TestTypeId)(0).Item("test_name")
                ' The tests a second apart: they share measurement locations, whose events are keyed by location and time.
                testATD.com.m_GMTTestDateTime = Global.belmemex.util.General.convertTestDateTime(testTime.AddSeconds(testATDs.IndexOf(testATD)), testATD.com.m_TestTypeId)
                ' Unlike the stored time, the display time has no per-test offset, so all four
                ' show the same time.
                testATD.com.m_GMTDisplayTestDateTime = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(testTime)
                testATD.com.m_Mode = Mode.CaptureAndLoad
                testATD.com.dsTestSetup = dsTestSetup
                ' Every test inherits the data quality recorded on the capture header.
                testATD.com.m_TestDataQuality = ATD.com.m_TestDataQuality
                Dim retriever As New ATDRetriever(_refs)
                retriever.GetCommonActiveData(testATD, Nothing, False)
                ' The test's own set-up values come after the common data and take precedence over it.
                SetAutoTestPropertiesOnAtd(testATD, testATD.com.m_TestTypeId, dsTestSetup)
                ' The template depends on test type, asset section type and the selected asset, so
                ' each test gets its own.
                testATD.com.m_TestDataTemplate = _refs.Pdo.getBelmeMexTestTemplate(testATD.com.m_TestTypeId, CInt(testSetup.AssetSectionType), testSetup.SelectionIdentification.AssetUUID, testSetup.SelectionIdentification.AssetOrgSite)
            Next

            ' Each test's calculation and save is preceded by pointing the active selection's test
            ' fields at that test's section row. Demodulation goes first because the rotor and
            ' eccentricity steps read its Speed and Speed_lc_status.
            SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlineBroken)
            CalculateAndSaveDemodTest(DemodATD, dsTestSetup, testTime, "")
            SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlineRotorR)
            CalculateAndSaveRotorEvalTest(RotEvalATD, DemodATD.demod)
            SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlineAirGapEccen)
            CalculateAndSaveEccentricityTest(EccenATD, DemodATD.demod)
            ' Set before the power calculation so CalcPower sees it; it is 8 on M-series units and
            ' 0 otherwise.
            PowerATD.power.BelmemexTechTypeId = GetCorrectTechTypeId()
            SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary, BelmemexTestTypes.OnlinePowerQuality)
            CalculateAndSavePowerTest(PowerATD)
            DisplayFailedTestSaves(testATDs)

            ' Only when all four saved are they loaded from the saved data.
            If DemodATD.com.m_IsTestSaved And RotEvalATD.com.m_IsTestSaved And EccenATD.com.m_IsTestSaved And PowerATD.com.m_IsTestSaved Then
                For Each testATD As ActiveTestData In testATDs
                    testATD.com.m_Mode = Mode.LoadFromFile
                Next
            End If
            ' Set even when saves failed; it is the power test's stored time, i.e. the base time
            ' plus three seconds after conversion.
            _refs.ActiveSelection.actualLogFileTime = PowerATD.com.m_GMTTestDateTime
            Return ATD
        Catch ex As Exception
            ' The error is shown first; the bare Throw then passes the same exception on with its
            ' original stack.
            Debug.DisplayError(ex)
            Throw
        End Try
    End Function

    Private Function IsTestSelectionTest(selection As String) As Boolean
        ' The comparison is case-insensitive. For example, "autofaultzones" returns False, while
        ' any other text, including an empty string, returns True.
        If selection.ToLower <> "AutoFaultZones".ToLower And selection.ToLower <> "AutoTestXMLResults".ToLower Then Return True
        Return False
    End Function

    Private Function ShouldSetMtapPT(selection As String) As Boolean
        If IsTestSelectionTest(selection) Then
            ' For a test selection the Mtap flag follows the set-up's UseMtap2Voltage; for the two
            ' special selections it is always True.
            Return testSetup.UseMtap2Voltage
        Else
            Return True
        End If
    End Function

    Private Function FoundCalValues(testSetupDS As DataSet) As Boolean
        ' The probe dialog opens only when no calibration value is found. Cancelling returns
        ' False; closing it any other way returns True.
        Dim foundCal As Boolean = PreModularCalValues.findCalValueForAuto(testSetupDS, Me._refs.Location, _refs.UI)
        If foundCal = False Then
            Dim dlgSelectProbeSettings As New FormSelectProbeSettings(_refs)
            dlgSelectProbeSettings.setUiRef(_refs.UI)
            dlgSelectProbeSettings.setpdoRef(_refs.Pdo)
            dlgSelectProbeSettings.setAssemblyLocation = _refs.Location
            dlgSelectProbeSettings.FormInitialize(testSetupDS)
            dlgSelectProbeSettings.StartPosition = FormStartPosition.CenterScreen
            Dim dlgResult As DialogResult = dlgSelectProbeSettings.ShowDialog
            ' Disposed right after ShowDialog returns, because a modal form is not disposed on
            ' close; the result is read first.
            dlgSelectProbeSettings.Dispose()
            If dlgResult = Windows.Forms.DialogResult.Cancel Then Return False
        End If
        Return True
    End Function

    Private Sub PromptUserForTestLocation(testSetupDS As DataSet)
        ' Late-bound call through the AssetManager component, passing the set-up DataSet and the
        ' Power test type.
        _refs.GetComponentRef("AssetManager").methodinterface("showTestLocSelection", New Object() {testSetupDS, BelmemexTestTypes.Power, False})
    End Sub

    Private Sub SetWyeConnectionSwitch(dsTestSetup As DataSet)
        If testSetup.PhaseAngle = 0 Then
            ATD.com.WyeConnection = False
        Else
            ATD.com.WyeConnection = True
        End If
    End Sub

    Private Function GetSelectedTestLocation(testSetupDS As DataSet) As Integer
        ' Only the first location row for test_type_id '16' is used. With no row, Return Nothing
        ' yields 0 for an Integer.
        Dim dsRow As DataRow() = testSetupDS.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '16'")
        If dsRow.Length > 0 Then
            Return dsRow(0).Item("test_loc_item_id")
        End If
        Return Nothing
    End Function

    Private Function GetCorrectTechTypeId() As Integer
        ' Currently checking for fault zones we are always using Mtap
        ' Additional logic would be needed to check for Mtap1
        Dim correctTechType As Integer
        If _refs.UI.isMseries Then
            correctTechType = 8
        Else
        End If
        ' Unless isMseries, correctTechType keeps the Integer default of 0.
        Return correctTechType
    End Function

    Private Sub SetAutoTestPropertiesOnAtd(atd As ActiveTestData, testTypeId As Integer, ds As DataSet)
        Dim carrierFreqRows As DataRow()
        Dim ptValueRows As DataRow()
        ' Filter shared by most cases below. When several rows match, only the first one returned
        ' by Select is used.
        Dim selection As String = "(test_type_id='16' OR test_type_id='18')"
        Select Case testTypeId
            ' Cases compare testTypeId against testConfig constants. A type matching no case sets
            ' no set-up values, but Mtap info is still applied at the end.
            Case testConfig.Eccentricity
                If testTypeId = testConfig.Eccentricity Then
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " + selection)
                Else
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " + selection)
                End If
                If carrierFreqRows.Length > 0 Then
                    ' data_value is assigned by implicit conversion, so a DBNull value in that
                    ' column would throw rather than leave the property unset.
                    atd.eccen.CarrierFreq = carrierFreqRows(0).Item("data_value")
                End If

                ptValueRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " + selection)
                If ptValueRows.Length > 0 Then
                    atd.eccen.CurrentTransformer = ptValueRows(0).Item("data_value")
                End If

                Dim ProbeRows As DataRow()
                ProbeRows = ds.Tables("q_belmemex_ts_probe").Select(selection)
                If ProbeRows.Length > 0 Then
                    atd.eccen.ProbeSetting = ProbeRows(0).Item("probe_id")
                End If

            ' The inrush reads filter on test_type_id '12' directly instead of the shared
            ' selection; only the probe lookup uses the shared selection.
            Case testConfig.Inrush1
                carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='19'")
                If carrierFreqRows.Length > 0 Then
                    atd.inrush.CarrierFreq = carrierFreqRows(0).Item("data_value")
                End If

                ptValueRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='1'")
                If ptValueRows.Length > 0 Then
                    atd.inrush.CurrentTransformer = ptValueRows(0).Item("data_value")
                End If

                Dim TriggerTypeRows As DataRow()

                TriggerTypeRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='2'")
                If TriggerTypeRows.Length > 0 Then
                    atd.inrush.TriggerType = TriggerTypeRows(0).Item("data_value")
                End If

                Dim TriggerChannelRows As DataRow()

                TriggerChannelRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='4'")
                If TriggerChannelRows.Length > 0 Then
                    atd.inrush.Channel = TriggerChannelRows(0).Item("data_value")
                End If

                Dim CaptureLengthRows As DataRow()

                CaptureLengthRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='5'")
                If CaptureLengthRows.Length > 0 Then
                    atd.inrush.CaptureLength = CaptureLengthRows(0).Item("data_value")
                End If

                Dim PreTriggerLengthRows As DataRow()

                PreTriggerLengthRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("test_type_id='12' AND ts_nc_id='6'")
                If PreTriggerLengthRows.Length > 0 Then
                    atd.inrush.PreTriggerLengthIndex = PreTriggerLengthRows(0).Item("data_value")
                End If
                Dim ProbeRows As DataRow()
                ProbeRows = ds.Tables("q_belmemex_ts_probe").Select(selection)
                If ProbeRows.Length > 0 Then
                    atd.inrush.ProbeSetting = ProbeRows(0).Item("probe_id")
                End If

            Case testConfig.Power1, testConfig.MotorStart1, testConfig.Power2
                ' Power1 takes its carrier value from ts_nc_id 19; MotorStart1 and Power2 take it
                ' from ts_nc_id 24. All other power fields share the same ids.
                If testTypeId = testConfig.Power1 Then
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " + selection)
                Else
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " + selection)
                End If
                If carrierFreqRows.Length > 0 Then
                    atd.power.CarrierFreq = carrierFreqRows(0).Item("data_value")
                End If

                ptValueRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " + selection)
                If ptValueRows.Length > 0 Then
                    atd.power.CurrentTransformer = ptValueRows(0).Item("data_value")
                End If

                Dim ptValueRoe As DataRow()

                ptValueRoe = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='7' AND " + selection)
                If ptValueRoe.Length > 0 Then
                    atd.power.PotentialTransformer = ptValueRoe(0).Item("data_value")
                End If

                Dim phaseConfigRows As DataRow()

                phaseConfigRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='8' AND " + selection)
                If phaseConfigRows.Length > 0 Then
                    atd.power.PhaseConfiguration = phaseConfigRows(0).Item("data_value")
                End If
                Dim phaseRotaionRows As DataRow()

                phaseRotaionRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='9' AND " + selection)
                If phaseRotaionRows.Length > 0 Then
                    atd.power.PhaseRotationSeq = phaseRotaionRows(0).Item("data_value")
                End If

                Dim PhaseAngleRows As DataRow()

                PhaseAngleRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='21' AND " + selection)
                If PhaseAngleRows.Length > 0 Then
                    atd.power.PhaseAngle = PhaseAngleRows(0).Item("data_value")
                End If
                Dim MissingCurrentsRows As DataRow()

                MissingCurrentsRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='12' AND " + selection)
                If MissingCurrentsRows.Length > 0 Then
                    atd.power.MissingCurrents = MissingCurrentsRows(0).Item("data_value")
                End If

                Dim ProbeRows As DataRow()

                ProbeRows = ds.Tables("q_belmemex_ts_probe").Select(selection)
                If ProbeRows.Length > 0 Then
                    atd.power.ProbeSetting = ProbeRows(0).Item("probe_id")
                End If

            Case testConfig.RotorEval1, testConfig.RotorEval2
                ' RotorEval1 reads ts_nc_id 19 for the carrier value and RotorEval2 reads 24,
                ' following the same split as the power types.
                If testTypeId = testConfig.RotorEval1 Then
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " + selection)
                Else
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " + selection)
                End If
                If carrierFreqRows.Length > 0 Then

                    atd.RotEval.CarrierFreq = carrierFreqRows(0).Item("data_value")
                End If

                ptValueRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " + selection)
                If ptValueRows.Length > 0 Then

                    atd.RotEval.CurrentTransformer = ptValueRows(0).Item("data_value")
                End If


                Dim ProbeRows As DataRow()
                ProbeRows = ds.Tables("q_belmemex_ts_probe").Select(selection)
                If ProbeRows.Length > 0 Then
                    atd.RotEval.ProbeSetting = ProbeRows(0).Item("probe_id")
                End If

            Case testConfig.Demod
                If testTypeId = testConfig.Demod Then
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='19' AND " + selection)
                Else
                    carrierFreqRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='24' AND " + selection)
                End If
                If carrierFreqRows.Length > 0 Then
                    atd.demod.CarrierFreq = carrierFreqRows(0).Item("data_value")
                End If

                ptValueRows = ds.Tables("q_belmemex_ts_num_data_by_asset").Select("ts_nc_id='1' AND " + selection)
                If ptValueRows.Length > 0 Then
                    atd.demod.CurrentTransformer = ptValueRows(0).Item("data_value")
                End If


                Dim ProbeRows As DataRow()
                ProbeRows = ds.Tables("q_belmemex_ts_probe").Select(selection)
                If ProbeRows.Length > 0 Then
                    atd.demod.ProbeSetting = ProbeRows(0).Item("probe_id")
                End If

        End Select
        ' Runs for every test type after the set-up values are applied, so Mtap information is
        ' laid over them.
        Mtap.SetMtapInfoOnATD(atd)
    End Sub

    Private Sub DisplayFailedTestSaves(testATDs As List(Of ActiveTestData))
        ' The asset view is refreshed before any message, whether or not a save failed.
        _refs.UI.RefreshAndUpdateInfo(PowerATD.com.m_AssetUUID)
        Dim failedToSaveTestNames As String = ""
        For Each testATD As ZenroLin.belmemex.emax.ActiveTestData In testATDs
            If testATD.com.m_IsTestSaved = False Then
                ' Builds a comma-separated list in testATDs order; for example, failed
                ' demodulation and power tests give their two names joined by ", ".
                If failedToSaveTestNames <> "" Then
                    failedToSaveTestNames += ", "
                End If
                failedToSaveTestNames += testATD.com.m_TestName
            End If
        Next
        ' Nothing is shown when every test saved, since the list then stays empty.
        If failedToSaveTestNames <> "" Then
            failedToSaveTestNames = Global.belmemex.util.MultiLang.TranslateFormat("The following test did not save: {0}", failedToSaveTestNames)
            InformUser.ProgramError(failedToSaveTestNames, Global.belmemex.util.MultiLang.Translate("Save Failed"))
        End If
    End Sub

    Private Sub SetActiveselectionPropertiesToCurrentTest(dsAssetTechSummary As DataSet, testTypeId As Integer)
        ' Uses the first summary row for the test type; with none, the (0) index throws inside
        ' RunTest's Try.
        Dim RowsAssetTechSummaryPowerTest As DataRow() = dsAssetTechSummary.Tables("q_belmemex_tech_summary_by_asset_id").Select("test_type_id = " + testTypeId.ToString)

        _refs.ActiveSelection.test.belmemex_as_sect_id = RowsAssetTechSummaryPowerTest(0).Item("belmemex_as_sect_id")
        ' The tech type is set to "2" for each of the four tests, whatever the summary row holds.
        _refs.ActiveSelection.test.tech_type_id = CStr(2)
        _refs.ActiveSelection.test.belmemex_as_sect_name = RowsAssetTechSummaryPowerTest(0).Item("belmemex_as_sect_name")
        _refs.ActiveSelection.test.belmemex_class_name = RowsAssetTechSummaryPowerTest(0).Item("belmemex_class_name")
    End Sub

    Private Sub CalculateAndSavePowerTest(powerATD As ActiveTestData)
        ' The log is set up before the calculation so the entries for this test go to it.
        _calculationLog.SetupCalculationLog(powerATD)
        Dim CalcRef As New calculations.Power(_refs, powerATD)
        ' A failed calculation exits before SetDefaultValues and Save, leaving m_IsTestSaved False
        ' for the failure message.
        If CalcRef.CalcPower(True, 1) = False Then Exit Sub
        EmaxCalculations.SetDefaultValues(powerATD)
        Dim SaveData As New SavePowerData(powerATD)
        If SaveData.Save() = True Then
            powerATD.com.m_IsTestSaved = True
        End If
    End Sub

    Private Sub CalculateAndSaveEccentricityTest(eccenATD As ActiveTestData, demodData As ActiveTestData.clsDemodulation)
        ' The speed is copied first and may be overwritten below. NPBars is moved from the common
        ' data into the spectrum spec before calculating.
        eccenATD.eccen.Speed = demodData.Speed
        eccenATD.eccen.Spec.NPBars = eccenATD.com.m_NPBars
        _calculationLog.SetupCalculationLog(eccenATD)
        Dim calcEccen As New calculations.Eccen(_refs, eccenATD)
        ' When demodulation did not find a speed, eccentricity gets status LC_Not_Found and a
        ' Speed of 4 instead of the demodulation's value.
        If demodData.Speed_lc_status <> LCStatus.LC_Found Then
            eccenATD.eccen.Speed_lc_status = LCStatus.LC_Not_Found
            eccenATD.eccen.Speed = 4
        End If
        If calcEccen.CalcSpectrum(True, False, False) = False Then Exit Sub
        ' Defaults are applied after the spectrum and before the chart limits, eccentricity points
        ' and save.
        EmaxCalculations.SetDefaultValues(eccenATD)
        calcEccen.calcChartMaxMin()
        calcEccen.CalcSpectrumEccenPoints(False, False, True)
        Dim SaveData As New SaveEccentricityData(eccenATD)
        If SaveData.Save() = True Then
            eccenATD.com.m_IsTestSaved = True
        End If
    End Sub

    Private Sub CalculateAndSaveRotorEvalTest(RotEvalATD As ActiveTestData, demodData As ActiveTestData.clsDemodulation)
        ' The demodulation speed is copied and, when its status isn't LC_Found, replaced together
        ' with the slip and both statuses.
        RotEvalATD.RotEval.Speed = demodData.Speed
        If demodData.Speed_lc_status <> LCStatus.LC_Found Then
            RotEvalATD.RotEval.Speed_lc_status = LCStatus.LC_Not_Found
            RotEvalATD.RotEval.Slip_lc_status = LCStatus.LC_Not_Found
            RotEvalATD.RotEval.Slip = 2
            RotEvalATD.RotEval.Speed = 4
        End If
        _calculationLog.SetupCalculationLog(RotEvalATD)
        Dim CalcRef As New calculations.RotEval(_refs, RotEvalATD)
        If CalcRef.CalcSpectrum(True, False, 1) = False Then Exit Sub
        ' This reads RotEval's own status. The method itself only ever sets it to LC_Not_Found, so
        ' when demodulation found no speed, PFAmp is skipped.
        If RotEvalATD.RotEval.Speed > 0 And RotEvalATD.RotEval.Speed_lc_status = LCStatus.LC_Found Then
            ' idealy m_RotEvalATD.RotEval.Speed_lc_status Is Not LCStatus.LC_Found would be used a Else - Until we have the PF cleaned up
            EmaxCalculations.PFAmp(RotEvalATD)
        End If
        EmaxCalculations.SetDefaultValues(RotEvalATD)
        Dim SaveData As New SaveRotorEvaluationData(RotEvalATD)
        If SaveData.Save() = True Then
            RotEvalATD.com.m_IsTestSaved = True
        End If
    End Sub

    Private Sub CalculateAndSaveDemodTest(DemodATD As ActiveTestData, dsTestSetup As DataSet, testTime As DateTime, selection As String)
        Dim speed As Single

        ' The nameplate speed is copied into the demodulation data before the spectrum is
        ' calculated.
        DemodATD.demod.NPOperatingSpeed = DemodATD.com.m_NPSpeed
        _calculationLog.SetupCalculationLog(DemodATD)
        Dim CalcRef As New calculations.Demod(_refs, DemodATD)
        ' A failed spectrum exits before speed and its status are set here. The rotor and
        ' eccentricity steps then read whatever those fields already held.
        If CalcRef.CalcSpectrum(True, False) = False Then Exit Sub
        Dim SpeedStatus As SpeedVerification
        SpeedStatus = CalcRef.VerifySpeed(DemodATD, speed)
        ' RunTest passes an empty selection, which never equals the lowercased literal, so that
        ' call takes the non-interactive branch below.
        If selection = "AutoShowGraphs".ToLower Then
            ' In the interactive branch, the three user-verify statuses ask the user for a speed,
            ' and that result decides the outcome at the final check.
            Select Case SpeedStatus
                Case SpeedVerification.AutoVerified
                    DemodATD.demod.Speed = speed
                Case SpeedVerification.UserVerifyRPMLC
                    speed = CalcRef.UserVerifySpeed(_refs.UI)
                Case SpeedVerification.UserVerifyRPM
                    speed = CalcRef.UserVerifySpeed(_refs.UI)
                Case SpeedVerification.UserChangeFiles
                    speed = CalcRef.UserVerifySpeed(_refs.UI)
            End Select
        Else
            ' Only AutoVerified keeps the speed. Any other status zeroes it; for example,
            ' UserVerifyRPM with a found 1750 ends as Speed 0 and LC_Not_Found.
            If SpeedStatus = SpeedVerification.AutoVerified Then
                DemodATD.demod.Speed = speed
            Else
                speed = Nothing
            End If

        End If
        ' Nothing for a Single is 0, so this is speed > 0. A zero or negative speed gives Speed 0
        ' and LC_Not_Found.
        If speed > Nothing Then
            DemodATD.demod.Speed = speed
            DemodATD.demod.Speed_lc_status = LCStatus.LC_Found
        Else
            DemodATD.demod.Speed = 0
            DemodATD.demod.Speed_lc_status = LCStatus.LC_Not_Found
        End If
        ' Defaults are applied after the speed is settled, so the saved data includes the final
        ' speed and status.
        EmaxCalculations.SetDefaultValues(DemodATD)
        Dim SaveData As New SaveDemodData(DemodATD)
        If SaveData.Save() = True Then
            DemodATD.com.m_IsTestSaved = True
        Else
        End If

    End Sub
End Class
