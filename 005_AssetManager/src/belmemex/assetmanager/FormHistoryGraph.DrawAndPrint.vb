Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormHistoryGraph

    ''' <summary>
    ''' Draws the history graph: one line per selected measurement type (belmemex_mloc_type_id) over the
    ''' selected test dates, from the tests' numeric data (q_belmemex_test_event_num_data of the scalar
    ''' data). The menu, the nameplate and the report tables (ReportInfo, GraphInfo) are set up with it.
    ''' False when nothing of the selection has data.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            If _oScalarDataDS Is Nothing OrElse Not _oScalarDataDS.Tables.Contains("q_belmemex_test_event_num_data") Then Return False
            If _listOfTestDates Is Nothing OrElse _listOfBelmemexMlocTypeID Is Nothing Then Return False
            ' The tests' set-up values and their results (scalar data), as the sheet lists both.
            Dim tables = {"q_belmemex_test_event_num_data", "q_belmemex_test_scalar_data"}.Where(Function(t) _oScalarDataDS.Tables.Contains(t)).Select(Function(t) _oScalarDataDS.Tables(t)).ToList()
            Dim dates = _listOfTestDates.OrderBy(Function(d) d).ToList()
            Dim group = c1Chart1.ChartGroups(0)
            group.ChartData.SeriesList.Clear()
            Dim series_count As Integer = 0
            For Each mloc_type_id In _listOfBelmemexMlocTypeID
                Dim xs As New List(Of Double)
                Dim ys As New List(Of Double)
                Dim label As String = mloc_type_id
                For i = 0 To dates.Count - 1
                    Dim rows = tables.SelectMany(Function(t) t.Select("belmemex_mloc_type_id = '" & mloc_type_id.Replace("'", "''") & "' AND gmt_event = '" & dates(i).Replace("'", "''") & "'")).ToArray()
                    If rows.Length = 0 OrElse IsDBNull(rows(0)("data_value")) Then Continue For
                    xs.Add(i + 1)
                    ys.Add(MultiLang.ParseNumberToInvariantCulture(rows(0)("data_value")))
                    label = rows(0)("belmemex_ml_name").ToString
                Next
                If xs.Count = 0 Then Continue For
                Dim series = group.ChartData.SeriesList.AddNewSeries()
                series.Label = MultiLang.Translate(label)
                series.X.CopyDataIn(xs.ToArray())
                series.Y.CopyDataIn(ys.ToArray())
                series_count += 1
            Next
            If series_count = 0 Then Return False

            _chartDS = New DataSet("HistoryGraph")
            Dim report_info = _chartDS.Tables.Add("ReportInfo")
            report_info.Columns.Add("Name") : report_info.Columns.Add("Display_Name") : report_info.Columns.Add("Value")
            Dim graph_info = _chartDS.Tables.Add("GraphInfo")
            For Each c In {"Name", "Type", "Displayed_Data", "ShowGraph", "Scale_Display_Name", "Scale"}
                graph_info.Columns.Add(c)
            Next
            ' The report's ChartInfo (no chart values for a history) and its header: the asset and test of the history.
            _chartDS.Tables.Add("ChartInfo").Columns.AddRange({New DataColumn("Name"), New DataColumn("Value"), New DataColumn("Display_EU_Type"), New DataColumn("Color")})
            If ui IsNot Nothing Then
                _assetName = ui.activeSelection.testHistory.asset_name
                _assetLocation = ui.activeSelection.testHistory.asset_location
                _testName = ui.activeSelection.testHistory.test_name
                _agentName = ui.activeSelection.agent.agent_name
            End If
            initMenu()
            If Pdo IsNot Nothing Then loadStatusListView()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "FormHistoryGraph.FormInitialize")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prints the history graph through the report component (showHistoryGraphReport: the graph, the nameplate grid, the
    ''' header and the number of tests), or shows its print preview.
    ''' </summary>
    Private Sub print(ByVal preview As Boolean)
        If _chartDS.Tables("ReportInfo").Rows.Count = 0 Then
            AddReportInfo()
            AddGraphInfo()
        End If
        Report.showHistoryGraphReport(c1Chart1, _gridNamePlate, _chartDS, preview, CStr(_listOfTestDates.Count))
    End Sub

End Class
End Namespace
