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
            Dim data = _oScalarDataDS.Tables("q_belmemex_test_event_num_data")
            Dim dates = _listOfTestDates.OrderBy(Function(d) d).ToList()
            Dim group = c1Chart1.ChartGroups(0)
            group.ChartData.SeriesList.Clear()
            Dim series_count As Integer = 0
            For Each mloc_type_id In _listOfBelmemexMlocTypeID
                Dim xs As New List(Of Double)
                Dim ys As New List(Of Double)
                Dim label As String = mloc_type_id
                For i = 0 To dates.Count - 1
                    Dim rows = data.Select("belmemex_mloc_type_id = '" & mloc_type_id.Replace("'", "''") & "' AND gmt_event = '" & dates(i).Replace("'", "''") & "'")
                    If rows.Length = 0 OrElse IsDBNull(rows(0)("data_value")) Then Continue For
                    xs.Add(i + 1)
                    ys.Add(MultiLang.ParseNumberToInvariantCulture(rows(0)("data_value")))
                    If data.Columns.Contains("belmemex_ml_name") Then label = rows(0)("belmemex_ml_name").ToString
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
            initMenu()
            If Pdo IsNot Nothing Then loadStatusListView()
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "FormHistoryGraph.FormInitialize")
            Return False
        End Try
    End Function

End Class
End Namespace
