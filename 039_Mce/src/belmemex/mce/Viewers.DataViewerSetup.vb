Imports belmemex.util

Namespace belmemex.mce

''' <summary>
''' Reads a saved MCE test for the data viewers: the test data set of the data layer
''' (getBelmeMexTestDataDataSet) for an asset, section, test type and test time, and the test
''' selected in the asset manager's history.
''' </summary>
Friend Class MceTestDataLoader

    Public Shared Function Load(ByVal pdo As Object, ByVal args As ZenroLin.TestDataIdentifierArgs) As DataSet
        Dim queryDate As String = Global.belmemex.util.General.ConvertDateToStandardFormat(args.TestDate)
        Dim testDate As String = Global.belmemex.util.General.convertTestDateTimeStandardFormat(queryDate, CInt(args.TestType))
        Dim baseDate As String = Global.belmemex.util.General.convertTestDateTimeStandardFormat(queryDate, 17)
        Return pdo.getBelmeMexTestDataDataSet(args.Selection.AssetOrgSite, args.Selection.AssetUUID, CInt(args.SectionType), CInt(args.TestType), testDate, baseDate, False)
    End Function

    ''' <summary>The test selected in the asset manager's test history (activeSelection.testhistory).</summary>
    Public Shared Function SelectedTest(ByVal ui As Object) As ZenroLin.TestDataIdentifierArgs
        Dim history As Object = ui.activeSelection.testhistory
        Dim args As New ZenroLin.TestDataIdentifierArgs
        args.Selection = New ZenroLin.SelectionIdentifier(CStr(history.asset_org_site), CStr(history.asset_UUID))
        args.SectionType = CInt(history.belmemex_as_sect_id)
        args.TestType = CInt(history.test_type_id)
        args.TestDate = CDate(history.gmt_date_time)
        Return args
    End Function

    ''' <summary>The name of the test's section (its SectionType) among the asset's sections, for the viewers opened by their test identity.</summary>
    Public Shared Function SectionName(ByVal pdo As Object, ByVal args As ZenroLin.TestDataIdentifierArgs) As String
        Return CStr(pdo.getBelmeMexSectionsByAssetList(args.Selection.AssetOrgSite, args.Selection.AssetUUID).Tables(0).Select("belmemex_as_sect_id = " & CInt(args.SectionType))(0)("belmemex_as_sect_name"))
    End Function

    ''' <summary>The readings (raw_data) of measurement type mloc_type_id in the test's raw data; an empty array without them.</summary>
    Public Shared Function RawValues(ByVal test_data As DataSet, ByVal mloc_type_id As Integer) As Single()
        If test_data Is Nothing OrElse Not test_data.Tables.Contains("q_belmemex_test_raw_data") Then Return New Single() {}
        For Each row As DataRow In test_data.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id = " & mloc_type_id)
            Dim value As Single() = Singles(row("raw_data"))
            If value IsNot Nothing Then Return value
        Next
        Return New Single() {}
    End Function

    ''' <summary>A reading's raw_data as the Single array it was saved from (the data layer gives the stored bytes); Nothing without it.</summary>
    Private Shared Function Singles(ByVal value As Object) As Single()
        If TypeOf value Is Single() Then Return DirectCast(value, Single())
        If TypeOf value Is Byte() Then
            Dim bytes = DirectCast(value, Byte())
            Dim result(bytes.Length \ 4 - 1) As Single
            Buffer.BlockCopy(bytes, 0, result, 0, result.Length * 4)
            Return result
        End If
        Return Nothing
    End Function

    ''' <summary>The test data with each reading's raw_data as its Single array, as the history graphs (MCEGraphing) read it.</summary>
    Public Shared Function WithSingleRawData(ByVal test_data As DataSet) As DataSet
        Dim copy As DataSet = test_data.Copy
        Dim table As DataTable = copy.Tables("q_belmemex_test_raw_data")
        Dim values As Single()() = table.Rows.Cast(Of DataRow).Select(Function(r) Singles(r("raw_data"))).ToArray
        table.Columns.Remove("raw_data")
        table.Columns.Add("raw_data", GetType(Object))
        For i As Integer = 0 To values.Length - 1
            table.Rows(i)("raw_data") = values(i)
        Next
        Return copy
    End Function

    ''' <summary>The set-up value of measurement type mloc_type_id the test was saved with; "" without it.</summary>
    Public Shared Function SetupValue(ByVal test_data As DataSet, ByVal mloc_type_id As Integer) As String
        Dim rows() As DataRow = test_data.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = " & mloc_type_id)
        Return If(rows.Length = 0, "", CStr(rows(0)("data_value")))
    End Function

    ''' <summary>The bar span a bar-to-bar test was saved with (set-up value type 63); 1 without it.</summary>
    Public Shared Function Span(ByVal test_data As DataSet) As Integer
        Dim rows() As DataRow = test_data.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 63")
        Return If(rows.Length = 0, 1, CInt(rows(0)("data_value")))
    End Function

End Class

''' <summary>The classic PI data viewer's set-up from the test selected in the test history.</summary>
Partial Class PIData

    Public Function FormInitialize(ByVal mode As Byte) As Boolean
        Try
            Dim args As ZenroLin.TestDataIdentifierArgs = MceTestDataLoader.SelectedTest(UI)
            _assetSiteId = args.Selection.AssetOrgSite
            _assetUUID = args.Selection.AssetUUID
            _belmemexAssetSectionId = CInt(args.SectionType)
            _testTypeId = CInt(args.TestType).ToString
            _testName = CStr(UI.activeSelection.testhistory.test_name)
            _assetName = CStr(UI.activeSelection.asset.name)
            _gmtDateTime = CStr(UI.activeSelection.testhistory.gmt_date_time)
            _formatedDisDT = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(args.TestDate)
            _chartingObj = UI.getComponentRef("Charting")
            _testDataDS = MceTestDataLoader.Load(PdO, args)
            If _testDataDS Is Nothing OrElse Not _testDataDS.Tables.Contains("q_belmemex_test_scalar_data") Then Return False
            Me.Text = MultiLang.TranslateFormat(If(mode = 1, "Data History | {0} ({1} - {2})", "Test Results | {0} ({1} - {2})"), _testName, _assetName, _formatedDisDT)
            ' As PIDataForm: the saved readings (type 50) in the grid, over-range at the test's set-up voltage (71), and on the
            ' chart, with that voltage and the section; then the DA ratio and PI, last, since the PI reads the 120th reading,
            ' which a PI saved as completed without it has not: its throw is caught and the viewer still shown.
            lblValVoltage.Text = MceTestDataLoader.SetupValue(_testDataDS, 71)
            lblValMotSect.Text = MceTestDataLoader.SectionName(PdO, args)
            Dim readings As DataRow = _testDataDS.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id = 50")(0)
            DataGrid.DataSource = GetAlertAlarms(Nothing, MceTestDataLoader.RawValues(_testDataDS, 50), CInt(lblValVoltage.Text), readings("max_units"), readings("number_of_samples"))
            Dim graphing As New MCEGraphing With {.ui = UI, .pdo = PdO, .charting = _chartingObj}
            graphing.GraphPIDAHistory(Chart, MceTestDataLoader.WithSingleRawData(_testDataDS), _testTypeId, lblValMotSect.Text)
            ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
        Catch ex As Exception
            Debug.DisplayError(ex, "PIData.FormInitialize")
            Return False
        End Try
        Try
            SetPIDATextBoxes()
        Catch ex As Exception
            Debug.DisplayError(ex, "PIData.FormInitialize")
        End Try
        Return True
    End Function

    ''' <summary>The DA ratio and polarization index of the test, in their boxes.</summary>
    Private Sub SetPIDATextBoxes()
        CalculateDaRatioAndPiIndex()
        SetDADisplayValue()
        SetPIDisplayValue()
    End Sub

    Private Sub print(Optional ByVal preview As Boolean = False)
        MCEGraphing.PrintChart(Chart, Me.Text, preview)
    End Sub

End Class

''' <summary>The simplified PI data viewer's set-up from its test identity.</summary>
Partial Public Class PIDataForm

    Public Sub FormInitialize()
        Try
            _chartingObj = UI.getComponentRef("Charting")
            _testDataDS = MceTestDataLoader.Load(pdo, _testDataArgs)
            _belmemexAssetSectionId = CInt(_testDataArgs.SectionType)
            _testTypeId = CInt(_testDataArgs.TestType)
            _formatedDisDT = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(_testDataArgs.TestDate)
            ' As PIData: the saved readings (type 50) in the grid, over-range at the test's set-up voltage (71), and on the
            ' chart, with that voltage and the section; then the DA ratio and PI (the PI reads the 120th reading).
            lblValVoltage.Text = MceTestDataLoader.SetupValue(_testDataDS, 71)
            _belmemexAssetSectionName = MceTestDataLoader.SectionName(pdo, _testDataArgs)
            lblValMotSect.Text = _belmemexAssetSectionName
            Dim readings As DataRow = _testDataDS.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id = 50")(0)
            DataGrid.DataSource = GetAlertAlarms(Nothing, MceTestDataLoader.RawValues(_testDataDS, 50), CInt(lblValVoltage.Text), readings("max_units"), readings("number_of_samples"))
            Dim graphing As New MCEGraphing With {.ui = UI, .pdo = pdo, .charting = _chartingObj}
            graphing.GraphPIDAHistory(Chart, MceTestDataLoader.WithSingleRawData(_testDataDS), _testTypeId, _belmemexAssetSectionName)
            SetPIDATextBoxes()
        Catch ex As Exception
            Debug.DisplayError(ex, "PIDataForm.FormInitialize")
        End Try
    End Sub

    Private Sub SetPIDATextBoxes()
        CalculateDaRatioAndPiIndex()
        SetDADisplayValue()
        SetPIDisplayValue()
    End Sub

End Class

''' <summary>The classic step voltage data viewer's set-up from the test selected in the test history.</summary>
Partial Class StepVoltageData

    Public Function FormInitialize(ByVal mode As Byte) As Boolean
        Try
            Dim args As ZenroLin.TestDataIdentifierArgs = MceTestDataLoader.SelectedTest(UI)
            AssetSiteId = args.Selection.AssetOrgSite
            AssetUUID = args.Selection.AssetUUID
            BelmemexAssetSectionId = CInt(args.SectionType)
            TestTypeId = CInt(args.TestType)
            TestName = CStr(UI.activeSelection.testhistory.test_name)
            AssetName = CStr(UI.activeSelection.asset.name)
            GMTDateTime = CStr(UI.activeSelection.testhistory.gmt_date_time)
            FormatedDisDT = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(args.TestDate)
            charting = UI.getComponentRef("Charting")
            Dim testData As DataSet = MceTestDataLoader.Load(PdO, args)
            If testData Is Nothing Then Return False
            Text = MultiLang.Translate(If(mode = 1, "Data History | ", "Test Results | ")) & TestName & " (" & AssetName & " - " & FormatedDisDT & ")"
            initMenu()
            ' The saved steps: the current at each step voltage (ChartVoltage) and of each reading every 5 s (ChartTime),
            ' with the start, final and increment voltages and the test's length.
            Dim sectionName As String = CStr(UI.activeSelection.testhistory.belmemex_as_sect_name)
            Dim graphing As New MCEGraphing With {.ui = UI, .pdo = PdO, .charting = charting}
            graphing.GraphStepVoltageHistory(ChartVoltage, ChartTime, New C1.Win.C1Chart.C1Chart, MceTestDataLoader.WithSingleRawData(testData), TestTypeId, sectionName)
            lblValMotSect.Text = sectionName
            lblValStart.Text = MceTestDataLoader.SetupValue(testData, 71)
            lblValFinal.Text = MceTestDataLoader.SetupValue(testData, 72)
            lblValIncr.Text = MceTestDataLoader.SetupValue(testData, 83)
            lblValTime.Text = CStr(MceTestDataLoader.RawValues(testData, 12).Length * 5)
            InitiateChartLegend()
            ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "StepVoltageData.FormInitialize")
            Return False
        End Try
    End Function

    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ShowPatternsMenu.Checked = Not ShowPatternsMenu.Checked
        charting.SetPatternUse(ChartVoltage, 0, ShowPatternsMenu.Checked)
        charting.SetPatternUse(ChartTime, 0, ShowPatternsMenu.Checked)
    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ShowMarkersMenu.Checked = Not ShowMarkersMenu.Checked
        charting.SetMarkerUse(ChartVoltage, 0, 0, 3, ShowMarkersMenu.Checked)
        charting.SetMarkerUse(ChartTime, 0, 0, 3, ShowMarkersMenu.Checked)
    End Sub

End Class

Partial Public Class StepVoltageDataForm

    Public Sub FormInitialize()
        Try
            AssetSiteId = selectedTest.Selection.AssetOrgSite
            AssetUUID = selectedTest.Selection.AssetUUID
            FormatedDisDT = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(selectedTest.TestDate)
            m_TestData = MceTestDataLoader.Load(references.Pdo, selectedTest)
            ' The saved steps on the charts and the run's voltages and length in their boxes, as StepVoltageData shows them.
            charting = UI.getComponentRef("Charting")
            TestTypeId = CInt(selectedTest.TestType)
            Dim graphing As New MCEGraphing With {.ui = UI, .pdo = pdo, .charting = charting}
            Dim sectionName As String = MceTestDataLoader.SectionName(pdo, selectedTest)
            graphing.GraphStepVoltageHistory(ChartVoltage, ChartTime, New C1.Win.C1Chart.C1Chart, MceTestDataLoader.WithSingleRawData(m_TestData), TestTypeId, sectionName)
            lblValMotSect.Text = sectionName
            lblValStart.Text = MceTestDataLoader.SetupValue(m_TestData, 71)
            lblValFinal.Text = MceTestDataLoader.SetupValue(m_TestData, 72)
            lblValIncr.Text = MceTestDataLoader.SetupValue(m_TestData, 83)
            lblValTime.Text = CStr(MceTestDataLoader.RawValues(m_TestData, 12).Length * 5)
            InitiateChartLegend()
        Catch ex As Exception
            Debug.DisplayError(ex, "StepVoltageDataForm.FormInitialize")
        End Try
    End Sub

End Class

''' <summary>The classic bar-to-bar data viewer's set-up: the bars and resistances of the selected test.</summary>
Partial Class BarToBarData

    Private _testData As DataSet

    Public Function FormInitialize(ByVal mode As Byte) As Boolean
        Try
            Dim args As ZenroLin.TestDataIdentifierArgs = MceTestDataLoader.SelectedTest(UI)
            AssetOrgSite = args.Selection.AssetOrgSite
            AssetUUID = args.Selection.AssetUUID
            BelmemexAssetSectionId = CInt(args.SectionType)
            TestTypeId = CInt(args.TestType)
            TestName = CStr(UI.activeSelection.testhistory.test_name)
            AssetName = CStr(UI.activeSelection.asset.name)
            GMTDateTime = CStr(UI.activeSelection.testhistory.gmt_date_time)
            FormatedDisDT = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(args.TestDate)
            charting = UI.getComponentRef("Charting")
            _testData = MceTestDataLoader.Load(PdO, args)
            If _testData Is Nothing Then Return False
            Me.Text = Translate(If(mode = 1, "Data History | ", "Test Results | ")) & TestName & " (" & AssetName & " - " & FormatedDisDT & ")"
            initMenu()
            Dim bars As Single() = MceTestDataLoader.RawValues(_testData, 106)
            Dim resistances As Single() = MceTestDataLoader.RawValues(_testData, 107)
            ' The chart laid out from the first to the last bar read, as the history graph does (MCEGraphing.GraphBarToBarHistory).
            charting.GraphBarToBar_InitTest(Chart, ChGroup_Prm)
            If bars.Length > 0 Then charting.GraphBarToBar_BeginTest(Chart, ChGroup_Prm, CInt(bars(bars.Length - 1)), bars(0))
            ' The test's span and the section tested (by the test's section id among the asset's sections) beside the chart.
            Dim span As Integer = MceTestDataLoader.Span(_testData)
            lblValSpan.Text = CStr(span)
            lblValMotSect.Text = MceTestDataLoader.SectionName(PdO, args)
            FillOutDataGrid(span, Math.Min(bars.Length, resistances.Length), bars, resistances)
            ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "BarToBarData.FormInitialize")
            Return False
        End Try
    End Function

    Private Sub print(Optional ByVal preview As Boolean = False)
        MCEGraphing.PrintChart(Chart, Me.Text, preview)
    End Sub

End Class

Partial Public Class BarToBarDataForm

    Public Sub FormInitialize()
        Try
            AssetSiteId = selectedTest.Selection.AssetOrgSite
            AssetUUID = selectedTest.Selection.AssetUUID
            Dim testData As DataSet = MceTestDataLoader.Load(references.Pdo, selectedTest)
            Dim bars As Single() = MceTestDataLoader.RawValues(testData, 106)
            Dim resistances As Single() = MceTestDataLoader.RawValues(testData, 107)
            ' The chart laid out before the bars are added to it, as the classic viewer does.
            charting = references.UI.getComponentRef("Charting")
            charting.GraphBarToBar_InitTest(Chart, ChGroup_Prm)
            If bars.Length > 0 Then charting.GraphBarToBar_BeginTest(Chart, ChGroup_Prm, CInt(bars(bars.Length - 1)), bars(0))
            ' The test's span and the section tested (by the test's section id among the asset's sections) beside the chart.
            Dim span As Integer = MceTestDataLoader.Span(testData)
            lblValSpan.Text = CStr(span)
            lblValMotSect.Text = MceTestDataLoader.SectionName(references.Pdo, selectedTest)
            FillOutDataGrid(span, Math.Min(bars.Length, resistances.Length), bars, resistances)
        Catch ex As Exception
            Debug.DisplayError(ex, "BarToBarDataForm.FormInitialize")
        End Try
    End Sub

    Private Sub MoveVerticleLine(ByVal x As Double)
        MCEGraphing.MoveVerticalLine(Chart, x)
    End Sub

End Class

End Namespace
