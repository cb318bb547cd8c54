Namespace belmemex.mce
''' <summary>
''' The simplified polarization index test's members that its other files call and none of them
''' holds (as in the classic PITest): set-up, start/stop, one reading every 5 s, DA/PI alarms and
''' the report chart data.
''' </summary>
Partial Class PITestForm

    Public Sub FormInitialize()
        GetBelmemexTechTypeId.UiRef = UI
        mcerun = CType(UI.getComponentRef("MCERunNet"), IMCERun)
        charting = UI.getComponentRef("Charting")
        charting.GraphPIDAInitTest(Chart, ChGroup_Prm)
        AssetManager = UI.getComponentRef("AssetManager")
        AA = UI.getComponentRef("Alert Alarm")
        AssetSiteId = UI.activeSelection.asset.asset_org_site
        AssetUUID = UI.activeSelection.asset.asset_UUID
        AgentName = UI.activeSelection.agent.agent_name
        AssetLocation = UI.activeSelection.asset.asset_location
        BelmemexAssetSectionId = CurrentTestSetup.BelmemexAsSectID
        lblValMotSect.Text = UI.activeSelection.test.belmemex_as_sect_name
        TestTypeId = ZenroLin.BelmemexTestTypes.PI
        GMTDateTime = General.convertTestDateTime(Now.ToUniversalTime, TestTypeId)
        SetVoltageSelections(CurrentTestSetup.TestSetupDS)
        ' The test location picked for the PI test on the section (its set-up's location control), as BarToBarTestForm reads its own.
        TestLocID = StandardTest.TestLocationFromTestSetup(CurrentTestSetup.TestSetupDS, BelmemexAssetSectionId, TestTypeId)
        If cboTestLength.Items.Count = 0 Then cboTestLength.Items.AddRange(New Object() {"60", "600"})
        If cboTestLength.SelectedIndex < 0 Then cboTestLength.SelectedIndex = cboTestLength.Items.Count - 1
        FillOutDataGrid()
        If UI.runningInSimplified Then AddInitialSimplifiedControls()
    End Sub

    Private Sub RunTest()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        If tmrTestTime.Enabled Then
            UserStopTest = True
            tmrTestTime.Stop()
            EndTest()
            Exit Sub
        End If
        UserStopTest = False
        MCENotRespond = False
        TestsCompleted = 0
        TestTime = CInt(cboTestLength.Text)
        MaxTests = TestTime \ 5
        ReDim TestResults(1, 119)
        AvgCount = 0
        AvgStarted = False
        ' A run counts as cancelled and incomplete until its last reading (as after a loop's save).
        PIDataStatus = DataStatus.UserCancelledTest
        DADataStatus = DataStatus.UserCancelledTest
        PILCStatus = DataLCStatus.Incomplete
        DALCStatus = DataLCStatus.Incomplete
        CalcAATemplateDataSet = AA.getCalcAATemplate()
        GMTDateTime = General.convertTestDateTime(Now.ToUniversalTime, TestTypeId)
        If Not isPractice Then
            Dim quality As Short = 0
            Dim status As Short = mcerun.OpenHVCommport(1, AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = mcerun.SetFunction("02", AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = mcerun.SetUISOWithRamping(0, AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = mcerun.SetHVPowerSupplyOn(AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = mcerun.SetUISOWithRamping(CShort(TestVoltage), AssemblyLocation, isPractice)
            If status = MCEExecutionStatus.STATUS_NOERROR Then status = mcerun.HVPowerToleranceCheck(CShort(TestVoltage), quality, AssemblyLocation, isPractice)
            If status <> MCEExecutionStatus.STATUS_NOERROR OrElse quality <> eDataQuality.HVON_NO_RDGS Then
                TestStartError(True, status)
                Exit Sub
            End If
        End If
        ' The chart's raw and averaged series over the run's length (a point every 5 s).
        charting.GraphPIDABeginTest(Chart, ChGroup_Prm, TestTime)
        ProgressBar1.Maximum = MaxTests
        ProgressBar1.Value = 0
        SetTestButtonText(1)
        tmrTestTime.Start()
    End Sub

    Private Sub ReadResistance()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        Dim reading As Single
        If isPractice Then
            reading = einvalidReadingNumber.PracticeModeResValue
        Else
            Dim quality As Short = 0
            Dim status As Short = mcerun.ReadResistance(quality, reading, AssemblyLocation, isPractice)
            If status <> MCEExecutionStatus.STATUS_NOERROR OrElse reading = einvalidReadingNumber.einvalidRead Then
                MCENotRespond = True
                PIDataStatus = DataStatus.NotTested
                DADataStatus = DataStatus.NotTested
                tmrTestTime.Stop()
                EndTest()
                Exit Sub
            End If
        End If
        TestResults(0, TestsCompleted) = reading
        PiDaAveraging()
        DataGrid.ActiveSheet.Cells(TestsCompleted + 1, 1).Text = ResolutionFormatter.FormatValueForResolution(TestResults(1, TestsCompleted), 50, 3)
        charting.GraphPIDAAddTestPoint(Chart, ChGroup_Prm, TestsCompleted + 1, TestResults(0, TestsCompleted), TestResults(1, TestsCompleted), AveragedData.Checked)
        TestsCompleted += 1
        ' The DA part is complete at the 12th reading (60 s): its ratio is worked out then, and EndTest keeps it (as a loop run's save does).
        If TestsCompleted = 12 Then
            DADataStatus = DataStatus.CompletedTest
            DALCStatus = DataLCStatus.Complete
            CalcDARatio()
        End If
        ProgressBar1.Value = Math.Min(TestsCompleted, ProgressBar1.Maximum)
        If TestsCompleted >= MaxTests Then
            ' The PI is the 120th reading (600 s) over the 12th: a 60 s run has not tested it (status 3, left incomplete).
            PIDataStatus = If(TestsCompleted >= 120, DataStatus.CompletedTest, DataStatus.NotTested)
            DADataStatus = DataStatus.CompletedTest
            PILCStatus = If(TestsCompleted >= 120, DataLCStatus.Complete, DataLCStatus.Incomplete)
            DALCStatus = DataLCStatus.Complete
            tmrTestTime.Stop()
            EndTest()
        End If
    End Sub

    Private Sub AddDAAlertAlarm()
        Dim lc As Integer = DALCStatus
        Dim alarm As AlarmDisplay = New AlarmDetection(refs).RatioAlarm(Nothing, GetCorrectDaRatio().ToString, DADataStatus, 24, lc)
        FinalDARatio = alarm.DisplayValue
        If alarm.DisplayColor <> 0 Then lblRatio.BackColor = ColorTranslator.FromWin32(alarm.DisplayColor)
    End Sub

    Private Sub AddPIAlertAlarm()
        Dim lc As Integer = PILCStatus
        Dim alarm As AlarmDisplay = New AlarmDetection(refs).RatioAlarm(Nothing, GetCorrectPiIndex().ToString, PIDataStatus, 56, lc)
        FinalPolarIndex = alarm.DisplayValue
        If alarm.DisplayColor <> 0 Then lblIndex.BackColor = ColorTranslator.FromWin32(alarm.DisplayColor)
    End Sub

    Private Sub AddChartInfo()
        m_dsChart = New DataSet("PI")
        charting.CreateChartDataSet(m_dsChart)
    End Sub

End Class
End Namespace
