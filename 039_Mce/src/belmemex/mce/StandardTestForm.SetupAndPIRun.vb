Namespace belmemex.mce
''' <summary>
''' The simplified standard test's members that its other files call and none of them holds: the
''' set-up run before the form is stacked, the PI run and the alarm display of its readings.
''' </summary>
Partial Public Class StandardTestForm

    ''' <summary>
    ''' Reads the selected asset and its test setup (TestSetupDS), lays out the grid for the test
    ''' type and takes the tester. LoadStatus tells whether it succeeded.
    ''' </summary>
    Public Sub FormInitialize(Optional ByVal auto_button As Boolean = False)
        _LoadStatus = False
        Try
            GetBelmemexTechTypeId.UiRef = UI
            _MCERun = CType(UI.getComponentRef("MCERunNet"), IMCERun)
            _AA = UI.getComponentRef("Alert Alarm")
            _charting = UI.getComponentRef("Charting")
            _assetManager = UI.getComponentRef("AssetManager")
            _overRangeDataSet = pdo.getMlocOverRangeList()
            _autoTestButton = auto_button

            Dim selection As Object = UI.activeSelection
            _assetOrgSite = selection.asset.asset_org_site
            _assetUUID = selection.asset.asset_UUID
            _assetName = selection.asset.name
            _agentName = selection.agent.agent_name
            _assetLocation = selection.asset.asset_location
            _asDBSite = selection.asset.as_db_site
            _asDBId = selection.asset.as_db_id
            _asTypeCode = selection.asset.as_type_code
            _healthLevelID = Val(selection.asset.lc_health_level_id)
            _belmemexAssetSectionId = selection.test.belmemex_as_sect_id
            _belmemexAssetSectionName = selection.test.belmemex_as_sect_name
            _belmemexTechClassName = selection.test.belmemex_class_name
            _testTypeId = selection.test.test_type_id
            ' The section's type by its id, as StandardTest.GetMotorSectionType takes it: FillOutDataGrid lays out the DC rows by it.
            Select Case _belmemexAssetSectionId
                Case 4, 20 : _sectionType = MotorSectionType.DCArmature
                Case 5, 21 : _sectionType = MotorSectionType.DCField
                Case 25, 26 : _sectionType = MotorSectionType.DCSeries
                Case 27, 28 : _sectionType = MotorSectionType.DCInterpoles
            End Select
            _doAutoTest = auto_button OrElse _testTypeId = ZenroLin.BelmemexTestTypes.AUTO

            Dim startTime As Date = Now.ToUniversalTime
            _displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(startTime)
            _gmtDateTime = Global.belmemex.util.General.convertTestDateTime(startTime, _testTypeId)
            _piDisplayDateTime = _displayDateTime
            _piGMTDateTime = Global.belmemex.util.General.convertTestDateTime(startTime, 2)

            Dim setup As DataSet = TestSetupDS
            _selectedVoltage = SetupValue(setup, 15, 500)
            _testFreq = SetupValue(setup, 18, 1200)
            _ambTemp = SetupValue(setup, 16, 40)
            _chargeTime = StandardTest.ChargeTimeFromTestSetup(setup, _belmemexAssetSectionId, _testTypeId)
            ' The test location picked for the test on the section (its set-up's location control), as BarToBarTestForm reads its own.
            _testLocID = StandardTest.TestLocationFromTestSetup(setup, _belmemexAssetSectionId, _testTypeId)
            _lowLimitEnabled = (SetupValue(setup, 11, 2) = 1)
            _defLowLimResis = If(_lowLimitEnabled, SetupValue(setup, 14, 1.5F), -1.0F)
            tboxTemp.Text = _ambTemp.ToString

            ClsUtil.GetCalValues(AssemblyLocation, _calValue, UI.ActiveSelection.hardWare.ZNumber)
            Dim assetSummary As DataSet = pdo.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
            If assetSummary IsNot Nothing AndAlso assetSummary.Tables.Count > 0 Then
                Dim rv = assetSummary.Tables(0).Select("belmemex_as_nc_type_id = '9'")
                Dim rc = assetSummary.Tables(0).Select("belmemex_as_nc_type_id = '8'")
                Dim rf = assetSummary.Tables(0).Select("belmemex_as_nc_type_id = '10'")
                If rv.Length > 0 AndAlso rc.Length > 0 AndAlso rf.Length > 0 Then
                    ClsCalc.CalcScalingFactor(_scaleFactor, CSng(rv(0)("data_value")), CSng(rc(0)("data_value")), CSng(rf(0)("data_value")))
                End If
            End If
            _testDataTemplateDS = pdo.getBelmeMexTestTemplate(CStr(_testTypeId), CStr(_belmemexAssetSectionId), _assetUUID, _assetOrgSite)
            _belmemexMlocTypeID_DA = 24
            _belmemexMlocTypeID_PI = 56
            ' The readings' measurement types, as StandardTest.SetGlobalBelmemexMlocTypeIds sets them: CheckValue looks up
            ' their over-range limits, resolution and alert/alarm limits by them.
            _belmemexMlocTypeID_Res = 50 : _belmemexMlocTypeID_CorrRes = 15 : _belmemexMlocTypeID_Cap = 88 : _belmemexMlocTypeID_CorrRes12 = 46
            _belmemexMlocTypeID_ResPHtoPH = {29, 117, 118} : _belmemexMlocTypeID_IndPHtoPH = {38, 119, 120}
            _belmemexMlocTypeID_AveInd = 7 : _belmemexMlocTypeID_ResImbl = 4 : _belmemexMlocTypeID_IndImbl = 3

            FillOutDataGrid()
            PopulateVoltageBox()
            If UI.runningInSimplified Then AddInitialSimplifiedControls()
            _LoadStatus = True
        Catch ex As Exception
            Debug.DisplayError(ex, "StandardTestForm.FormInitialize")
        End Try
    End Sub

    ''' <summary>A numeric setting of the test setup for this section and test type; default_value without one.</summary>
    Private Function SetupValue(ByVal setup As DataSet, ByVal ts_nc_id As Integer, ByVal default_value As Single) As Single
        If setup Is Nothing OrElse Not setup.Tables.Contains("q_belmemex_ts_num_data_by_asset") Then Return default_value
        Dim rows() As DataRow = setup.Tables("q_belmemex_ts_num_data_by_asset").Select(
            String.Format("belmemex_as_sect_id = '{0}' and test_type_id = '{1}' and ts_nc_id = '{2}'", _belmemexAssetSectionId, _testTypeId, ts_nc_id))
        If rows.Length = 0 OrElse Not IsNumeric(rows(0)("data_value")) Then Return default_value
        Return CSng(rows(0)("data_value"))
    End Function

    ''' <summary>Starts the PI run: the supply at the selected voltage, then one reading every 5 s for the charge time.</summary>
    Private Sub PITest()
        _MaxTests = Math.Max(CInt(_chargeTime / 5), 1)
        ReDim _TestResults(1, Math.Max(_MaxTests, 120) - 1)
        _TestsCompleted = 0
        _PIAvgCount = 0
        _PIAvgStarted = False
        _PIMCENotRespond = False
        ' A run counts as cancelled and incomplete until its readings are in (as StandardTest's PITest).
        _PIDataStatus = DataStatus.UserCancelledTest
        _DADataStatus = DataStatus.UserCancelledTest
        _PILCStatus = DataLCStatus.Incomplete
        _DALCStatus = DataLCStatus.Incomplete
        AddToTestText(MultiLang.Translate("Polarization Index Test"))
        If Not IsPractice Then
            Dim quality As Short = 0
            Dim result As Short = _MCERun.OpenHVCommport(1, AssemblyLocation, IsPractice)
            If result = eReturnValues.noErrors Then result = _MCERun.SetFunction("02", AssemblyLocation, IsPractice)
            If result = eReturnValues.noErrors Then result = _MCERun.SetUISOWithRamping(0, AssemblyLocation, IsPractice)
            If result = eReturnValues.noErrors Then result = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, IsPractice)
            If result = eReturnValues.noErrors Then result = _MCERun.SetUISOWithRamping(CShort(_selectedVoltage), AssemblyLocation, IsPractice)
            If result = eReturnValues.noErrors Then result = _MCERun.HVPowerToleranceCheck(CShort(_selectedVoltage), quality, AssemblyLocation, IsPractice)
            If result <> eReturnValues.noErrors OrElse quality <> eDataQuality.HVON_NO_RDGS Then
                TestStartError()
                Exit Sub
            End If
        End If
        AddToTestText(MultiLang.TranslateFormat("Testing at {0} volts", _selectedVoltage))
        ProgressBar1.Maximum = _MaxTests
        ProgressBar1.Value = 0
        tmrTestTime.Start()
    End Sub

    ''' <summary>One PI reading (tmrTestTime), kept raw (row 0) and smoothed (row 1); EndTest works out the PI (and the DA short of 12) at the end.</summary>
    Private Sub ReadResistance()
        If _userStopTest OrElse _TestsCompleted >= _MaxTests Then
            tmrTestTime.Stop()
            EndTest()
            Exit Sub
        End If
        Dim reading As Single
        If IsPractice Then
            reading = einvalidReadingNumber.PracticeModeResValue
        Else
            Dim quality As Short = 0
            Dim status As Short = _MCERun.ReadResistance(quality, reading, AssemblyLocation, IsPractice)
            If status <> eReturnValues.noErrors OrElse reading = einvalidReadingNumber.einvalidRead Then
                _PIMCENotRespond = True
                _PIDataStatus = DataStatus.NotTested
                _DADataStatus = DataStatus.NotTested
                tmrTestTime.Stop()
                EndTest()
                Exit Sub
            End If
        End If
        _TestResults(0, _TestsCompleted) = reading
        PiDaAveraging()
        _TestsCompleted += 1
        ' The DA part is complete at the 12th reading (60 s): its ratio is worked out then, and EndTest keeps it.
        If _TestsCompleted = 12 Then
            _DADataStatus = DataStatus.CompletedTest
            _DALCStatus = DataLCStatus.Complete
            CalcDARatio()
        End If
        ' The reading at the charge time (_TestForHVReading) is the resistance to ground, in its row (_resCorrLoc, as
        ' EndTest marks it) as the RTG's end shows it (ReadResistanceToGroundTestingFinished).
        If _TestsCompleted - 1 = _TestForHVReading Then
            Dim displayText As String = ""
            _Res = reading
            CheckValue(_ResDataStatus, _belmemexMlocOverID_Res, _belmemexMlocTypeID_Res, _Res, 0, False, _selectedVoltage, True, displayText, 0, GetBelmemexTechTypeId.ForPhaseToGround())
            AddToTestText(MultiLang.Translate("Measured Resistance = ") & displayText)
            GetResCorrected(_resCorrLoc)
        End If
        ProgressBar1.Value = Math.Min(_TestsCompleted, ProgressBar1.Maximum)
        lblTestProgress.Text = MultiLang.TranslateFormat("Read Resistance For {0} seconds", _TestsCompleted * 5)
        If _TestsCompleted >= _MaxTests Then
            ' The PI is the 120th reading (600 s) over the 12th: a shorter run has not tested it (status 3, left incomplete).
            _PIDataStatus = If(_TestsCompleted >= 120, DataStatus.CompletedTest, DataStatus.NotTested)
            _PILCStatus = If(_TestsCompleted >= 120, DataLCStatus.Complete, DataLCStatus.Incomplete)
            tmrTestTime.Stop()
            EndTest()
        End If
    End Sub

    ''' <summary>A reading's text and colour with its alert/alarm state (AlarmDetection).</summary>
    Private Sub AddAlertAlarm(ByVal RawData As Single, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayText As String, ByRef DisplayColor As Integer,
                              ByVal DataStatus As Integer, ByVal BelmeMexMlocTypeID As Integer, Optional ByRef LCStatus As Integer = 0)
        Dim detection As New AlarmDetection(references)
        detection.AddAlertAlarm(Nothing, RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus)
    End Sub

    Private Sub AddPIAlertAlarm(ByVal polar_index As String)
        Dim lc As Integer = _PILCStatus
        Dim alarm As AlarmDisplay = New AlarmDetection(references).RatioAlarm(Nothing, polar_index, _PIDataStatus, _belmemexMlocTypeID_PI, lc)
        _IndexDisplayColor = alarm.DisplayColor
        AddToTestText(MultiLang.TranslateFormat("Polarization Index = {0}", alarm.DisplayValue))
    End Sub

    Private Sub AddDAAlertAlarm(ByVal da_ratio As String)
        Dim lc As Integer = _DALCStatus
        Dim alarm As AlarmDisplay = New AlarmDetection(references).RatioAlarm(Nothing, da_ratio, _DADataStatus, _belmemexMlocTypeID_DA, lc)
        _ratioDisplayColor = alarm.DisplayColor
        AddToTestText(MultiLang.TranslateFormat("Dielectric Absorption Ratio = {0}", alarm.DisplayValue))
    End Sub

End Class
End Namespace
