Imports belmemex.util

Namespace belmemex.mce

''' <summary>Chart lines of the RIC data viewers: the readings per rotor position and the mean ± 3σ limits.</summary>
Friend Class RICChartLines

    ''' <summary>
    ''' Draws the three inductances (rows 0-2 of raw, one column per rotor position increment
    ''' degrees apart) as the first three series of the chart's first group, and its series 3 and 4 as
    ''' horizontal lines at mean + 3σ and mean - 3σ across the positions; returns those two lines.
    ''' </summary>
    Public Shared Function Draw(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal raw(,) As Single, ByVal increment As Single, ByVal mean As Double, ByVal std As Double) As C1.Win.C1Chart.ChartDataSeries()
        If chart Is Nothing OrElse chart.ChartGroups.Count = 0 Then Return New C1.Win.C1Chart.ChartDataSeries() {Nothing, Nothing}
        Dim list As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(0).ChartData.SeriesList
        Dim n As Integer = raw.GetLength(1)
        Dim xs(Math.Max(n, 1) - 1) As Double
        For i As Integer = 0 To n - 1
            xs(i) = i * increment
        Next
        For p As Integer = 0 To 2
            While list.Count <= p
                list.AddNewSeries()
            End While
            Dim ys(Math.Max(n, 1) - 1) As Double
            For i As Integer = 0 To n - 1
                ys(i) = raw(p, i)
            Next
            list(p).X.CopyDataIn(xs)
            list(p).Y.CopyDataIn(ys)
        Next
        Dim lines(1) As C1.Win.C1Chart.ChartDataSeries
        Dim limits() As Double = {mean + 3 * std, mean - 3 * std}
        For k As Integer = 0 To 1
            ' Series 3 and 4 of the chart's layout (its PropBag) are the two limit lines.
            While list.Count <= 3 + k
                list.AddNewSeries()
            End While
            lines(k) = list(3 + k)
            lines(k).X.CopyDataIn(New Double() {0, xs(xs.Length - 1)})
            lines(k).Y.CopyDataIn(New Double() {limits(k), limits(k)})
        Next
        Return lines
    End Function

End Class

''' <summary>The classic RIC data viewer's members that its other files call and none of them holds.</summary>
Partial Class RICData

    ''' <summary>The test selected in the test history: its identity and data (MceTestDataLoader), the over-range list and the phase resistance types.</summary>
    Private Sub setglobalProperties()
        Dim args As ZenroLin.TestDataIdentifierArgs = MceTestDataLoader.SelectedTest(UI)
        _assetSiteId = args.Selection.AssetOrgSite
        _assetUUID = args.Selection.AssetUUID
        _belmemexAssetSectionId = CInt(args.SectionType)
        _belmemexAssetSectionName = MceTestDataLoader.SectionName(PdO, args)
        _testTypeId = CInt(args.TestType)
        _testName = CStr(UI.activeSelection.testhistory.test_name)
        _assetName = CStr(UI.activeSelection.asset.name)
        _agentName = CStr(UI.activeSelection.agent.agent_name)
        _gmtDateTime = CStr(UI.activeSelection.testhistory.gmt_date_time)
        _formatedDisDT = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(args.TestDate)
        _charting = UI.getComponentRef("Charting")
        _overRangeDataSet = PdO.getMlocOverRangeList()
        _belmemexMlocTypeIDResPhas12 = 29
        _belmemexMlocTypeIDResPhas13 = 117
        _belmemexMlocTypeIDResPhas23 = 118
        _testDataDS = MceTestDataLoader.Load(PdO, args)
    End Sub

    ''' <summary>Draws both charts and keeps the handles of their curves and of the legend's entries, which the phases' check boxes and the deviation menu show and hide.</summary>
    Private Sub initializeChartData(ByVal increment As Single, ByVal mean As Double, ByVal std As Double)
        Dim lines() As C1.Win.C1Chart.ChartDataSeries = RICChartLines.Draw(ChartXY, _rawData2, increment, mean, std)
        _cLineXY3StdDev = lines(0)
        _cLineXY4StdDev = lines(1)
        lines = RICChartLines.Draw(ChartPolar, _rawData2, increment, mean, std)
        _cLinePolar3StdDev = lines(0)
        _cLinePolar4StdDev = lines(1)
        Dim xy As C1.Win.C1Chart.ChartDataSeriesCollection = ChartXY.ChartGroups(0).ChartData.SeriesList
        Dim polar As C1.Win.C1Chart.ChartDataSeriesCollection = ChartPolar.ChartGroups(0).ChartData.SeriesList
        _cLineXYInd_12 = xy(0) : _cLineXYInd_13 = xy(1) : _cLineXYInd_23 = xy(2)
        _cLinePolarInd_12 = polar(0) : _cLinePolarInd_13 = polar(1) : _cLinePolarInd_23 = polar(2)
        InitiateChartLegend()
    End Sub

    ''' <summary>A saved value's text and colour: its data status's exception text when it has one.</summary>
    Private Sub AddAlertAlarm(ByVal value As Single, ByRef text As String, ByRef display_color As Integer, ByVal reference_value As Single,
                              ByVal mloc_type_id As Integer, ByRef data_status As Integer, ByVal table_name As String)
        Dim over_id As Integer = -1
        Dim lc As Integer = 0
        text = ""
        Call New AlarmDetection(References).AddAlertAlarm(Nothing, value, over_id, text, display_color, data_status, mloc_type_id, lc)
    End Sub

    ''' <summary>A viewer has nothing to save: closing always goes ahead.</summary>
    Private Function HandleMessageBoxSaved() As Boolean
        Return True
    End Function

    Private Sub showPhToPhInductanceMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(_showPhToPhInductanceMenu)
        ChartXY.Visible = _showPhToPhInductanceMenu.Checked
    End Sub

    Private Sub showIndImbalanceMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(_showIndImbalanceMenu)
        If _cLineLegendIndImbalance IsNot Nothing Then _cLineLegendIndImbalance.Display = If(_showIndImbalanceMenu.Checked, C1.Win.C1Chart.SeriesDisplayEnum.Show, C1.Win.C1Chart.SeriesDisplayEnum.Hide)
    End Sub

    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(_showPatternsMenu)
        _charting.SetPatternUse(ChartXY, 0, _showPatternsMenu.Checked)
        _charting.SetPatternUse(ChartPolar, 0, _showPatternsMenu.Checked)
    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(_showMarkersMenu)
        _charting.SetMarkerUse(ChartXY, 0, 0, 3, _showMarkersMenu.Checked)
        _charting.SetMarkerUse(ChartPolar, 0, 0, 3, _showMarkersMenu.Checked)
    End Sub

End Class

''' <summary>The simplified RIC data viewer's members that its other files call and none of them holds.</summary>
Partial Class RICDataForm

    Private Sub setglobalProperties()
        _assetSiteId = selectedTest.Selection.AssetOrgSite
        _assetUUID = selectedTest.Selection.AssetUUID
        _belmemexAssetSectionId = CInt(selectedTest.SectionType)
        _belmemexAssetSectionName = MceTestDataLoader.SectionName(references.Pdo, selectedTest)
        _testTypeId = CInt(selectedTest.TestType)
        _testName = CStr(UI.activeSelection.testhistory.test_name)
        _assetName = CStr(UI.activeSelection.testhistory.asset_name)
        _formatedDisDT = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(selectedTest.TestDate)
        _charting = UI.getComponentRef("Charting")
        _AA = UI.getComponentRef("Alert Alarm")
        _overRangeDataSet = references.Pdo.getMlocOverRangeList()
        _belmemexMlocTypeIDResPhas12 = 29
        _belmemexMlocTypeIDResPhas13 = 117
        _belmemexMlocTypeIDResPhas23 = 118
        _testDataDS = MceTestDataLoader.Load(references.Pdo, selectedTest)
    End Sub

    Private Sub initializeChartData(ByVal increment As Single, ByVal mean As Double, ByVal std As Double)
        Dim lines() As C1.Win.C1Chart.ChartDataSeries = RICChartLines.Draw(ChartXY, _rawData2, increment, mean, std)
        _cLineXY3StdDev = lines(0)
        _cLineXY4StdDev = lines(1)
        lines = RICChartLines.Draw(ChartPolar, _rawData2, increment, mean, std)
        _cLinePolar3StdDev = lines(0)
        _cLinePolar4StdDev = lines(1)
        Dim xy As C1.Win.C1Chart.ChartDataSeriesCollection = ChartXY.ChartGroups(0).ChartData.SeriesList
        Dim polar As C1.Win.C1Chart.ChartDataSeriesCollection = ChartPolar.ChartGroups(0).ChartData.SeriesList
        _cLineXYInd_12 = xy(0) : _cLineXYInd_13 = xy(1) : _cLineXYInd_23 = xy(2)
        _cLinePolarInd_12 = polar(0) : _cLinePolarInd_13 = polar(1) : _cLinePolarInd_23 = polar(2)
        InitiateChartLegend()
    End Sub

    Private Sub AddAlertAlarm(ByVal value As Single, ByRef text As String, ByRef display_color As Integer, ByVal reference_value As Single,
                              ByVal mloc_type_id As Integer, ByRef data_status As Integer, ByVal table_name As String)
        Dim over_id As Integer = -1
        Dim lc As Integer = 0
        text = ""
        Call New AlarmDetection(references).AddAlertAlarm(Nothing, value, over_id, text, display_color, data_status, mloc_type_id, lc)
    End Sub

End Class

End Namespace
