Namespace belmemex.mce
''' <summary>The simplified RIC test's members that its other files call and none of them holds (as in RICTest).</summary>
Partial Class RICTestForm

    Public Sub FormInitialize()
        GetBelmemexTechTypeId.UiRef = UI
        MCERun = CType(UI.getComponentRef("MCERunNet"), IMCERun)
        charting = UI.getComponentRef("Charting")
        AssetSiteId = UI.activeSelection.asset.asset_org_site
        AssetUUID = UI.activeSelection.asset.asset_UUID
        AssetName = UI.activeSelection.asset.name
        AgentName = UI.activeSelection.agent.agent_name
        BelmemexAssetSectionId = UI.activeSelection.test.belmemex_as_sect_id
        lblValMotSect.Text = UI.activeSelection.test.belmemex_as_sect_name
        TestTypeId = ZenroLin.BelmemexTestTypes.RIC
        DisplayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(Now.ToUniversalTime)
        GMTDateTime = General.convertTestDateTime(Now.ToUniversalTime, TestTypeId)
        ' The test location picked for the RIC test on the section (its set-up's location control), as BarToBarTestForm reads its own.
        TestLocID = StandardTest.TestLocationFromTestSetup(testSetup.TestSetupDS, BelmemexAssetSectionId, TestTypeId)
        ClsUtil.GetCalValues(ASsemblyLocation, CalValue, UI.ActiveSelection.hardWare.ZNumber)
        OverRangeDataSet = pdo.getMlocOverRangeList()
        ' The results' measurement types (as the save stores them) and decimals.
        belmemex_mloc_type_idDevFact = 25 : belmemex_mloc_type_idAveInd = 7 : DeviationFactorDP = DEFAULT_RESOLUTION : AverageDP = DEFAULT_RESOLUTION
        If RIC <= 0 Then RIC = 90
        If deg <= 0 Then deg = 5
        DefRICIncrement = deg
        TestFreq = 1200
        FirstTest = True
        FillIncrBox()
        FillFrequencyComboBox()
        FillOutDataGrid()
        InitiateChartLegend()
        If UI.runningInSimplified Then AddInitialSimplifiedControls()
    End Sub

    ''' <summary>Powers the tester on and reads the phase-to-phase resistances at the first press, then the rotor position of the selected row (inductances 1-2, 1-3, 2-3 and their imbalance, into the row and the charts) and the results of the positions tested, and moves on.</summary>
    Private Sub RunTest()
        Dim isPractice As Boolean = UI.ActiveSelection.isPractice
        InTest = True
        Try
            Dim phases() As Short = {12, 13, 23}
            If FirstTest Then
                Dim unitId As Short = 0
                If MCERun.MCEPowerOn(1, unitId, ASsemblyLocation, isPractice) <> 1 Then
                    TestStartError(MultiLang.Translate("Could not communicate with tester"))
                    Exit Sub
                End If
                UnitID = unitId
                MCEOn = True
                ' The phase-to-phase resistances 1-2, 1-3, 2-3, read once before the first position: each inductance reading takes its own.
                Dim resistances(2) As Single
                For p As Integer = 0 To 2
                    Dim quality As Short = 0, message As String = ""
                    If MCERun.CaptureResPhToPh(CalValue, 0, phases(p), ScaleFactor, InitialScale, ActualScale, resistances(p), quality, ASsemblyLocation, message, isPractice) <> 1 Then
                        TestStartError(message)
                        Exit Sub
                    End If
                Next
                ResisPH12 = resistances(0) : ResisPH13 = resistances(1) : ResisPH23 = resistances(2)
                lblValRes12.Text = ResisPH12.ToString("F3") : lblValRes13.Text = ResisPH13.ToString("F3") : lblValRes23.Text = ResisPH23.ToString("F3")
                FirstTest = False
            End If
            ' The grid's columns: Ind. 1-2, Ind. 2-3, Ind. 3-1.
            Dim columns() As Integer = {1, 3, 2}
            For p As Integer = 0 To 2
                Dim value As Single = 0
                Dim quality As Short = 0
                Dim message As String = ""
                Dim resistance As Single = {ResisPH12, ResisPH13, ResisPH23}(p)
                If MCERun.CaptureIndPhToPh(CalValue, resistance, phases(p), CShort(TestFreq), value, quality, ASsemblyLocation, message, isPractice) <> 1 Then
                    TestStartError()
                    Exit Sub
                End If
                TestValues(p, TestRow) = value
                DataGrid.ActiveSheet.Cells(TestRow, columns(p)).Text = ResolutionFormatter.FormatValueForResolution(value, RICTestInductanceMlocTypeId.PhaseOneToTwo, 3)
            Next
            TestValues(3, TestRow) = ClsCalc.calc_imbalance(TestValues(0, TestRow), TestValues(1, TestRow), TestValues(2, TestRow))
            DataGrid.ActiveSheet.Cells(TestRow, 4).Text = TestValues(3, TestRow).ToString("F2")
            Tested(TestRow) = True
            TestsCompleted += 1
            For p As Integer = 0 To 2
                ChartInductance.ChartGroups(ChGroup_Prm).ChartData.SeriesList(p).Y(TestRow) = TestValues(p, TestRow)
            Next
            ChartImbalance.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0).Y(TestRow) = TestValues(3, TestRow)
            ' The results of the positions tested so far, which the save stores (as RICTest).
            LocalLIREccenCheck()
            If TestRow >= MaxRow - 1 Then
                EndTest()
            Else
                TestRow += 1
                HighLightRow()
                MoveVerticleLineForBothGraphs()
            End If
        Finally
            InTest = False
        End Try
    End Sub

    Private Sub AddAdditionlTestPoints(ByVal count As Integer)
        MCEGraphing.AddEmptyPoints(ChartInductance, ChGroup_Prm, count, CDbl(deg))
        MCEGraphing.AddEmptyPoints(ChartImbalance, ChGroup_Prm, count, CDbl(deg))
    End Sub

    Private Sub MoveVerticleLine(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal line As C1.Win.C1Chart.ChartDataSeries, ByVal x As Single,
                                 ByVal slider As Object, ByVal scale_index As Integer)
        MCEGraphing.MoveVerticalLine(chart, x, line)
    End Sub

    Private Sub AddAlertAlarm(ByVal RawData As Single, ByRef belmemex_mloc_over_id As Integer, ByRef DisplayText As String, ByRef DisplayColor As Integer,
                              ByVal DataStatus As Integer, ByVal BelmeMexMlocTypeID As Integer, Optional ByRef LCStatus As Integer = 0, Optional ByVal table_name As String = "mevent_num_data")
        Dim detection As New AlarmDetection(references)
        detection.AddAlertAlarm(Nothing, RawData, belmemex_mloc_over_id, DisplayText, DisplayColor, DataStatus, BelmeMexMlocTypeID, LCStatus)
    End Sub

End Class
End Namespace
