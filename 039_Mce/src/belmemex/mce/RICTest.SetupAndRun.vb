Namespace belmemex.mce
''' <summary>
''' The RIC (rotor influence check) test's members that its other files call and none of them
''' holds: the set-up, the reading of one rotor position (the three phase-to-phase inductances and
''' their imbalance), the points added when the test goes on to 360 degrees and the cursor lines.
''' </summary>
Partial Class RICTest

    Private _calValue() As Single

    Public Sub FormInitialize(ByVal mode As Integer, ByVal test_setup As DataSet)
        GetBelmemexTechTypeId.UiRef = UI
        _mceRunObj = UI.getComponentRef("MCERunNet")
        _charting = UI.getComponentRef("Charting")
        With UI.activeSelection
            _assetSiteId = .asset.asset_org_site
            _assetUUID = .asset.asset_UUID
            _assetName = .asset.name
            _agentName = .agent.agent_name
            _assetLocation = .asset.asset_location
            _belmemexAssetSectionId = .test.belmemex_as_sect_id
            _belmemexTechClassName = .test.belmemex_class_name
            _testTypeId = .test.test_type_id
            lblValMotSect.Text = .test.belmemex_as_sect_name
        End With
        _displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(Now.ToUniversalTime)
        _GMTDateTime = General.convertTestDateTime(Now.ToUniversalTime, _testTypeId)
        ' The test location picked for the RIC test on the section, read as StandardTest reads its own.
        If test_setup IsNot Nothing Then _testLocItemID = StandardTest.TestLocationFromTestSetup(test_setup, _belmemexAssetSectionId, _testTypeId)
        ClsUtil.GetCalValues(AssemblyLocation, _calValue, UI.ActiveSelection.hardWare.ZNumber)
        _overRangeDataSet = PdO.getMlocOverRangeList()
        ' The results' measurement types (as the save stores them) and decimals (the formatter's default).
        _belmemexMlocTypeIDDevFact = 25 : _belmemexMlocTypeIDAveInd = 7 : _deviationFactorDP = 3 : _averageDP = 3
        If _RIC <= 0 Then _RIC = 90
        If _deg <= 0 Then _deg = 5
        _defRICIncrement = Format(_deg, "#0.00")
        _testFreq = 1200
        _firstTest = True
        FillIncrBox()
        FillFrequencyComboBox()
        FillOutDataGrid()
        initMenu()
        InitiateChartLegend()
        ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
        If UI.runningInSimplified Then AddInitialSimplifiedControls()
        Me.Text = MultiLang.TranslateFormat("RIC Test ({0} - {1})", _assetName, _displayDateTime)
    End Sub

    ''' <summary>
    ''' Powers the tester on and reads the phase-to-phase resistances at the first reading, then reads the rotor position of the selected row: the inductances 1-2, 1-3 and 2-3
    ''' (CaptureIndPhToPh at the test frequency) and their imbalance, into the row and the charts,
    ''' and the results of the positions tested, then moves to the next position; at the last one EndTest asks whether to go on to 360°.
    ''' </summary>
    Private Sub RunTest()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        _inTest = True
        Try
            Dim phases() As Short = {12, 13, 23}
            If Not _mceOn Then
                Dim unitId As Short = 0
                If _mceRunObj.MCEPowerOn(1, unitId, AssemblyLocation, isPractice) <> 1 Then
                    TestStartError(MultiLang.Translate("Could not communicate with tester"))
                    Exit Sub
                End If
                _unitID = unitId
                _mceOn = True
                _firstTest = False
                ' The phase-to-phase resistances 1-2, 1-3, 2-3, read once before the first position: each inductance reading takes its own.
                Dim resistances(2) As Single
                For p As Integer = 0 To 2
                    Dim scaleFactor As Single = 0, initialScale As String = "", actualScale As String = "", quality As Short = 0, message As String = ""
                    If _mceRunObj.CaptureResPhToPh(_calValue, 0, phases(p), scaleFactor, initialScale, actualScale, resistances(p), quality, AssemblyLocation, message, isPractice) <> 1 Then
                        TestStartError(message)
                        Exit Sub
                    End If
                Next
                _resisPH12 = resistances(0) : _resisPH13 = resistances(1) : _resisPH23 = resistances(2)
                lblValRes12.Text = _resisPH12.ToString("F3") : lblValRes13.Text = _resisPH13.ToString("F3") : lblValRes23.Text = _resisPH23.ToString("F3")
            End If
            ' The grid's columns: Ind. 1-2, Ind. 2-3, Ind. 3-1.
            Dim columns() As Integer = {1, 3, 2}
            For p As Integer = 0 To 2
                Dim value As Single = 0
                Dim quality As Short = 0
                Dim message As String = ""
                Dim resistance As Single = {_resisPH12, _resisPH13, _resisPH23}(p)
                If _mceRunObj.CaptureIndPhToPh(_calValue, resistance, phases(p), CShort(_testFreq), value, quality, AssemblyLocation, message, isPractice) <> 1 Then
                    TestStartError()
                    Exit Sub
                End If
                _phaseTestValues(p, _testRow) = value
                DataGrid.ActiveSheet.Cells(_testRow, columns(p)).Text = ResolutionFormatter.FormatValueForResolution(value, RICTestInductanceMlocTypeId.PhaseOneToTwo, 3)
            Next
            _phaseTestValues(3, _testRow) = ClsCalc.calc_imbalance(_phaseTestValues(0, _testRow), _phaseTestValues(1, _testRow), _phaseTestValues(2, _testRow))
            DataGrid.ActiveSheet.Cells(_testRow, 4).Text = _phaseTestValues(3, _testRow).ToString("F2")
            _anglesTested(_testRow) = True
            _testsCompleted += 1
            For p As Integer = 0 To 2
                ChartInductance.ChartGroups(_chGroup_Prm).ChartData.SeriesList(p).Y(_testRow) = _phaseTestValues(p, _testRow)
            Next
            ChartImbalance.ChartGroups(_chGroup_Prm).ChartData.SeriesList(0).Y(_testRow) = _phaseTestValues(3, _testRow)
            ' The results of the positions tested so far (average, deviation, deviation factor, LIR/eccentricity), which the
            ' save stores: worked out after each position, before the end of the test's question.
            LocalLIREccenCheck()
            If _testRow >= _maxRow - 1 Then
                EndTest()
            Else
                _testRow += 1
                HighLightRow()
                MoveVerticleLineForBothGraphs()
            End If
        Finally
            _inTest = False
        End Try
    End Sub

    ''' <summary>Adds count positions (one increment apart, no reading yet) after the last point of each chart series.</summary>
    Private Sub AddAdditionlTestPoints(ByVal count As Integer)
        MCEGraphing.AddEmptyPoints(ChartInductance, _chGroup_Prm, count, CDbl(_deg))
        MCEGraphing.AddEmptyPoints(ChartImbalance, _chGroup_Prm, count, CDbl(_deg))
    End Sub

    ''' <summary>Puts a chart's cursor line at x; the scale and slider keep their place.</summary>
    Private Sub MoveVerticleLine(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal line As C1.Win.C1Chart.ChartDataSeries, ByVal x As Object,
                                 ByVal slider As Object, ByVal scale_index As Integer)
        MCEGraphing.MoveVerticalLine(chart, CDbl(x), line)
    End Sub

    Private Sub AddAlertAlarm(ByVal RawData As Single, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayText As String, ByRef DisplayColor As Integer,
                              ByVal DataStatus As Integer, ByVal BelmeMexMlocTypeID As Integer, Optional ByRef LCStatus As Integer = 0, Optional ByVal table_name As String = "mevent_num_data")
        Dim detection As New AlarmDetection(References)
        detection.AddAlertAlarm(Nothing, RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus)
    End Sub

End Class
End Namespace
