Namespace belmemex.mce
''' <summary>
''' The classic polarization index test's members that its other files call and none of them
''' holds: the set-up before the form is shown, the start/stop of a run, one reading every 5 s, the
''' alarm display of DA and PI, and the report chart data.
''' </summary>
Partial Class PITest

    ''' <summary>Reads the selected asset and its PI test setup (voltages), lays out the grid and takes the tester.</summary>
    Public Sub FormInitialize(ByVal mode As Integer, ByVal test_setup As DataSet)
        GetBelmemexTechTypeId.UiRef = UI
        _mceRunObj = UI.getComponentRef("MCERunNet")
        _chartingObj = UI.getComponentRef("Charting")
        _chartingObj.GraphPIDAInitTest(Chart, _chGroupParams)
        _aaObject = UI.getComponentRef("Alert Alarm")
        With UI.activeSelection
            _assetOrgSite = .asset.asset_org_site
            _assetUUID = .asset.asset_UUID
            _assetName = .asset.name
            _agentName = .agent.agent_name
            _assetLocation = .asset.asset_location
            _asDBId = .asset.as_db_id
            _asDBSite = .asset.as_db_site
            _asTypeCode = .asset.as_type_code
            _belmemexAssetSectionId = .test.belmemex_as_sect_id
            _belmemexTechClassName = .test.belmemex_class_name
            _testName = .test.test_name
        End With
        _testTypeId = CInt(ZenroLin.BelmemexTestTypes.PI).ToString
        _displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(Now.ToUniversalTime)
        _gmtDateTime = General.convertTestDateTime(Now.ToUniversalTime, _testTypeId)
        Me.Text = MultiLang.TranslateFormat("PI Test ({0} - {1})", _assetName, _displayDateTime)
        lblValMotSect.Text = UI.activeSelection.test.belmemex_as_sect_name
        If test_setup IsNot Nothing Then SetVoltageSelections(test_setup)
        ' The test location picked for the PI test on the section, read as StandardTest reads its own.
        If test_setup IsNot Nothing Then _testLocItemID = StandardTest.TestLocationFromTestSetup(test_setup, _belmemexAssetSectionId, _testTypeId)
        If cboTestLength.Items.Count = 0 Then cboTestLength.Items.AddRange(New Object() {"60", "600"})
        If cboTestLength.SelectedIndex < 0 Then cboTestLength.SelectedIndex = cboTestLength.Items.Count - 1
        FillOutDataGrid()
        initMenu()
        ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
        If UI.runningInSimplified Then AddInitialSimplifiedControls()
    End Sub

    ''' <summary>
    ''' Test button: starts a run (the supply at the selected voltage, then a reading every 5 s for
    ''' the chosen length: 60 s gives 12 readings, 600 s gives 120) or, while one runs, stops it.
    ''' </summary>
    Private Sub RunTest()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        If tmrTestTime.Enabled Then
            _userStopTest = True
            tmrTestTime.Stop()
            EndTest()
            Exit Sub
        End If
        _userStopTest = False
        _testEnded = False
        _lowLimitError = False
        _toleranceFail = False
        _testsCompleted = 0
        _testTime = CInt(cboTestLength.Text)
        _maxTests = _testTime \ 5
        ReDim _testResults(1, 119)
        _avgCount = 0
        _avgStarted = False
        ' A run counts as cancelled and incomplete until its last reading (as after a loop's save).
        PIDataStatus = DataStatus.UserCancelledTest
        DADataStatus = DataStatus.UserCancelledTest
        PILCStatus = DataLCStatus.Incomplete
        DALCStatus = DataLCStatus.Incomplete
        _aalcAATemplateDS = _aaObject.getCalcAATemplate()
        _gmtDateTime = General.convertTestDateTime(Now.ToUniversalTime, _testTypeId)
        If Not isPractice Then
            Dim quality As Short = 0
            Dim status As Integer = _mceRunObj.OpenHVCommport(CShort(1), AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = _mceRunObj.SetFunction("02", AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = _mceRunObj.SetUISOWithRamping(CShort(0), AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = _mceRunObj.SetHVPowerSupplyOn(AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = _mceRunObj.SetUISOWithRamping(CShort(_testVoltage), AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = _mceRunObj.HVPowerToleranceCheck(CShort(_testVoltage), quality, AssemblyLocation, isPractice)
            If status <> MCEExecutionStatus.STATUS_NOERROR OrElse quality <> eDataQuality.HVON_NO_RDGS Then
                _toleranceFail = True
                TestStartError()
                Exit Sub
            End If
        End If
        ' The chart's raw and averaged series over the run's length (a point every 5 s).
        _chartingObj.GraphPIDABeginTest(Chart, _chGroupParams, _testTime)
        ProgressBar1.Maximum = _maxTests
        ProgressBar1.Value = 0
        SetTestButtonText(1)
        ClsUtil.DisableX(Me)
        tmrTestTime.Start()
    End Sub

    ''' <summary>
    ''' One reading: raw (row 0) and smoothed (row 1), shown in its grid row and on the chart at its
    ''' time (5 s a reading); the run ends after the last one.
    ''' </summary>
    Private Sub ReadResistance()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        Dim reading As Single
        If isPractice Then
            reading = einvalidReadingNumber.PracticeModeResValue
        Else
            Dim quality As Short = 0
            Dim status As Integer = _mceRunObj.ReadResistance(quality, reading, AssemblyLocation, isPractice)
            If status <> MCEExecutionStatus.STATUS_NOERROR OrElse reading = einvalidReadingNumber.einvalidRead Then
                PIDataStatus = DataStatus.NotTested
                DADataStatus = DataStatus.NotTested
                tmrTestTime.Stop()
                EndTest()
                Exit Sub
            End If
        End If
        _testResults(0, _testsCompleted) = reading
        PiDaAveraging()
        DataGrid.ActiveSheet.Cells(_testsCompleted + 1, 1).Text = ResolutionFormatter.FormatValueForResolution(_testResults(1, _testsCompleted), 50, 3)
        _chartingObj.GraphPIDAAddTestPoint(Chart, _chGroupParams, _testsCompleted + 1, _testResults(0, _testsCompleted), _testResults(1, _testsCompleted), AveragedData.Checked)
        _testsCompleted += 1
        ' The DA part is complete at the 12th reading (60 s): its ratio is worked out then, and EndTest keeps it (as a loop run's save does).
        If _testsCompleted = 12 Then
            DADataStatus = DataStatus.CompletedTest
            DALCStatus = DataLCStatus.Complete
            CalcDARatio()
        End If
        ProgressBar1.Value = Math.Min(_testsCompleted, ProgressBar1.Maximum)
        If _testsCompleted >= _maxTests Then
            ' The PI is the 120th reading (600 s) over the 12th: a 60 s run has not tested it (status 3, left incomplete).
            PIDataStatus = If(_testsCompleted >= 120, DataStatus.CompletedTest, DataStatus.NotTested)
            DADataStatus = DataStatus.CompletedTest
            PILCStatus = If(_testsCompleted >= 120, DataLCStatus.Complete, DataLCStatus.Incomplete)
            DALCStatus = DataLCStatus.Complete
            tmrTestTime.Stop()
            EndTest()
        End If
    End Sub

    Private Sub AddDAAlertAlarm()
        Dim lc As Integer = DALCStatus
        Dim alarm As AlarmDisplay = New AlarmDetection(References).RatioAlarm(Nothing, GetCorrectDaRatio().ToString, DADataStatus, 24, lc)
        _finalDARatio = alarm.DisplayValue
        If alarm.DisplayColor <> 0 Then lblRatio.BackColor = ColorTranslator.FromWin32(alarm.DisplayColor)
    End Sub

    Private Sub AddPIAlertAlarm()
        Dim lc As Integer = PILCStatus
        Dim alarm As AlarmDisplay = New AlarmDetection(References).RatioAlarm(Nothing, GetCorrectPiIndex().ToString, PIDataStatus, 56, lc)
        _finalPolarIndex = alarm.DisplayValue
        If alarm.DisplayColor <> 0 Then lblIndex.BackColor = ColorTranslator.FromWin32(alarm.DisplayColor)
    End Sub

    ''' <summary>The chart's data for the report: header (ReportInfo) and graph (GraphInfo) tables.</summary>
    Private Sub AddChartInfo()
        _chartDS = New DataSet("PI")
        _chartingObj.CreateChartDataSet(_chartDS)
        AddReportInfo()
        AddGraphInfo()
    End Sub

End Class
End Namespace
