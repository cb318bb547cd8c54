' Draws stored test history into C1Chart controls for several test kinds (PIDA, step voltage,
' bar-to-bar and RIC), and builds the payload used when a chart is dragged onto a report layout.
' Each history method pulls arrays and scalars out of named tables of a test DataSet, filtering by
' measurement-type codes, reshapes them where needed and hands them to the late-bound charting
' object, which does the actual drawing and zooming. The instance methods need the ui, charting
' and pdo fields set beforehand: every graph method calls charting, GraphPIDAHistory passes ui to
' ReferenceObjects and GraphRICHistory asks pdo for the over-range limit list. The shared members
' use none of these fields: the drag-drop pair fills a UI selection object with a chart, a
' reference record and an info DataSet, and the remaining helpers move a cursor line, print a
' chart image or pad series with extra points. System.Math is imported for the Ceiling and Round
' calls in the RIC resampling.
Imports System.Math

Namespace belmemex.mce
Public Class MCEGraphing

    ''' <summary>
    ''' Late-bound UI object, used only to create the ReferenceObjects that PIDAData needs in
    ''' GraphPIDAHistory; it must be assigned before that method runs.
    ''' </summary>
    Public ui As Object

    ''' <summary>
    ''' Late-bound charting engine that every graph method draws through; calls resolve at run time,
    ''' which is why both chartzoom and ChartZoom spellings work, since Visual Basic late binding
    ''' ignores case.
    ''' </summary>
    Public charting As Object

    ''' <summary>
    ''' Late-bound data object whose getMlocOverRangeList supplies the over-range limits read by
    ''' GraphRICHistory; it must be set before that method is called.
    ''' </summary>
    Public pdo As Object

    ''' <summary>
    ''' A chart Drag Drop operation
    ''' </summary>
    ''' <param name="ui_object">UI</param>
    ''' <param name="chart_object">chart being vertically dragged</param>
    ''' <param name="graph_id">ID </param>
    ''' <param name="asset_org_site">The owner org_Site of the Asset</param>
    ''' <param name="asset_uuid">UUID of the Asset</param>
    ''' <param name="test_type_id">Test Result Type ID</param>
    ''' <param name="gmt_test_date_time">Date/Time of the Test Record</param>
    ''' <param name="belmemex_as_sect_id">Section ID of the Asset Section that generated the Event Record</param>
    ''' <param name="pdo_obj">path display object reference</param>
    ''' <param name="gmt_display_test_date_time">Date/Time of the Test in Display String format</param>
    ''' <param name="asset_name">Name of the Asset for use in the Report Layout Dragged Item load</param>
    ''' <returns>The ID of the dragged item, or an empty string if the operation failed</returns>
    Shared Function SetDragDropGraphInUI(ui_object As Object, _
                                         chart_object As C1.Win.C1Chart.C1Chart, _
                                         ByVal graph_id As String, _
                                         ByVal asset_org_site As String, _
                                         ByVal asset_uuid As String, _
                                         ByVal test_type_id As String, _
                                         ByVal gmt_test_date_time As String, _
                                         ByVal belmemex_as_sect_id As String, _
                                         ByRef pdo_obj As Object, _
                                         ByVal gmt_display_test_date_time As String, _
                                         ByVal asset_name As String, _
                                         ByVal test_name As String) As String

        Try

            ' The ID is "MCEChart_" plus the local short time string, so it changes only from
            ' minute to minute and its format follows the current culture.
            Dim drag_drop_graph_id As String = "MCEChart_" & Now.ToShortTimeString

            ' Passing -1 as the scale index makes the scaleIndex column of the info row an empty
            ' string.
            Dim report_info_dataset As DataSet = CreateBasicInfoXMLForReport(pdo_obj, _
                                                                             asset_name, _
                                                                             asset_org_site, _
                                                                             asset_uuid, _
                                                                             gmt_display_test_date_time, _
                                                                             test_name, _
                                                                             -1)

            ' The reference record points the report at the source test: the chart's own ID, site,
            ' asset, test type, event time and section, with the component fixed at "1" and the
            ' type at "chart".
            Dim ref_obj As New Global.belmemex.util.methodInterfaceObjects.BelmemexRefType()


            With ref_obj
                .ObjectID = graph_id
                .SiteID = asset_org_site
                .AssetUUID = asset_uuid
                .TestTypeID = test_type_id
                .GMTEvent = gmt_test_date_time
                .SectionID = belmemex_as_sect_id
                .ComponentID = CStr(1)
                .ObjectType = "chart"
            End With

            ' Failures while adjusting legends are swallowed on purpose, so a chart whose groups
            ' or series cannot be read is still handed over for dragging.
            Try
                For i As Integer = 0 To chart_object.ChartGroups.Count - 1
                    Dim m_series_list As C1.Win.C1Chart.ChartDataSeriesCollection = chart_object.ChartGroups(i).ChartData.SeriesList

                    'Need to Assess a Faulty Base Chart Data Series Display Property by simply
                    'noting what the Series is visibility set as, if set to Hide, then Display
                    'that Dragged chart with the Legend Disabled
                    For s_i As Integer = 0 To m_series_list.Count - 1
                        ' Legend entries are made to follow series visibility on the very chart
                        ' object that is handed to the UI below, so a series hidden by
                        ' GraphPIDAHistory for M-series data also loses its legend entry here.
                        If m_series_list(s_i).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide Then
                            m_series_list(s_i).LegendEntry = False
                        Else
                            m_series_list(s_i).LegendEntry = True
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try


            ' These members are reached by late binding, so any exception here, including a
            ' missing member on ui_object, jumps to the outer Catch and the caller gets an empty
            ' string.
            ui_object.activeselection.reportitems_dragdrop.chart = chart_object

            ' Job Object Definitions
            ui_object.activeselection.reportitems_dragdrop.dragitemslist = ref_obj

            ui_object.activeSelection.ReportItems_DragDrop.DragItemID = drag_drop_graph_id
            ui_object.activeSelection.ReportItems_DragDrop.ChartInfo = report_info_dataset

            ' The ID is returned only after all four drag-drop members have been set without
            ' error.
            SetDragDropGraphInUI = drag_drop_graph_id

        Catch ex As Exception
            SetDragDropGraphInUI = ""
        End Try

    End Function

    ''' <summary>
    ''' Builds a DataSet named INFO holding one table, ReportInfo, with a single row describing the
    ''' chart; errors are swallowed, so the caller always gets a DataSet, but after a failure it may
    ''' lack the row or the table.
    ''' </summary>
    Shared Function CreateBasicInfoXMLForReport(ByRef pdo_obj As Object, _
                                                       ByVal asset_name As String, _
                                                       ByVal asset_org_site As String, _
                                                       ByVal asset_uuid As String, _
                                                       ByVal gmt_display_test_date_time As String, _
                                                       ByVal test_name As String, _
                                                       Optional ByVal scale_index As Integer = -1) As DataSet

        Dim report_info_dataset As New DataSet("INFO")

        Try

            Dim info_table As DataTable = report_info_dataset.Tables.Add("ReportInfo")

            ' Columns are added without a type, so each one holds strings by default.
            info_table.Columns.Add("ControlTitle")
            info_table.Columns.Add("MotorName")
            info_table.Columns.Add("Location")
            info_table.Columns.Add("DisplayTestTime")
            info_table.Columns.Add("scaleIndex")


            Dim rowhandle As DataRow = info_table.NewRow

            rowhandle.Item("ControlTitle") = test_name

            rowhandle.Item("MotorName") = asset_name
            ' Location is the asset's parent display path, looked up through the path display
            ' object by asset UUID and site.
            rowhandle.Item("Location") = Global.belmemex.util.General.GetAssetParentDisplayPath(pdo_obj, asset_uuid, asset_org_site, "")
            rowhandle.Item("DisplayTestTime") = gmt_display_test_date_time
            Dim val_scale_index As String

            ' Maps the zoom level to text: a negative value gives "", 0 gives the translated word
            ' "Full", and n above zero gives "X " followed by 2 to the power n, so 3 yields "X 8".
            Select Case scale_index
                Case Is < 0
                    val_scale_index = ""
                Case 0
                    val_scale_index = Global.belmemex.util.MultiLang.Translate("Full")
                Case Else
                    val_scale_index = "X " & (2 ^ scale_index).ToString
            End Select

            rowhandle.Item("scaleIndex") = val_scale_index

            info_table.Rows.Add(rowhandle)

        Catch ex As Exception

        End Try

        ' Returned even when filling failed part way, so callers should expect a ReportInfo table
        ' that may have no rows.
        Return report_info_dataset

    End Function

    Sub GraphPIDATest()

    End Sub

    Sub GraphPIDAHistory(ByRef chart_object As C1.Win.C1Chart.C1Chart, _
                         ByVal test_data_dataset As DataSet, _
                         ByVal test_type_id As Int32, _
                         ByVal belmemex_asset_section_name As String)
        ' Group 0 of the chart receives the PIDA data.
        Dim chart_index As Byte = 0
        Dim raw_data() As Single = Nothing
        Dim dtRows() As DataRow
        Dim i As Int32 = 0

        ' Uses the ui field, so it must be assigned before this method is called.
        Dim creference As ReferenceObjects = ReferenceObjects.CreateReferenceObject(ui)
        Dim pi_data As New PIData(creference)

        ' An empty filter returns every row of the raw-data table, but only the first row's
        ' raw_data array is plotted.
        dtRows = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("")

        If dtRows.Length > 0 Then
            raw_data = dtRows(0).Item("raw_data")
        End If

        'PIDATrend
        Dim data_array(raw_data.Length - 1) As Single
        ' Each output point i is PiDaAveraging(i, raw_data), so the averaged trend has exactly as
        ' many points as the raw samples.
        For i = 0 To raw_data.Length - 1
            data_array(i) = pi_data.PiDaAveraging(i, raw_data)
        Next

        ' For M-series data both the raw and averaged arrays are passed, and series 0 of group 0
        ' is hidden afterwards; otherwise only the averaged array is graphed.
        If Me.DataIsMSeries(test_data_dataset) Then
            charting.GraphPIDA(chart_object, chart_index, raw_data, test_type_id, belmemex_asset_section_name, data_array)
            chart_object.ChartGroups.Group0.ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        Else
            charting.GraphPIDA(chart_object, chart_index, data_array, test_type_id, belmemex_asset_section_name)
        End If

        ' Tick spacing is left to the chart, then the X axis is zoomed to group chart_index with
        ' argument 0.
        chart_object.ChartArea.AxisY.AutoMajor = True
        chart_object.ChartArea.AxisY.AutoMinor = True
        chart_object.ChartArea.AxisX.AutoMajor = True
        charting.chartzoom(chart_object.ChartArea.AxisX, chart_object.ChartGroups(chart_index), 0)
    End Sub

    ''' <summary>
    ''' Reports whether the first row of the scalar-data table has belmemex_tech_type_id equal to 7;
    ''' that table needs at least one row, because indexing scalar_info(0) throws on an empty one.
    ''' </summary>
    Public Function DataIsMSeries(ByVal test_data_dataset As DataSet) As Boolean
        Dim scalar_info() As DataRow = test_data_dataset.Tables("q_belmemex_test_scalar_data").Select("")
        Dim m_series_rotor As DataRow = scalar_info(0)

        If m_series_rotor.Item("belmemex_tech_type_id") = 7 Then
            Return True
        Else
            Return False
        End If

    End Function


    Sub GraphStepVoltageTest()

    End Sub

    Sub GraphStepVoltageHistory(ByRef chart_voltage As C1.Win.C1Chart.C1Chart, _
                                ByRef chart_time As C1.Win.C1Chart.C1Chart, _
                                ByRef chart_overlay As C1.Win.C1Chart.C1Chart, _
                                ByVal test_data_dataset As DataSet, _
                                ByVal test_type_id As Int32, _
                                ByVal belmemex_asset_section_name As String)
        ' Group 0 carries the main series; group 1 is hidden on the voltage chart and zoomed
        ' against AxisY2 on the time chart.
        Dim chart_index As Byte = 0
        Dim chart_time_index As Byte = 1

        Dim labels(2) As String
        Dim labels2(2) As String
        Dim labels3(2) As String
        Dim raw_data(,) As Single
        Dim time_data() As Single
        Dim mag_data() As Single
        Dim event_data_view_array() As DataRow
        Dim total_time As Int64

        ' Reads the total time (event measurement 83), the time samples (raw measurement 12) and
        ' the magnitude samples (raw measurement 14), always from the first matching row.
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = '83'")
        total_time = event_data_view_array(0).Item("data_value")
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id = 12")
        time_data = event_data_view_array(0).Item("raw_data")
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id = 14")
        mag_data = event_data_view_array(0).Item("raw_data")
        ' off_units is taken from the magnitude row, since that is the row set selected at this
        ' point.
        Dim off_units As Integer = event_data_view_array(0).Item("off_units")

        Dim time_scale As Int64, i As Int32, max_index As Int64

        ' raw_data gets columns 0 through time_scale, one more than the number of time samples, so
        ' column 0 can hold an origin point of (0, 0).
        time_scale = UBound(time_data) + 1
        ReDim raw_data(1, time_scale)

        ' Row 1 holds times shifted one column right: time_data {5, 10, 15} gives row 1 = {0, 5,
        ' 10, 15} and time_scale = 3.
        raw_data(1, 0) = 0
        For i = 1 To time_scale
            raw_data(1, i) = time_data(i - 1)
        Next

        ' Row 0 holds magnitudes shifted the same way; mag_data must not hold more samples than
        ' time_data, because the array only has columns up to time_scale.
        max_index = UBound(mag_data) + 1
        raw_data(0, 0) = 0
        For i = 1 To max_index
            raw_data(0, i) = mag_data(i - 1)
        Next

        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 83")
        total_time = event_data_view_array(0).Item("data_value")

        'Graph Voltage
        charting.InitializeChart(chart_voltage)

        ' The same data is drawn three times, and labels(2) selects the view: "Voltage" here,
        ' "Time" and "TimeAndVoltage" below.
        charting.AddGroups(chart_voltage, chart_index, 1, 0)
        labels(0) = "StepVoltage"
        labels(1) = CStr(0)
        labels(2) = "Voltage"
        charting.GraphStepVoltage(chart_voltage, chart_index, raw_data, time_scale, max_index, total_time, off_units, total_time, test_type_id, belmemex_asset_section_name, labels)
        ' Only the voltage view is wanted on this chart, so the Y axis is zoomed to group 0 and
        ' group 1 is hidden.
        charting.chartzoom(chart_voltage.ChartArea.AxisY, chart_voltage.ChartGroups(chart_index), 0)
        chart_voltage.ChartGroups(chart_time_index).Visible = False

        ' Automatic ticks are set on the voltage chart in every case, but on the time and overlay
        ' charts only when total_time is above zero.
        With chart_voltage.ChartArea
            .AxisX.AutoMajor = True
            .AxisX.AutoMinor = True
            .AxisY.AutoMajor = True
            .AxisY.AutoMinor = True
            .AxisY2.AutoMajor = True
            .AxisY2.AutoMinor = True
        End With

        'Graph Time
        charting.InitializeChart(chart_time)


        charting.AddGroups(chart_time, chart_index, 1, 0)
        labels2(0) = "StepVoltage"
        labels2(1) = CStr(0)
        labels2(2) = "Time"
        charting.GraphStepVoltage(chart_time, chart_index, raw_data, time_scale, max_index, total_time, off_units, total_time, test_type_id, belmemex_asset_section_name, labels2)
        ' The time chart scales AxisY2 to group 1 and AxisY to group 0.
        charting.chartzoom(chart_time.ChartArea.AxisY2, chart_time.ChartGroups(chart_time_index), 0)
        charting.chartzoom(chart_time.ChartArea.AxisY, chart_time.ChartGroups(chart_index), 0)
        If total_time > 0 Then
            With chart_time.ChartArea
                .AxisX.AutoMajor = True
                .AxisX.AutoMinor = True
                .AxisY.AutoMajor = True
                .AxisY.AutoMinor = True
                .AxisY2.AutoMajor = True
                .AxisY2.AutoMinor = True
            End With
        End If

        'Graph Overlay
        charting.InitializeChart(chart_overlay)


        charting.AddGroups(chart_overlay, chart_index, 1, 0)
        labels3(0) = "StepVoltage"
        labels3(1) = CStr(0)
        labels3(2) = "TimeAndVoltage"
        charting.GraphStepVoltage(chart_overlay, chart_index, raw_data, time_scale, max_index, total_time, off_units, total_time, test_type_id, belmemex_asset_section_name, labels3)
        charting.SetAxisAnnoFormat(chart_overlay.ChartArea.AxisX)

        ' The overlay's axes are zoomed against the time chart's groups, so the time chart must
        ' already have been graphed above.
        charting.chartzoom(chart_overlay.ChartArea.AxisY2, chart_time.ChartGroups(chart_time_index), 0)
        charting.chartzoom(chart_overlay.ChartArea.AxisY, chart_time.ChartGroups(chart_index), 0)
        ' Y and Y2 are put on different sides of the plot using the compass enum values 0 and 1.
        chart_overlay.ChartArea.AxisY.Compass = CType(0, C1.Win.C1Chart.CompassEnum)
        chart_overlay.ChartArea.AxisY2.Compass = CType(1, C1.Win.C1Chart.CompassEnum)
        chart_overlay.ChartArea.AxisY.Visible = True
        ' Series 0 and the overlay chart are both forced visible, whatever GraphStepVoltage left
        ' set.
        chart_overlay.ChartGroups(0).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        chart_overlay.Visible = True
        labels3(2) = "TimeAndVoltage"
        If total_time > 0 Then
            With chart_overlay.ChartArea
                .AxisX.AutoMajor = True
                .AxisX.AutoMinor = True
                .AxisY.AutoMajor = True
                .AxisY.AutoMinor = True
                .AxisY2.AutoMajor = True
                .AxisY2.AutoMinor = True
            End With
        End If

    End Sub

    Sub GraphBarToBarTest()

    End Sub

    Sub GraphBarToBarHistory(ByRef chart_object As C1.Win.C1Chart.C1Chart, _
                             ByVal test_data_dataset As DataSet, _
                             ByVal test_type_id As Int32, _
                             ByVal belmemex_asset_section_name As String)
        Dim chart_index As Byte = 0
        Dim first_rpm As Int32, max_rpm As Int32
        Dim i As Int32, amp_index As Int32, rpm_val As Int32

        Dim rpm_data() As Single = Nothing
        Dim amp_data() As Single = Nothing
        Dim event_data_view_array() As DataRow

        ' Amplitudes come from raw measurement 107 and RPM values from raw measurement 106, each
        ' taken from the first matching row.
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id = '107'")

        If event_data_view_array.Length > 0 Then
            amp_data = event_data_view_array(0).Item("raw_data")
        End If
        ' The number of amplitude samples drives the plotting loop, so rpm_data must have at least
        ' that many entries.
        amp_index = amp_data.Length

        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("belmemex_mloc_type_id = '106'")

        If event_data_view_array.Length > 0 Then
            rpm_data = event_data_view_array(0).Item("raw_data")
        End If

        charting.GraphBarToBar_InitTest(chart_object, chart_index)

        ' The test range runs from the first RPM entry to the last; assigning the Double to an
        ' Int32 rounds to the nearest integer, with halves going to even (1500.5 becomes 1500).
        first_rpm = CDbl(rpm_data(0))
        max_rpm = CDbl(rpm_data(rpm_data.Length - 1))

        charting.GraphBarToBar_BeginTest(chart_object, chart_index, max_rpm, first_rpm)

        ' Cursors are set up on group chart_index before the X axis is zoomed and any points are
        ' added.
        charting.InitializeCursors(chart_object, chart_index, True, False, chart_index, 1, -1)
        charting.ChartZoom(chart_object.ChartArea.AxisX, chart_object.ChartGroups(chart_index), 0)


        For i = 0 To amp_index - 1
            rpm_val = CDbl(rpm_data(i))
            ' Each point is plotted at the RPM minus one, so an RPM of 1200 lands at X = 1199,
            ' with the amplitude converted to Double by Val.
            charting.GraphBarToBar_AddTestPoint(chart_object, chart_index, rpm_val - 1, Val(amp_data(i)))
        Next

    End Sub

    Sub GraphRICTest()

    End Sub

    Sub GraphRICHistory(ByRef chart_xy_ptop As C1.Win.C1Chart.C1Chart, _
                        ByRef chart_polar_ptop As C1.Win.C1Chart.C1Chart, _
                        ByRef chart_xy_ind_imb As C1.Win.C1Chart.C1Chart, _
                        ByRef chart_polar_ind_imb As C1.Win.C1Chart.C1Chart, _
                        ByVal test_data_dataset As DataSet, _
                        ByVal test_type_id As Int32, _
                        ByVal belmemex_asset_section_name As String)

        Dim chart_index As Byte = 0
        Dim chart_data_series As Byte = 0
        Dim i As Int32
        Dim raw_data(,) As Single
        Dim ptop_temp_data(,) As Single
        Dim event_data_view_array() As DataRow
        Dim line_freq As Single

        Dim total_ptr As Integer

        Dim labels(2) As String
        Dim labels2(2) As String
        Dim labels3(2) As String
        Dim labels4(2) As String

        Dim ric_time_scale As Single

        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 91")
        ' ric_time_scale is the grid step for resampling and the divisor below, so it must not be
        ' zero; line_freq selects which over-range limits apply.
        ric_time_scale = event_data_view_array(0).Item("data_value")
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 32")
        line_freq = event_data_view_array(0).Item("data_value")

        Dim raw_data1() As Single
        Dim raw_data2() As Single
        Dim raw_data3() As Single
        Dim raw_data4() As Single
        Dim freq_array_sample() As Single
        Dim buff_ptr As Int32 = 0
        Dim time_val As Single
        Dim freq_array As Single

        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 46")
        ' Channels are loaded in the order 46, 48, 47, 49 into rows 0 to 3; the first three are
        ' also the values checked against the 12, 13 and 23 limits, and code 191 supplies each
        ' sample's time.
        raw_data1 = event_data_view_array(0).Item("raw_data")
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 48")
        raw_data2 = event_data_view_array(0).Item("raw_data")
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 47")
        raw_data3 = event_data_view_array(0).Item("raw_data")
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 49")
        raw_data4 = event_data_view_array(0).Item("raw_data")
        event_data_view_array = test_data_dataset.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 191")
        freq_array_sample = event_data_view_array(0).Item("raw_data")


        ' The grid runs from 0 to the last sample time divided by the step, rounded up: a last
        ' time of 9.5 with step 2 gives Ceiling(4.75) = 5, so there are grid columns 0 to 5.
        total_ptr = Ceiling(freq_array_sample(freq_array_sample.Length - 1) / ric_time_scale)
        ReDim raw_data(3, total_ptr)
        ' ptop_temp_data is indexed by sample rather than by grid step, keeping every consumed
        ' sample for the statistics.
        ReDim ptop_temp_data(3, freq_array_sample.Length - 1)

        Dim outstd_mean, outstd_dev As Double

        ' Needs the pdo field; each of the six queries below takes only the first matching limit
        ' row, with "U" for the upper boundary and "L" for the lower.
        Dim overrange_data_set As DataSet = pdo.getMlocOverRangeList()

        event_data_view_array = overrange_data_set.Tables("overrange_list").Select(GetRicGraphingOverrangeQuery(38, line_freq, "U"))

        Dim IND12OVR_exists_bool As Boolean
        Dim IND12OVR_val As Single
        Dim IND12LIM_val As Single

        If event_data_view_array.Length > 0 Then
            IND12OVR_exists_bool = True
            IND12OVR_val = event_data_view_array(0).Item("ovr_value")
            IND12LIM_val = event_data_view_array(0).Item("plot_value")
        Else
            IND12OVR_exists_bool = False
        End If

        event_data_view_array = overrange_data_set.Tables("overrange_list").Select(GetRicGraphingOverrangeQuery(38, line_freq, "L"))

        Dim IND12UNR_exists_bool As Boolean
        Dim IND12UNR_val As Single
        Dim IND12UNRLIM_val As Single

        If event_data_view_array.Length > 0 Then
            IND12UNR_exists_bool = True
            IND12UNR_val = event_data_view_array(0).Item("ovr_value")
            IND12UNRLIM_val = event_data_view_array(0).Item("plot_value")
        Else
            IND12UNR_exists_bool = False
        End If

        Dim IND13OVR_exists_bool As Boolean
        Dim IND13OVR_val As Single
        Dim IND13LIM_val As Single

        event_data_view_array = overrange_data_set.Tables("overrange_list").Select(GetRicGraphingOverrangeQuery(119, line_freq, "U"))

        If event_data_view_array.Length > 0 Then
            IND13OVR_exists_bool = True
            IND13OVR_val = event_data_view_array(0).Item("ovr_value")
            IND13LIM_val = event_data_view_array(0).Item("plot_value")
        Else
            IND13OVR_exists_bool = False
        End If

        event_data_view_array = overrange_data_set.Tables("overrange_list").Select(GetRicGraphingOverrangeQuery(119, line_freq, "L"))

        Dim IND13UNR_exists_bool As Boolean
        Dim IND13UNR_val As Single
        Dim IND13UNRLIM_val As Single

        If event_data_view_array.Length > 0 Then
            IND13UNR_exists_bool = True
            IND13UNR_val = event_data_view_array(0).Item("ovr_value")
            IND13UNRLIM_val = event_data_view_array(0).Item("plot_value")
        Else
            IND13UNR_exists_bool = False
        End If

        Dim IND23OVR_exists_bool As Boolean
        Dim IND23OVR_val As Single
        Dim IND23LIM_val As Single

        event_data_view_array = overrange_data_set.Tables("overrange_list").Select(GetRicGraphingOverrangeQuery(120, line_freq, "U"))

        If event_data_view_array.Length > 0 Then
            IND23OVR_exists_bool = True
            IND23OVR_val = event_data_view_array(0).Item("ovr_value")
            IND23LIM_val = event_data_view_array(0).Item("plot_value")
        Else
            IND23OVR_exists_bool = False
        End If

        event_data_view_array = overrange_data_set.Tables("overrange_list").Select(GetRicGraphingOverrangeQuery(120, line_freq, "L"))

        Dim IND23UNR_exists_bool As Boolean
        Dim IND23UNR_val As Single
        Dim IND23UNRLIM_val As Single

        If event_data_view_array.Length > 0 Then
            IND23UNR_exists_bool = True
            IND23UNR_val = event_data_view_array(0).Item("ovr_value")
            IND23UNRLIM_val = event_data_view_array(0).Item("plot_value")
        Else
            IND23UNR_exists_bool = False
        End If

        ' This walks a regular time grid of total_ptr + 1 steps and consumes the next stored
        ' sample at the grid step nearest to its time, or at the first step after that.
        For i = 0 To total_ptr
            time_val = i * ric_time_scale
            ' freq_array keeps the time of the next unconsumed sample, and holds the last value
            ' once every sample is used.
            If buff_ptr < freq_array_sample.Length Then freq_array = freq_array_sample(buff_ptr)
            ' With step 2, a sample at time 5 gives Round(2.5) = 2 under round-half-to-even and is
            ' taken at step 2, while one at time 7 gives Round(3.5) = 4; only one sample is taken
            ' per step, so later ones slide to following steps.
            If buff_ptr < freq_array_sample.Length AndAlso Round(freq_array / ric_time_scale) <= i Then
                ' A sample is out of range when any of its first three channels reaches the upper
                ' limit for that channel, counting only limits that were found.
                Dim outOfRange As Boolean = DoesRowContainOutOfRange(raw_data1(buff_ptr), raw_data2(buff_ptr), raw_data3(buff_ptr), _
                                                                         IND12OVR_exists_bool, IND12OVR_val, _
                                                                         IND13OVR_exists_bool, IND13OVR_val, _
                                                                         IND23OVR_exists_bool, IND23OVR_val)
                ' An out-of-range sample blanks all four rows with -1 in both arrays, including
                ' row 3, which is not checked.
                If outOfRange Then
                    raw_data(0, i) = -1
                    raw_data(1, i) = -1
                    raw_data(2, i) = -1
                    raw_data(3, i) = -1
                    ptop_temp_data(0, buff_ptr) = -1
                    ptop_temp_data(1, buff_ptr) = -1
                    ptop_temp_data(2, buff_ptr) = -1
                    ptop_temp_data(3, buff_ptr) = -1
                Else
                    raw_data(0, i) = raw_data1(buff_ptr)
                    raw_data(1, i) = raw_data2(buff_ptr)
                    raw_data(2, i) = raw_data3(buff_ptr)
                    raw_data(3, i) = raw_data4(buff_ptr)

                    ptop_temp_data(0, buff_ptr) = raw_data1(buff_ptr)
                    ptop_temp_data(1, buff_ptr) = raw_data2(buff_ptr)
                    ptop_temp_data(2, buff_ptr) = raw_data3(buff_ptr)
                    ptop_temp_data(3, buff_ptr) = raw_data4(buff_ptr)
                End If

                buff_ptr = buff_ptr + 1
            Else
                ' Grid steps without a sample get -1 in every row, while ptop_temp_data is left
                ' unchanged.
                raw_data(0, i) = -1
                raw_data(1, i) = -1
                raw_data(2, i) = -1
                raw_data(3, i) = -1
            End If
        Next

        ' Mean and standard deviation are computed from the per-sample array and passed into all
        ' four GraphRIC calls.
        ClsCalc.CalcRICStdDev(ptop_temp_data, outstd_mean, outstd_dev, 3, 0, 0)

        labels(0) = "RIC"
        labels(1) = CStr(0)
        labels(2) = "PhtoPh"
        'Ptop XY
        charting.GraphRIC(chart_xy_ptop, chart_index, raw_data, test_type_id, belmemex_asset_section_name, ric_time_scale, outstd_mean, outstd_dev, labels)
        charting.ChangeDisplayType(chart_xy_ptop, chart_data_series, labels, "PhToPh")

        labels2(0) = "RIC"
        labels2(1) = CStr(0)
        labels2(2) = "IndImb"
        'Ptop Polar
        charting.GraphRIC(chart_polar_ptop, chart_index, raw_data, test_type_id, belmemex_asset_section_name, ric_time_scale, outstd_mean, outstd_dev, labels2)
        charting.ChangeChartType(chart_polar_ptop, chart_index, labels2, C1.Win.C1Chart.Chart2DTypeEnum.Polar)
        charting.ChangeDisplayType(chart_polar_ptop, chart_data_series, labels2, "PhToPh")

        labels3(0) = "RIC"
        labels3(1) = CStr(0)
        labels3(2) = "PhtoPh"
        'Ind Imb XY
        charting.GraphRIC(chart_xy_ind_imb, chart_index, raw_data, test_type_id, belmemex_asset_section_name, ric_time_scale, outstd_mean, outstd_dev, labels3)
        ' Automatic major ticks are set before the display change on both induction-imbalance
        ' charts.
        chart_xy_ind_imb.ChartArea.AxisY.AutoMajor = True
        chart_xy_ind_imb.ChartArea.AxisX.AutoMajor = True
        charting.ChangeDisplayType(chart_xy_ind_imb, chart_data_series, labels3, "IndImb")
        charting.SetAxisAnnoFormat(chart_xy_ind_imb.ChartArea.AxisY2)


        labels4(0) = "RIC"
        labels4(1) = CStr(0)
        labels4(2) = "PhtoPh"
        'Ind Imb Polar
        charting.GraphRIC(chart_polar_ind_imb, chart_index, raw_data, test_type_id, belmemex_asset_section_name, ric_time_scale, outstd_mean, outstd_dev, labels4)
        charting.ChangeChartType(chart_polar_ind_imb, chart_index, labels4, C1.Win.C1Chart.Chart2DTypeEnum.Polar)
        chart_polar_ind_imb.ChartArea.AxisY.AutoMajor = True
        chart_polar_ind_imb.ChartArea.AxisX.AutoMajor = True
        charting.ChangeDisplayType(chart_polar_ind_imb, chart_data_series, labels4, "IndImb")
    End Sub

    ''' <summary>
    ''' Builds a DataTable.Select filter; for example (38, 60, "U") with current tester id T gives
    ''' "belmemex_tech_class_id = '1' And belmemex_tech_type_id = 'T' And belmemex_mloc_type_id =
    ''' '38' And ref_value = '60' And boundary = 'U'".
    ''' </summary>
    Private Function GetRicGraphingOverrangeQuery(ByVal belmemex_mloc_type_id As Integer, _
                                                  ByVal frequency_val As Single, _
                                                  ByVal boundary_val As String) As String
        'belmemex_tech_class_id is fixed at 1
        Dim left_string As String = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}'", GetBelmemexTechTypeId.CurrentTester())
        ' The frequency is written with String.Format under the current culture, so it must match
        ' how ref_value is stored in the over-range table.
        Dim right_string As String = String.Format(" And belmemex_mloc_type_id = '{0}' And ref_value = '{1}' And boundary = '{2}'", belmemex_mloc_type_id, frequency_val, boundary_val)
        Return left_string & right_string
    End Function

    ''' <summary>
    ''' Returns True when at least one of the three channels is at or above its limit; equality
    ''' counts, so a value of 5 against a limit of 5 is out of range, and a channel without a limit
    ''' never triggers.
    ''' </summary>
    Private Function DoesRowContainOutOfRange(ByVal temp_raw_ind_12 As Single, ByVal temp_raw_ind_13 As Single, ByVal temp_raw_ind_23 As Single, _
                      ByVal over_exists_ind12 As Boolean, ByVal over_range_val_ind12 As Single, _
                      ByVal over_exists_ind13 As Boolean, ByVal over_range_val_ind13 As Single, _
                      ByVal over_exists_ind23 As Boolean, ByVal over_range_val_ind23 As Single) As Boolean

        Dim out_of_range_found As Boolean = False
        If over_exists_ind12 = True Then
            If temp_raw_ind_12 >= over_range_val_ind12 Then
                out_of_range_found = True
            End If
        End If

        If over_exists_ind13 = True Then
            If temp_raw_ind_13 >= over_range_val_ind13 Then
                out_of_range_found = True
            End If
        End If


        If over_exists_ind23 = True Then
            If temp_raw_ind_23 >= over_range_val_ind23 Then
                out_of_range_found = True
            End If
        End If


        Return out_of_range_found

    End Function

    ''' <summary>
    ''' Puts the chart's cursor line (line, or the series labelled "VerticleLine" of the first chart
    ''' group, made when missing) upright at x across the Y axis.
    ''' </summary>
    Friend Shared Sub MoveVerticalLine(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal x As Double, Optional ByVal line As C1.Win.C1Chart.ChartDataSeries = Nothing)
        ' A missing chart or a chart with no groups makes this a no-op.
        If chart Is Nothing OrElse chart.ChartGroups.Count = 0 Then Exit Sub
        If line Is Nothing Then
            Dim series As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(0).ChartData.SeriesList
            For i As Integer = 0 To series.Count - 1
                ' The loop does not stop at the first match, so the last series with that label is
                ' the one moved.
                If series(i).Label = "VerticleLine" Then line = series(i)
            Next
            If line Is Nothing Then
                ' A new red series is added to group 0 when no such label exists, so later calls
                ' reuse it instead of adding more.
                line = series.AddNewSeries()
                line.Label = "VerticleLine"
                line.LineStyle.Color = Drawing.Color.Red
            End If
        End If
        ' Two points at the same X make a vertical segment from the Y axis minimum to its maximum
        ' as they are at call time, so the line must be moved again after the Y range changes.
        line.X.CopyDataIn(New Double() {x, x})
        line.Y.CopyDataIn(New Double() {chart.ChartArea.AxisY.Min, chart.ChartArea.AxisY.Max})
    End Sub

    ''' <summary>Prints the chart's picture on one page under title, or shows it in a print preview first.</summary>
    Friend Shared Sub PrintChart(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal title As String, ByVal preview As Boolean)
        If chart Is Nothing Then Exit Sub
        ' The picture is taken once, now, so changes to the chart after this call do not appear on
        ' the printed page.
        Dim image As Drawing.Image = chart.GetImage()
        Dim document As New Drawing.Printing.PrintDocument
        document.DocumentName = title
        AddHandler document.PrintPage, Sub(sender As Object, e As Drawing.Printing.PrintPageEventArgs)
                                           Dim area As Drawing.Rectangle = e.MarginBounds
                                           e.Graphics.DrawString(title, New Drawing.Font("Arial", 12), Drawing.Brushes.Black, area.Left, area.Top)
                                           ' The image is scaled to fit the margins, keeping its
                                           ' aspect ratio, below a 30-unit title band: margins of
                                           ' 700 by 1000 with a 1400 by 800 image give Min(0.5,
                                           ' 970/800) = 0.5, drawn at 700 by 400.
                                           Dim scale As Double = Math.Min(area.Width / image.Width, (area.Height - 30) / image.Height)
                                           e.Graphics.DrawImage(image, area.Left, area.Top + 30, CInt(image.Width * scale), CInt(image.Height * scale))
                                       End Sub
        If preview Then
            ' The preview dialog shows the same PrintDocument, so printing from the preview uses
            ' the same page handler.
            Using dialog As New PrintPreviewDialog
                dialog.Document = document
                dialog.ShowDialog()
            End Using
        Else
            ' HasMorePages is never set, so the output is always a single page.
            document.Print()
        End If
    End Sub

    ''' <summary>Adds count points after the last one of each series of the chart group: X one step further each, Y empty (0).</summary>
    Friend Shared Sub AddEmptyPoints(ByVal chart As C1.Win.C1Chart.C1Chart, ByVal group As Integer, ByVal count As Integer, ByVal x_step As Double)
        ' A missing chart, a count of zero or less, or a group index beyond the chart's groups
        ' leaves the chart unchanged.
        If chart Is Nothing OrElse count <= 0 OrElse chart.ChartGroups.Count <= group Then Exit Sub
        Dim series As C1.Win.C1Chart.ChartDataSeriesCollection = chart.ChartGroups(group).ChartData.SeriesList
        For i As Integer = 0 To series.Count - 1
            Dim s As C1.Win.C1Chart.ChartDataSeries = series(i)
            Dim n As Integer = s.X.Length
            Dim xs(n + count - 1) As Double
            Dim ys(n + count - 1) As Double
            ' Existing points are copied first, since CopyDataIn replaces each series' whole X and
            ' Y arrays.
            For j As Integer = 0 To n - 1
                xs(j) = CDbl(s.X(j))
                ys(j) = CDbl(s.Y(j))
            Next
            For j As Integer = n To n + count - 1
                ' Each new X is the previous X plus x_step: X values {0, 1, 2} with count 2 and
                ' step 0.5 become {0, 1, 2, 2.5, 3}, while an empty series starts at 0, and new Y
                ' values stay at 0.
                xs(j) = If(j > 0, xs(j - 1) + x_step, 0)
            Next
            s.X.CopyDataIn(xs)
            s.Y.CopyDataIn(ys)
        Next
    End Sub

End Class
End Namespace
