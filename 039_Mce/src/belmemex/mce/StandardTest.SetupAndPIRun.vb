Namespace belmemex.mce
''' <summary>
''' The classic standard test's members that its other files call and none of them holds: the set-up
''' run before the form is shown, the polarization index (PI) run that follows the resistance to
''' ground when the charge time is 300 s or more, and the alarm display of its readings.
''' </summary>
Partial Class StandardTest

    ''' <summary>
    ''' Reads the selected asset, its test setup and its nameplate, lays out the grid for the test
    ''' type and takes the tester. False when the set-up fails (the caller disposes the form).
    ''' </summary>
    Public Function FormInitialize(ByVal mode As Integer, ByVal test_setup As DataSet, Optional ByVal is_auto_test_button As Boolean = False) As Boolean
        _loadStatus = False
        Try
            GetBelmemexTechTypeId.UiRef = UI
            _testSetupDataSet = test_setup
            _MCERun = UI.getComponentRef("MCERunNet")
            If _MCERun Is Nothing Then
                InformUser.ProgramError(MultiLang.Translate("The tester component (MCERunNet) is not loaded."), MultiLang.Translate("Standard Test"))
                Return False
            End If
            _AAObj = UI.getComponentRef("Alert Alarm")
            _overRangeDataSet = PdO.getMlocOverRangeList()

            SetGlobalVariableDefualts()
            Dim healthColor As String = ""
            SetAllActiveSelectionGlobals(healthColor)
            _doAutoTest = is_auto_test_button OrElse _testTypeId = ZenroLin.BelmemexTestTypes.AUTO
            If _doAutoTest AndAlso Not AutoTestConfiguration() Then Return False

            GetMotorSectionType(_belmemexAssetSectionId)
            ' The auto test reads its own set-up (type 17: the location and temperature the Verify window saved) before it runs as the section's standard test.
            GetValuesFromTestSetup(test_setup, _testTypeId, _belmemexAssetSectionId, 0)
            _chargeTime = ChargeTimeFromTestSetup(test_setup, _belmemexAssetSectionId, _testTypeId)
            If _doAutoTest Then SetTestTypeId(_motorSectionType)
            SetGlobalDateTimeVariables(Now.ToUniversalTime)

            Dim assetSummary As DataSet = PdO.getBelmeMexAssetSummaryList(_assetSiteId, _assetUUID)
            AddNamePlateToPanel(assetSummary)
            CalculateScaleFactor(assetSummary)
            ClsUtil.GetCalValues(AssemblyLocation, _calibrationValue, UI.ActiveSelection.hardWare.ZNumber)
            SetGlobalBelmemexMlocTypeIds()
            ' The test's template: its locations decide which results the run takes (DCStandard: the corrected resistance 46).
            _testDataTemplateDataSet = PdO.getBelmeMexTestTemplate(CStr(_testTypeId), CStr(_belmemexAssetSectionId), _assetUUID, _assetSiteId)
            FillOutDataGrid()
            PopulateVoltageBox()
            ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
            If UI.runningInSimplified Then AddInitialSimplifiedControls()
            _loadStatus = True
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "StandardTest.FormInitialize")
            Return False
        End Try
    End Function

    ''' <summary>The charge time of the resistance to ground (setting ts_nc_id 17, seconds); 60 when the setup has none.</summary>
    Friend Shared Function ChargeTimeFromTestSetup(ByVal test_setup As DataSet, ByVal section_id As Integer, ByVal test_type_id As Integer) As Integer
        If test_setup Is Nothing OrElse Not test_setup.Tables.Contains("q_belmemex_ts_num_data_by_asset") Then Return 60
        Dim rows() As DataRow = test_setup.Tables("q_belmemex_ts_num_data_by_asset").Select(
            String.Format("belmemex_as_sect_id = '{0}' and test_type_id = '{1}' and ts_nc_id = '17'", section_id, test_type_id))
        If rows.Length = 0 OrElse Not IsNumeric(rows(0)("data_value")) Then Return 60
        Return CInt(rows(0)("data_value"))
    End Function

    ''' <summary>The test location picked for the test type on the section (its set-up's location control), as BarToBarTestForm reads its own.</summary>
    Friend Shared Function TestLocationFromTestSetup(ByVal test_setup As DataSet, ByVal section_id As Integer, ByVal test_type_id As Integer) As Integer
        Return CInt(test_setup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & test_type_id & "' and belmemex_as_sect_id = '" & section_id & "'")(0).Item("test_loc_item_id"))
    End Function

    ''' <summary>
    ''' Starts the PI run: the high-voltage supply at the selected voltage (as for the resistance to
    ''' ground), then one reading every 5 s (tmrTestTime) for the charge time: 600 s gives 120.
    ''' </summary>
    Private Sub PITest()
        _PImaxTests = Math.Max(CInt(_chargeTime / 5), 1)
        ReDim _PITestResults(1, Math.Max(_PImaxTests, 120) - 1)
        _testsCompleted = 0
        _PIAvgCount = 0
        _PIAvgStarted = False
        _PIMCENotRespond = False
        ' A run counts as cancelled and incomplete until its readings are in (as PITest's RunTest).
        _PIDataStatus = DataStatus.UserCancelledTest
        _DADataStatus = DataStatus.UserCancelledTest
        _PILCStatus = DataLCStatus.Incomplete
        _DALCStatus = DataLCStatus.Incomplete
        _resCorrLoc = _rtgDisplayRowIndex

        AddToTestText("")
        AddToTestText(MultiLang.Translate("Polarization Index Test"))
        AddToTestText(MultiLang.Translate("Initializing HV Supply"))
        If Not IsPractice Then
            Dim result As Short = _MCERun.OpenHVCommport(1, AssemblyLocation, IsPractice)
            If result = ReturnStatus.OK Then result = _MCERun.SetFunction("02", AssemblyLocation, IsPractice)
            If result = ReturnStatus.OK Then result = _MCERun.SetUISOWithRamping(0, AssemblyLocation, IsPractice)
            If result = ReturnStatus.OK Then result = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, IsPractice)
            If result = ReturnStatus.OK Then result = _MCERun.SetUISOWithRamping(_selectedVoltage, AssemblyLocation, IsPractice)
            If result = ReturnStatus.OK Then result = _MCERun.HVPowerToleranceCheck(_selectedVoltage, _dataQuality, AssemblyLocation, IsPractice)
            If result <> ReturnStatus.OK OrElse _dataQuality <> eDataQuality.HVON_NO_RDGS Then
                TestStartError(MultiLang.Translate("Unable To Set Supply Voltage"), True, False, False)
                NoDischarge()
                Exit Sub
            End If
        End If
        AddToTestText(MultiLang.TranslateFormat("Testing at {0} volts", _selectedVoltage))
        ProgressBar1.Maximum = _PImaxTests
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
        lblIndvTests.Text = MultiLang.Translate("PI Test Progress")
        lblIndvTests.Visible = True
        tmrTestTime.Start()
    End Sub

    ''' <summary>
    ''' One PI reading (tmrTestTime): the resistance is kept as raw sample (row 0) and smoothed
    ''' (row 1, PiDaAveraging). The run ends when all readings are in, the user stops or the tester
    ''' does not answer; EndTest then works out the PI (and the DA when the 12th reading is not in).
    ''' </summary>
    Private Sub ReadResistance()
        If _userStopTest OrElse _testsCompleted >= _PImaxTests Then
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
            If status <> ReturnStatus.OK OrElse reading = einvalidReadingNumber.einvalidRead Then
                _PIMCENotRespond = True
                _PIDataStatus = DataStatus.NotTested
                _DADataStatus = DataStatus.NotTested
                tmrTestTime.Stop()
                EndTest()
                Exit Sub
            End If
        End If
        _PITestResults(0, _testsCompleted) = reading
        PiDaAveraging()
        _testsCompleted += 1
        ' The DA part is complete at the 12th reading (60 s): its ratio is worked out then, and EndTest keeps it (as PITest's).
        If _testsCompleted = 12 Then
            _DADataStatus = DataStatus.CompletedTest
            _DALCStatus = DataLCStatus.Complete
            CalcDARatio()
        End If
        ' The reading at the charge time (_testForHVReading: 60 s in the auto test) is the resistance to ground, shown in its
        ' row as the RTG's end shows it (ReadResistanceToGroundTestingFinished); EndTest marks it untested only before then.
        If _testsCompleted - 1 = _testForHVReading Then
            Dim displayText As String = ""
            _resToGroundMegResults = reading
            CheckValue(_resDataStatus, _belmemexMlocOverID_Res, _belmemexMlocTypeID_Res, _resToGroundMegResults, 0, False, _selectedVoltage, True, displayText, 0, GetBelmemexTechTypeId.ForPhaseToGround)
            AddToTestText(MultiLang.Translate("Measured Resistance = ") & displayText)
            GetResCorrected(_resCorrLoc)
        End If
        ProgressBar1.Value = Math.Min(_testsCompleted, ProgressBar1.Maximum)
        lblTestProgress.Text = MultiLang.TranslateFormat("Read Resistance For {0} seconds", _testsCompleted * 5)
        If _testsCompleted >= _PImaxTests Then
            ' The PI is the 120th reading (600 s) over the 12th: a shorter run has not tested it (status 3, left incomplete).
            _PIDataStatus = If(_testsCompleted >= 120, DataStatus.CompletedTest, DataStatus.NotTested)
            _PILCStatus = If(_testsCompleted >= 120, DataLCStatus.Complete, DataLCStatus.Incomplete)
            tmrTestTime.Stop()
            EndTest()
        End If
    End Sub

    ''' <summary>A reading's text and colour with its alert/alarm state (AlarmDetection).</summary>
    Private Sub AddAlertAlarm(ByVal RawData As Single, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayText As String, ByRef DisplayColor As Integer,
                              ByVal DataStatus As Integer, ByVal BelmeMexMlocTypeID As Integer, Optional ByRef LCStatus As Integer = 0)
        Dim detection As New AlarmDetection(References)
        detection.AddAlertAlarm(Nothing, RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus)
    End Sub

    ''' <summary>Shows the polarization index (measurement type 56) with its alert/alarm state.</summary>
    Private Sub AddPIAlertAlarm(ByVal polar_index As String)
        Dim alarm As AlarmDisplay = New AlarmDetection(References).RatioAlarm(Nothing, polar_index, _PIDataStatus, 56, _PILCStatus)
        AddToTestText(MultiLang.TranslateFormat("Polarization Index = {0}", alarm.DisplayValue))
    End Sub

    ''' <summary>Shows the dielectric absorption ratio (measurement type 24) with its alert/alarm state.</summary>
    Private Sub AddDAAlertAlarm(ByVal da_ratio As String)
        Dim alarm As AlarmDisplay = New AlarmDetection(References).RatioAlarm(Nothing, da_ratio, _DADataStatus, 24, _DALCStatus)
        AddToTestText(MultiLang.TranslateFormat("Dielectric Absorption Ratio = {0}", alarm.DisplayValue))
    End Sub

    ''' <summary>View > PI Data, or a double click on the chart: shows or hides the PI readings chart.</summary>
    Private Sub Chart_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Chart.DoubleClick
        Chart.Visible = Not Chart.Visible
        If Chart.Visible Then Chart.BringToFront()
        _viewPIMenu.Checked = Chart.Visible
    End Sub

End Class
End Namespace
