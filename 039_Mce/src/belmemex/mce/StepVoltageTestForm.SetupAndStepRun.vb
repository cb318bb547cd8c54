Namespace belmemex.mce
''' <summary>
''' The step voltage test's members that its other files call and none of them holds: the set-up,
''' the run (the voltage raised step by step from the start to the final voltage, the current read
''' every 5 s, _testTime seconds at each step), the PI pre-charge and the DA/PI alarms.
''' </summary>
Partial Class StepVoltageTestForm

    Public Sub FormInitialize()
        GetBelmemexTechTypeId.UiRef = UI
        _MCERun = CType(UI.getComponentRef("MCERunNet"), IMCERun)
        _charting = UI.getComponentRef("Charting")
        _assetManager = UI.getComponentRef("AssetManager")
        _alertAlarmRef = UI.getComponentRef("Alert Alarm")
        _assetSiteId = UI.activeSelection.asset.asset_org_site
        _assetUUID = UI.activeSelection.asset.asset_UUID
        _assetName = UI.activeSelection.asset.name
        _agentName = UI.activeSelection.agent.agent_name
        _assetLocation = UI.activeSelection.asset.asset_location
        _belmemexAssetSectionId = UI.activeSelection.test.belmemex_as_sect_id
        _testTypeId = ZenroLin.BelmemexTestTypes.AC_SV
        ' The test location picked for the step voltage test on the section, read from the set-up as BarToBarTestForm reads its own.
        _testLocItemId = StandardTest.TestLocationFromTestSetup(testSetup.TestSetupDS, _belmemexAssetSectionId, _testTypeId)
        _displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(Now.ToUniversalTime)
        _gmtDateTime = General.convertTestDateTime(Now.ToUniversalTime, _testTypeId)
        Dim voltages As Object() = CalculateDefaultVoltageSettings(_nameplateVoltage, 0)
        StartVoltage = CInt(voltages(0))
        FinalVoltage = CInt(voltages(1))
        VoltageIncr = Math.Max(CInt(voltages(2)), 1)
        DefVolt1 = StartVoltage
        If _testTime <= 0 Then _testTime = 60
        ' The section, the run's voltages and length in their boxes; the charts (Charting's step voltage plots) ready for its readings.
        lblValMotSect.Text = UI.activeSelection.test.belmemex_as_sect_name
        cboValStart.Text = CStr(StartVoltage) : cboValFinal.Text = CStr(FinalVoltage) : cboValIncr.Text = CStr(VoltageIncr)
        lblValTime.Text = CStr(((FinalVoltage - StartVoltage) \ VoltageIncr + 1) * _testTime)
        _charting.GraphStepVoltageInitTest(ChartVoltage, _chartGroupPrmIndex, "StepVoltageTest")
        _charting.GraphStepVoltageInitTest(ChartTime, _chartGroupPrmIndex, "StepVoltageTime")
        FillOutDataGrid()
        InitiateChartLegend()
        If UI.runningInSimplified Then AddInitialSimplifiedControls()
    End Sub

    ''' <summary>Test button: starts the step run, or stops the one running.</summary>
    Private Sub ButtonTest_Click(ByVal sender As Object, ByVal e As EventArgs)
        If tmrTestTime.Enabled Then
            _userStopTest = True
            tmrTestTime.Stop()
            EndTest()
        Else
            runStepTest()
        End If
    End Sub

    ''' <summary>The readings of one voltage step (one every 5 s for _testTime seconds).</summary>
    Private ReadOnly Property ReadingsPerStep As Integer
        Get
            Return Math.Max(_testTime \ 5, 1)
        End Get
    End Property

    ''' <summary>Sets the supply to the start voltage and starts the readings.</summary>
    Private Sub runStepTest()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        Dim steps As Integer = Math.Max((FinalVoltage - StartVoltage) \ VoltageIncr + 1, 1)
        _maxTests = steps * ReadingsPerStep
        ReDim _testResults(1, _maxTests - 1)
        _testsCompleted = 0
        _betweenTest = 0
        _userStopTest = False
        CurrentVoltage = StartVoltage
        _charting.GraphStepVoltageBeginTest(ChartVoltage, _chartGroupPrmIndex, "StepVoltageTest", FinalVoltage, VoltageIncr, StartVoltage)
        _charting.GraphStepVoltageBeginTest(ChartTime, _chartGroupPrmIndex, "StepVoltageTime", _maxTests * 5, 5)
        If Not isPractice Then
            Dim quality As Short = 0
            Dim status As Short = _MCERun.OpenHVCommport(1, AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetFunction("02", AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetUISOWithRamping(0, AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetUISOWithRamping(CShort(CurrentVoltage), AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.HVPowerToleranceCheck(CShort(CurrentVoltage), quality, AssemblyLocation, isPractice)
            If status <> eReturnValues.noErrors OrElse quality <> eDataQuality.HVON_NO_RDGS Then
                TestStartError()
                Exit Sub
            End If
        End If
        ' Set from here on, so closing the screen during the run de-energizes the motor (StepVoltageTest_Closing).
        _closeOnExit = True
        _testStarted = True
        tmrTestTime.Start()
    End Sub

    ''' <summary>
    ''' One tick of tmrTestTime (2500 ms), counted in _betweenTest; every second tick a reading (a 5 s
    ''' grid row): the current at the present voltage into the next grid row; after the readings of a
    ''' step the voltage goes up one increment (SetNewStepUISO); past the final voltage, or on no
    ''' answer, the run ends.
    ''' </summary>
    Private Sub ReadCurrent()
        _betweenTest += 1
        If _betweenTest Mod 2 = 1 Then Exit Sub
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        Dim quality As Short = 0
        Dim current As Single = 0
        Dim resistance As Single = 0
        If _MCERun.ReadCurrent(quality, current, resistance, AssemblyLocation, isPractice) <> eReturnValues.noErrors Then
            MCEResponseError = True
            tmrTestTime.Stop()
            EndTest()
            Exit Sub
        End If
        _testResults(0, _testsCompleted) = CurrentVoltage
        _testResults(1, _testsCompleted) = current
        DataGrid.ActiveSheet.Cells(_testsCompleted + 1, 1).Text = CurrentVoltage.ToString
        DataGrid.ActiveSheet.Cells(_testsCompleted + 1, 2).Text = current.ToString("G4")
        ' On the charts: against the reading's time (5 s a row, as the grid) and against its step's voltage.
        _charting.GraphStepVoltageAddTestPoint(ChartTime, _chartGroupPrmIndex, _testsCompleted + 1, current)
        _charting.GraphStepVoltageAddTestPoint(ChartVoltage, _chartGroupPrmIndex, (CurrentVoltage - StartVoltage) \ VoltageIncr, current)
        _testsCompleted += 1
        If _testsCompleted >= _maxTests Then
            tmrTestTime.Stop()
            EndTest()
        ElseIf _testsCompleted Mod ReadingsPerStep = 0 Then
            CurrentVoltage += VoltageIncr
            If _MCERun.SetNewStepUISO(CShort(CurrentVoltage), AssemblyLocation, isPractice) <> eReturnValues.noErrors Then
                TestError = True
                tmrTestTime.Stop()
                EndTest()
            End If
        End If
    End Sub

    ''' <summary>The PI pre-charge: the supply at DefVolt1, then a reading every 5 s (tmrPITest) for the charge time. False when the supply cannot be set.</summary>
    Private Function PITest() As Boolean
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        PIMaxTests = Math.Max(ChargeTime \ 5, 1)
        ReDim PITestResults(1, Math.Max(PIMaxTests, 120) - 1)
        PITestsCompleted = 0
        PIAvgCount = 0
        PIAvgStarted = False
        PIMCENotRespond = False
        PITestStopped = False
        PIDataStatus = DataStatus.CompletedTest
        DADataStatus = DataStatus.CompletedTest
        If Not isPractice Then
            Dim quality As Short = 0
            Dim status As Short = _MCERun.OpenHVCommport(1, AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetFunction("02", AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetUISOWithRamping(0, AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetHVPowerSupplyOn(AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.SetUISOWithRamping(CShort(DefVolt1), AssemblyLocation, isPractice)
            If status = eReturnValues.noErrors Then status = _MCERun.HVPowerToleranceCheck(CShort(DefVolt1), quality, AssemblyLocation, isPractice)
            If status <> eReturnValues.noErrors OrElse quality <> eDataQuality.HVON_NO_RDGS Then
                TestStartError()
                Return False
            End If
        End If
        tmrPITest.Start()
        Return True
    End Function

    ''' <summary>One PI pre-charge reading: raw (row 0) and smoothed (row 1); the pre-charge ends after the last one or on a stop.</summary>
    Private Sub ReadResistance()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        If stopAllTests OrElse UserStopPITest Then
            tmrPITest.Stop()
            EndPITest(False, stopAllTests)
            Exit Sub
        End If
        Dim reading As Single
        If isPractice Then
            reading = einvalidReadingNumber.PracticeModeResValue
        Else
            Dim quality As Short = 0
            If _MCERun.ReadResistance(quality, reading, AssemblyLocation, isPractice) <> eReturnValues.noErrors OrElse reading = einvalidReadingNumber.einvalidRead Then
                PIMCENotRespond = True
                PIDataStatus = DataStatus.NotTested
                DADataStatus = DataStatus.NotTested
                tmrPITest.Stop()
                EndPITest(True)
                Exit Sub
            End If
        End If
        PITestResults(0, PITestsCompleted) = reading
        PiDaAveraging()
        PITestsCompleted += 1
        If PITestsCompleted >= PIMaxTests Then
            tmrPITest.Stop()
            EndPITest(True)
        End If
    End Sub

    Private Sub AddDAAlertAlarm(ByVal da_ratio As String)
        Dim lc As Integer = DALCStatus
        FinalDARatio = New AlarmDetection(references).RatioAlarm(Nothing, da_ratio, DADataStatus, BELMEMEX_MLOC_TYPE_ID_DA, lc).DisplayValue
        DALCStatus = lc
    End Sub

    Private Sub AddPIAlertAlarm(ByVal polar_index As String)
        Dim lc As Integer = PILCStatus
        FinalPolarIndex = New AlarmDetection(references).RatioAlarm(Nothing, polar_index, PIDataStatus, BELMEMEX_MLOC_TYPE_ID_PI, lc).DisplayValue
        PILCStatus = lc
    End Sub

    Private Sub AddChartInfo()
        _chartDS = New DataSet("StepVoltage")
        _charting.CreateChartDataSet(_chartDS)
    End Sub

End Class
End Namespace
