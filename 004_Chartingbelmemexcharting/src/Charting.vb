' Builds and formats C1Chart line graphs for RIC, step-voltage and PIDA test data, and draws named
' alarm-zone boxes on a chart. The step-voltage and PIDA tests each have an InitTest method that
' prepares the chart. A BeginTest method then seeds a series with -1 values, which the group's
' Hole setting turns into gaps. AddTestPoint methods fill in readings and rescale the Y axis. The
' GraphRIC, GraphStepVoltage and GraphPIDA methods instead plot a finished data set in one call.
' Most methods work on a caller-supplied primary group plus a second group from getchGroup_Sec.
' GraphRIC and GraphStepVoltage also write identifying text into the caller's graph_info array.
Imports System.io
Imports System.Math
Imports System.Drawing
Imports C1.Win.C1Chart
Imports System.Reflection.Assembly
Imports belmemex.util

Partial Public Class Charting

    ' ---------- Class Variables --------------------------------
    Public Shared assemblyLocation As String
    Dim _ui As Object
    Dim _pdo As Object
    Dim _report As Object
    Public sliderPosition As Double
    '-----------------------------------------------------------------'


    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            _report = value
        End Set
    End Property

#Region "General API"

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            ' assemblyLocation is Shared, so this setter changes the value seen by every Charting
            ' instance, not only this one.
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    Public Sub setUiRef(ByRef UI_obj As Object)
        _ui = UI_obj
    End Sub

    Public Function methodInterface(ByVal name As String, Optional ByRef o As Object = Nothing) As Object
        Return Nothing
    End Function

#End Region


#Region "New Chart Methods"


#Region "Graph Specific Functions"

#Region "Redefined Control Functions"

    ''' <summary>
    ''' Creates or updates a named alarm zone on the plot area. A second call with the same
    ''' zone_name reuses that zone and overwrites its extents and colour instead of adding a
    ''' duplicate.
    ''' </summary>
    Public Sub DrawAlarmAreaBox(ByRef c1_chart As C1Chart, ByVal zone_name As String, _
                                ByVal base_color As Color, ByVal upper_extent As Double, ByVal lower_extent As Double, _
                                ByVal far_extent As Double, ByVal near_extent As Double, _
                                Optional ByRef axis_to_use As C1.Win.C1Chart.Axis = Nothing)

        ' ----------- Initialize Varibles -----------------------------------
        If axis_to_use Is Nothing Then axis_to_use = c1_chart.ChartArea.AxisY
        Dim AlarmZones As AlarmZonesCollection = c1_chart.ChartArea.PlotArea.AlarmZones
        Dim AlarmZone As AlarmZone = Nothing

        ' ---------- Create Alarm Zone, if it doesn't exist --------------------
        If AlarmZones.Item(zone_name) Is Nothing Then AlarmZone = AlarmZones.AddNewZone() Else AlarmZone = AlarmZones.Item(zone_name)
        ' Name is assigned even for a reused zone; for a newly added zone this is what lets a
        ' later call find it by zone_name.
        AlarmZone.Name = zone_name
        ' Alpha 100 of 255 makes the zone roughly 39% opaque, replacing whatever alpha base_color
        ' carried, so plotted lines stay visible through it.
        AlarmZone.BackColor = Color.FromArgb(100, base_color)
        AlarmZone.NearExtent = near_extent
        AlarmZone.FarExtent = far_extent
        AlarmZone.UpperExtent = upper_extent
        AlarmZone.LowerExtent = lower_extent
        AlarmZone.Visible = True

    End Sub

#End Region

  
    ''' <summary>
    ''' Plots a complete RIC data set in four steps: reshape raw_data, pass it to GraphMCEData, add
    ''' a flat band at mean plus and minus one standard deviation, then style the series and pad the
    ''' Y axis. Exceptions go to DisplayError and are not rethrown, so the caller gets no failure
    ''' signal beyond that.
    ''' </summary>
    Public Sub GraphRIC(ByVal c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal raw_data As Object, _
                        ByVal test_type As Integer, ByVal cection_name As String, ByVal increment As Single, _
                        ByVal mean_figure As Double, ByVal standard_deviation As Double, _
                        ByVal graph_info() As String)
        Try
            ' graph_info is written in place at indexes 0 to 2, so the caller's array needs at
            ' least three entries. Index 1 receives the string "0" through implicit conversion.
            graph_info(0) = "RIC"
            graph_info(1) = 0
            graph_info(2) = "PhToPh"

            Dim tl As Byte = getchGroup_Sec(ch_group_prm)
            Dim start As Double
            Dim i As Integer
            Dim stop_time As Double

            Dim ricdata(2, 3, 0) As Single
            ' raw_data is late-bound and read as a 2-D array with at least four rows (indexes 0 to
            ' 3). Its second dimension sets the point count; for example, UBound 99 gives 100
            ' points.
            Dim length As Long = UBound(raw_data, 2)
            ' ReDim replaces the shape declared above. The layout is [set, series, point]: set 0
            ' gets three series filled, set 1 only its series 0, and the rest stay 0.
            ReDim ricdata(1, 2, length)
            For i = 0 To length
                ricdata(0, 0, i) = raw_data(0, i)
                ' Rows 1 and 2 are swapped here: raw row 1 goes to series slot 2 and raw row 2 to
                ' slot 1.
                ricdata(0, 2, i) = raw_data(1, i)
                ricdata(0, 1, i) = raw_data(2, i)
                ricdata(1, 0, i) = raw_data(3, i)
            Next
            ' start takes the increment and stop_time is zero. They reach GraphMCEData as its
            ' fourth and fifth arguments in the order stop_time, start.
            start = increment
            stop_time = 0
            InitializeChart(c1_chart, "")
            ' AddGroups runs here with 3, 1 and again after GraphMCEData with 5, 1. The primary
            ' group therefore holds the five series (0 to 4) styled below.
            AddGroups(c1_chart, ch_group_prm, 3, 1)


            SetGraphType(c1_chart, "Line", 1)

            GraphMCEData(c1_chart, ch_group_prm, ricdata, stop_time, start, test_type)
            'GROUP-4
            AddGroups(c1_chart, ch_group_prm, 5, 1)
            ' With Hole set to -1, any Y value equal to -1 in this group is treated by C1Chart as
            ' missing and not drawn.
            c1_chart.ChartGroups.Item(ch_group_prm).ChartData.Hole = -1

            'Start of mean line changes
            Dim Chart As C1.Win.C1Chart.ChartData
            Chart = c1_chart.ChartGroups.Item(ch_group_prm).ChartData
            ' The band spans the group's X range rounded to whole units by CInt. If that range
            ' comes out as zero or less, no band is built and series 3 and 4 keep whatever data
            ' they already had.
            Dim HorizantalLineLength As Integer = CInt(Chart.MaxX - Chart.MinX)
            If HorizantalLineLength > 0 Then
                Dim xAxisData(HorizantalLineLength) As Single
                Dim ysindAxisDataFirst(HorizantalLineLength) As Single
                Dim ysindAxisDataSecond(HorizantalLineLength) As Single
                Dim x As Integer
                ' The arrays are indexed directly by the X value, so slot x holds the point at
                ' coordinate x. For example, MinX 0, MaxX 50, mean 10 and sd 2 give 51 points,
                ' with the lower line at 8 and the upper line at 12.
                For x = CInt(Chart.MinX) To CInt(Chart.MaxX)
                    xAxisData(x) = x
                    ysindAxisDataFirst(x) = mean_figure - standard_deviation
                    ysindAxisDataSecond(x) = mean_figure + standard_deviation
                Next
                Chart.SeriesList(3).X.CopyDataIn(xAxisData)
                Chart.SeriesList(3).Y.CopyDataIn(ysindAxisDataFirst)
                Chart.SeriesList(4).X.CopyDataIn(xAxisData)
                Chart.SeriesList(4).Y.CopyDataIn(ysindAxisDataSecond)
            End If
            'End of mean line changes


            SetAnnotation(c1_chart, graph_info(0), ch_group_prm)


            ' Do the extra formating and series maniuplation for the Graph
            With c1_chart

                'BEGIN GROUPS 0-X
                Dim a_grp_coll1 As C1.Win.C1Chart.ChartDataSeriesCollection
                Dim a_grp_coll2 As C1.Win.C1Chart.ChartDataSeriesCollection
                Dim a_grpData As C1.Win.C1Chart.ChartData
                Dim data_val As Single

                ' a_grp_coll1 is the primary group's series list and a_grp_coll2 is the list of
                ' the group from getchGroup_Sec. They must already hold five series and one series
                ' respectively for the indexes used below.
                a_grp_coll1 = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList
                a_grp_coll2 = c1_chart.ChartGroups.Item(tl).ChartData.SeriesList


                a_grp_coll1(0).LineStyle.Color = Color.Red
                a_grp_coll1(2).LineStyle.Color = Color.DarkBlue
                a_grp_coll1(1).LineStyle.Color = Color.Green
                a_grp_coll1(3).LineStyle.Color = Color.Black
                a_grp_coll1(4).LineStyle.Color = Color.Black
                a_grp_coll2(0).LineStyle.Color = Color.Blue


                ' set up for display
                a_grp_coll1(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                a_grp_coll1(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                a_grp_coll1(2).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show


                ' The two band series and the second group's series 0 start as Exclude.
                ' ShowRicIndmbalance and ShowRicPhToPh toggle these same display states between
                ' the two views.
                a_grp_coll1(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
                a_grp_coll1(4).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
                a_grp_coll2(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude

                ' Set up the Legend Entry info
                a_grp_coll1(0).Label = MultiLang.Translate("Ind 1 - 2")
                a_grp_coll1(2).Label = MultiLang.Translate("Ind 3 - 1")
                a_grp_coll1(1).Label = MultiLang.Translate("Ind 2 - 3")
                a_grp_coll1(3).Label = MultiLang.Translate("Standard Deviation")
                ' Series 4 gets no legend entry, so the two band lines share the single "Standard
                ' Deviation" label on series 3.
                a_grp_coll1(4).LegendEntry = False

                a_grp_coll2(0).Label = MultiLang.Translate("Inductive Imbalance")
                Dim tmp_line_ptrn As C1.Win.C1Chart.LinePatternEnum = C1.Win.C1Chart.LinePatternEnum.Solid
                a_grp_coll1(0).LineStyle.Pattern = tmp_line_ptrn
                a_grp_coll1(1).LineStyle.Pattern = tmp_line_ptrn
                a_grp_coll1(2).LineStyle.Pattern = tmp_line_ptrn
                a_grp_coll1(3).LineStyle.Pattern = tmp_line_ptrn
                a_grp_coll1(4).LineStyle.Pattern = tmp_line_ptrn
                a_grp_coll2(0).LineStyle.Pattern = tmp_line_ptrn

                Dim tmp_sym_shape As C1.Win.C1Chart.SymbolShapeEnum = C1.Win.C1Chart.SymbolShapeEnum.None
                a_grp_coll1(0).SymbolStyle.Shape = tmp_sym_shape
                a_grp_coll1(1).SymbolStyle.Shape = tmp_sym_shape
                a_grp_coll1(2).SymbolStyle.Shape = tmp_sym_shape
                a_grp_coll1(3).SymbolStyle.Shape = tmp_sym_shape
                a_grp_coll1(4).SymbolStyle.Shape = tmp_sym_shape
                a_grp_coll2(0).SymbolStyle.Shape = tmp_sym_shape


                ' END GROUPS 0-X

                Dim plot_area As C1.Win.C1Chart.Area

                With c1_chart
                    plot_area = .ChartArea
                End With

                'BEGIN GROUPS (0 - X)
                a_grpData = c1_chart.ChartGroups.Item(ch_group_prm).ChartData

                ' Padding is 40% of the data's Y span on each side. For example, MinY 10 and MaxY
                ' 60 give a span of 50, padding 20, and an axis from -10 to 80. If either bound is
                ' NaN the product is NaN and the axis is left as it was.
                data_val = (a_grpData.MaxY - a_grpData.MinY) * 0.4

                If Not Single.IsNaN(data_val) Then
                    'Use the "Delta" change to cover the complete range of data.
                    'Instead of just using raw maximum and minimum.
                    If a_grpData.MaxY < plot_area.AxisY.Max Then
                        ' Both branches assign the same bounds and differ only in order. When the
                        ' new top is at or above the current axis max, Max is raised first. Either
                        ' way, Min is never set above the Max it currently holds.
                        plot_area.AxisY.Min = a_grpData.MinY - data_val
                        plot_area.AxisY.Max = a_grpData.MaxY + data_val
                    Else
                        plot_area.AxisY.Max = a_grpData.MaxY + data_val
                        plot_area.AxisY.Min = a_grpData.MinY - data_val
                    End If
                End If

                c1_chart.Legend.Visible = False
            End With
        Catch ex As Exception
            DisplayError(ex, "Error in charting.GraphRIC")
        End Try
    End Sub

    ''' <summary>
    ''' Switches the RIC chart to its imbalance view. It shows series 0 of the group from
    ''' getchGroup_Sec, hides the primary group's series 0 and excludes its series 1 to 4. The
    ''' visible Y axis moves from AxisY to AxisY2. graph_info is not read.
    ''' </summary>
    Private Sub ShowRicIndmbalance(ByVal c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal graph_info() As String)
        Dim tl As Byte = getchGroup_Sec(ch_group_prm)
        Dim a_grp2_coll As C1.Win.C1Chart.ChartDataSeriesCollection
        Dim a_grp1_coll As C1.Win.C1Chart.ChartDataSeriesCollection
        a_grp2_coll = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList
        a_grp1_coll = c1_chart.ChartGroups.Item(tl).ChartData.SeriesList
        a_grp1_coll(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        ' Hide keeps series 0 out of sight, while Exclude removes series 1 to 4 from the chart
        ' altogether. In C1Chart a hidden series still counts toward axis scaling; an excluded one
        ' does not.
        a_grp2_coll(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide

        a_grp2_coll(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
        a_grp2_coll(2).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
        a_grp2_coll(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
        a_grp2_coll(4).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude


        a_grp2_coll(0).LegendEntry = False
        a_grp1_coll(0).LegendEntry = False
        c1_chart.ChartArea.AxisY.Visible = False
        c1_chart.ChartArea.AxisY2.Visible = True
    End Sub

    ''' <summary>
    ''' Reverse of the imbalance view: shows the primary group's series 0 to 2, excludes the other
    ''' group's series 0 and the band series 3 and 4, and restores AxisY in place of AxisY2. Always
    ''' returns True.
    ''' </summary>
    Private Function ShowRicPhToPh(ByRef c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal graph_info() As String) As Boolean
        ' The other group is chosen directly between 0 and 1 rather than through getchGroup_Sec:
        ' ch_group_prm 1 gives 0, and any other value (0, 2, ...) gives 1.
        Dim tl As Byte = 1
        If ch_group_prm = 1 Then tl = 0
        Dim a_grp2_coll As C1.Win.C1Chart.ChartDataSeriesCollection

        Dim a_grp1_coll As C1.Win.C1Chart.ChartDataSeriesCollection

        a_grp2_coll = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList
        a_grp1_coll = c1_chart.ChartGroups.Item(tl).ChartData.SeriesList

        a_grp1_coll(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
        a_grp2_coll(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show

        a_grp2_coll(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        a_grp2_coll(2).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        a_grp2_coll(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
        a_grp2_coll(4).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude


        a_grp1_coll(0).LegendEntry = False
        a_grp2_coll(0).LegendEntry = False
        c1_chart.ChartArea.AxisY.Visible = True
        c1_chart.ChartArea.AxisY2.Visible = False
        Return True
    End Function

    ''' <summary>
    ''' Configures series 0 of ch_group_prm, the same series that GraphStepVoltageBeginTest seeds
    ''' and GraphStepVoltageAddTestPoint writes into.
    ''' </summary>
    Public Function GraphStepVoltageInitTest(ByRef c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal graph_name As String) As Boolean

        InitializeChart(c1_chart, "")
        SetGraphType(c1_chart, "Line", 1)
        AddGroups(c1_chart, ch_group_prm, 1, 0)
        Dim a_series As ChartDataSeries
        a_series = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0)

        SetAnnotation(c1_chart, graph_name, ch_group_prm)

        c1_chart.ChartArea.Axes(1).AutoMajor = True
        c1_chart.ChartArea.Axes(1).AnnotationRotation = 0
        c1_chart.ChartArea.Axes(1).AutoMinor = True

        a_series.Display = SeriesDisplayEnum.Show
        a_series.LineStyle.Pattern = LinePatternEnum.Solid
        a_series.SymbolStyle.Shape = SymbolShapeEnum.None
        a_series.Label = ""

        ' Only the exact string "StepVoltageTest" selects the red Voltage style; any other
        ' graph_name gets the blue Time style.
        If graph_name = "StepVoltageTest" Then
            a_series.LineStyle.Color = Color.Red
            a_series.Label = MultiLang.Translate("Voltage")
        Else
            a_series.LineStyle.Color = Color.Blue
            a_series.Label = MultiLang.Translate("Time")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Seeds series 0 with one point per x_step from x_start to test_length. Every point is -1
    ''' except the first, which is 0. With Hole = -1, only the first point is drawn until
    ''' GraphStepVoltageAddTestPoint overwrites the other slots.
    ''' </summary>
    Public Function GraphStepVoltageBeginTest(ByRef c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal graph_name As String, ByVal test_length As Integer, ByVal x_step As Integer, Optional ByVal x_start As Long = 0) As Boolean
        Dim x As Long
        Dim x_max As Integer
        Dim ch_group_tl As Byte
        ch_group_tl = getchGroup_Sec(ch_group_prm)

        c1_chart.ChartGroups.Item(ch_group_prm).ChartData.Hole = -1

        ' Uses floating division followed by CInt, which rounds halves to even. test_length 100,
        ' x_start 0, x_step 10 give x_max 10 and 11 points at 0, 10, ..., 100. test_length 95
        ' gives 9.5, which rounds to 10, so the last point lands at 100. An x_step of 0 makes the
        ' quotient infinite or NaN, and CInt throws OverflowException.
        x_max = CInt((test_length - x_start) / x_step)
        Dim x_array(x_max) As Integer
        Dim y_array(x_max) As Double
        Dim a_series As ChartDataSeries
        Dim x_axis As Axis
        Dim y_axis As Axis

        'For first group only
        For x = 0 To x_max
            x_array(x) = x_start + (x * CInt(x_step))
            y_array(x) = -1
        Next

        ' The first point holds 0 rather than the hole value, so the series has one drawn point at
        ' the start.
        y_array(0) = 0

        a_series = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0)

        a_series.X.CopyDataIn(x_array)
        a_series.Y.CopyDataIn(y_array)

        'initialize the axes
        x_axis = c1_chart.ChartArea.AxisX
        y_axis = c1_chart.ChartArea.AxisY

        'set the max for the X axis
        If (x_start > x_axis.Max) Then
            ' When x_start lies beyond the current axis max, Max is raised first, so Min is never
            ' assigned above Max; otherwise Min is set first.
            x_axis.Max = test_length
            x_axis.Min = x_start
        Else
            x_axis.Min = x_start
            x_axis.Max = test_length
        End If

        y_axis.Min = 0
        ' The Y range starts at 0 to 0.0005; GraphStepVoltageAddTestPoint resets the max as
        ' readings arrive.
        y_axis.Max = 0.0005

        SetAxisAnnoFormat(x_axis)
        SetAxisAnnoFormat(y_axis)
        ' Only a non-zero start fixes the major tick spacing to x_step; a start of 0 leaves the
        ' spacing as it was.
        If x_start > 0 Then x_axis.UnitMajor = CDbl(x_step)

        Return True
    End Function

    ''' <summary>
    ''' Overwrites the placeholder at index test_point, which must lie within 0 to x_max as set by
    ''' GraphStepVoltageBeginTest. It then sets the Y max 5% above the series maximum; for example,
    ''' MaxY 0.002 gives 0.0021. The Y min is left unchanged.
    ''' </summary>
    Public Function GraphStepVoltageAddTestPoint(ByRef c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal test_point As Integer, ByVal test_value As Double) As Boolean

        c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0).Y.Item(test_point) = test_value
        c1_chart.ChartArea.AxisY.Max = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0).MaxY * 1.05

        SetAxisAnnoFormat(c1_chart.ChartArea.AxisY)

        Return True

    End Function

    ''' <summary>
    ''' Plots a finished step-voltage run in one call. Group 0 holds current against a generated
    ''' voltage ladder and group 1 holds current against a generated time ladder. The chart is
    ''' inverted, and graph_info(2) chooses which X range and Y axis are shown.
    ''' </summary>
    Public Function GraphStepVoltage(ByRef c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal raw_data As Object, ByVal time_max_count As Long, _
                                    ByVal Volt_max_count As Long, ByVal volt_Increments As Long, ByVal starting_volt As Long, ByVal step_voltage As Long, _
                                    ByVal test_type As Integer, ByVal section_name As String, ByVal graph_info() As String) As Boolean
        Dim ch_group_tl As Byte = getchGroup_Sec(ch_group_prm)

        graph_info(0) = "StepVoltage"
        graph_info(1) = 0

        Dim Current_time_increment As Integer = 5
        Dim Time_start As Integer = 5
        Dim x As Long
        ' Bounds are count - 1, so a count of 0 gives empty arrays and the fill loops do not run.
        Dim Current_voltage(Volt_max_count - 1) As Single
        Dim volts(Volt_max_count - 1) As Single
        Dim Current_time(time_max_count - 1) As Single
        Dim Time(time_max_count - 1) As Single

        For x = 0 To Volt_max_count - 1
            ' Column 0 of raw_data is skipped; readings start at column 1, with row 0 feeding the
            ' voltage run and row 1 the time run.
            Current_voltage(x) = raw_data(0, x + 1)
            ' For example, starting_volt 100 and step_voltage 50 give 100, 150, 200, ...
            volts(x) = starting_volt + (x * step_voltage)
        Next

        For x = 0 To time_max_count - 1
            Current_time(x) = raw_data(1, x + 1)
            ' Because of the (x - 1) offset, time values run 0, 5, 10, ...: x = 0 gives 5 + (-1 ×
            ' 5) = 0.
            Time(x) = Time_start + ((x - 1) * Current_time_increment)
        Next

        ' Set up the groups
        AddGroups(c1_chart, ch_group_prm, 1, 1)
        SetGraphType(c1_chart, "Line", 1)

        With c1_chart
            Dim a_series As ChartDataSeries

            ' Data goes into groups 0 and 1 by literal index, while the styling and axis code
            ' below address ch_group_prm and ch_group_tl.
            a_series = .ChartGroups(0).ChartData.SeriesList(0)
            ' Current goes on X and the ladder on Y. With ChartArea.Inverted set below, C1Chart
            ' draws the X axis vertically and the Y axis horizontally.
            a_series.X.CopyDataIn(Current_voltage)
            a_series.Y.CopyDataIn(volts)
            a_series = Nothing

            'Set the Time data
            a_series = .ChartGroups(1).ChartData.SeriesList(0)
            a_series.X.CopyDataIn(Current_time)
            a_series.Y.CopyDataIn(Time)
            a_series = Nothing
        End With

        SetAnnotation(c1_chart, graph_info(0), ch_group_prm)

        ' Do the extra formating and series maniuplation for the Graph
        With c1_chart
            '------------------------------------------------------------
            'BEGIN GROUP-1
            '------------------------------------------------------------

            Dim a_grp1_coll As ChartDataSeries
            Dim a_grp0_coll As ChartDataSeries
            a_grp1_coll = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0)
            a_grp0_coll = c1_chart.ChartGroups.Item(ch_group_tl).ChartData.SeriesList(0)

            a_grp1_coll.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            a_grp1_coll.LineStyle.Color = Color.Red
            a_grp1_coll.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            a_grp1_coll.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            a_grp1_coll.Label = MultiLang.Translate("Current")
            '------------------------------------------------------------
            'BEGIN GROUP-0
            '------------------------------------------------------------


            a_grp0_coll.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            a_grp0_coll.LineStyle.Color = Color.Blue
            a_grp0_coll.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            a_grp0_coll.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            a_grp0_coll.Label = MultiLang.Translate("Current")
            '------------------------------------------------------------
            'START AXES
            '------------------------------------------------------------

            Dim x_axis As Axis
            Dim y_axis As Axis
            Dim y2_axis As Axis

            x_axis = .ChartArea.AxisX
            y_axis = .ChartArea.AxisY
            y2_axis = .ChartArea.AxisY2

            ' Ranges are first taken from the data: X and Y2 from the second group, Y from the
            ' primary group. The graph_info(2) branch below then overrides X for the view it
            ' selects.
            x_axis.Max = c1_chart.ChartGroups.Item(ch_group_tl).ChartData.MaxX
            x_axis.Min = c1_chart.ChartGroups.Item(ch_group_tl).ChartData.MinX

            y_axis.Max = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.MaxY
            y_axis.Min = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.MinY

            y2_axis.Max = c1_chart.ChartGroups.Item(ch_group_tl).ChartData.MaxY

            y2_axis.Min = c1_chart.ChartGroups.Item(ch_group_tl).ChartData.MinY
            .ChartArea.Inverted = True

            ' graph_info(2) is read but not written by this method, so its value comes from the
            ' caller. Any value other than "Voltage" or "Time" keeps the ranges set above.
            If graph_info(2) = "Voltage" Then
                x_axis.Max = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.MaxX
                x_axis.Min = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.MinX
                y2_axis.Visible = False

                ' The other group's series is excluded only while SetAxisAnnoFormat formats the X
                ' axis, and is then set to Hide.
                c1_chart.ChartGroups.Item(ch_group_tl).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
                SetAxisAnnoFormat(x_axis)
                c1_chart.ChartGroups.Item(ch_group_tl).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                ' Major X ticks fall at every voltage step, for example every 50 for a
                ' step_voltage of 50.
                x_axis.UnitMajor = step_voltage

            ElseIf graph_info(2) = "Time" Then
                x_axis.Max = c1_chart.ChartGroups.Item(ch_group_tl).ChartData.MaxX
                x_axis.Min = c1_chart.ChartGroups.Item(ch_group_tl).ChartData.MinX
                y_axis.Visible = False
                ' Compass places AxisY on the left (West) edge and AxisY2 on the right (East) edge
                ' of the plot.
                y_axis.Compass = C1.Win.C1Chart.CompassEnum.West
                y2_axis.Compass = C1.Win.C1Chart.CompassEnum.East

                c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
                SetAxisAnnoFormat(x_axis)
                c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            End If
            SetAxisAnnoFormat(y_axis)
            SetAxisAnnoFormat(y2_axis)
        End With
        Return True


    End Function

    ''' <summary>
    ''' Calls only InitializeChart and SetGraphType; ch_group_prm is not used. AddGroups for PIDA is
    ''' called in GraphPIDABeginTest.
    ''' </summary>
    Public Function GraphPIDAInitTest(ByRef c1_chart As C1Chart, ByVal ch_group_prm As Byte) As Boolean
        InitializeChart(c1_chart, "")
        SetGraphType(c1_chart, "Line", 1)
        Return True
    End Function

    ''' <summary>
    ''' Sets up a live PIDA run with two series in ch_group_prm. Series 0 gets a placeholder every 5
    ''' units up to test_length. The axes are fixed here, and GraphPIDAAddTestPoint rescales Y as
    ''' points arrive.
    ''' </summary>
    Public Function GraphPIDABeginTest(ByRef c1_chart As C1Chart, ByVal ch_group_prm As Byte, ByVal test_length As Integer) As Boolean
        Dim graph_name As String = "PIDA"
        Dim ch_group_tl As Byte
        Dim time_delta As Integer = 5
        Dim x_start As Integer = 0

        ch_group_tl = getchGroup_Sec(ch_group_prm)
        AddGroups(c1_chart, ch_group_prm, 2, 0)
        c1_chart.ChartGroups.Item(ch_group_prm).ChartData.Hole = -1

        Dim x As Long
        ' The array size and the loop bound round test_length / 5 the same way (halves to even),
        ' so they stay aligned. For example, test_length 62 gives 12.4, which becomes 12, giving
        ' 13 slots at 0, 5, ..., 60.
        Dim v(CInt(test_length / 5)) As Integer
        Dim pz(CInt(test_length / 5)) As Double

        Dim a_series As ChartDataSeries

        'For first group only
        For x = x_start To CLng(test_length / 5)
            v(x) = x * time_delta
            pz(x) = -1
        Next

        ' Only the first point is a real 0; with Hole = -1 the rest are gaps.
        pz(0) = 0

        a_series = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(0)

        a_series.X.CopyDataIn(v)
        a_series.Y.CopyDataIn(pz)

        SetAnnotation(c1_chart, graph_name, ch_group_prm)

        c1_chart.ChartArea.Axes(1).AutoMajor = True
        c1_chart.ChartArea.Axes(1).AutoMinor = True

        'sets graph 0
        a_series.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
        a_series.LineStyle.Color = Color.Red
        a_series.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
        a_series.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
        a_series.Label = MultiLang.Translate("Raw Data")

        'sets graph 1
        Dim a_series1 As ChartDataSeries
        a_series1 = c1_chart.ChartGroups.Item(ch_group_prm).ChartData.SeriesList(1)
        a_series1.LineStyle.Color = Color.Blue
        a_series1.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
        a_series1.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
        a_series1.Label = MultiLang.Translate("Averaged Data")

        c1_chart.ChartArea.AxisX.Max = test_length
        c1_chart.ChartArea.AxisX.Min = 5
        ' Runs up to 60 units long get ticks pinned every 5; longer runs let C1Chart choose the
        ' spacing.
        If (test_length <= 60) Then

            c1_chart.ChartArea.AxisX.AutoMajor = False
            c1_chart.ChartArea.AxisX.AutoMinor = False
            c1_chart.ChartArea.AxisX.UnitMajor = 5

        Else
            c1_chart.ChartArea.AxisX.AutoMinor = True
            c1_chart.ChartArea.AxisX.AutoMajor = True
        End If
        c1_chart.ChartArea.AxisX.AutoOrigin = False
        ' The origin is pinned at 5, matching the X minimum set above, rather than left to
        ' C1Chart.
        c1_chart.ChartArea.AxisX.Origin = 5
        c1_chart.ChartArea.AxisY.Max = 10000
        c1_chart.ChartArea.AxisY.Min = 0

        Return True
    End Function

    ''' <summary>
    ''' Appends one point to each series at X = TestPoint × 5 instead of writing into the slots
    ''' seeded by GraphPIDABeginTest, so series 0 keeps its seeded points plus the appended ones.
    ''' The Y max is set 5% above the maximum of the averaged series (1) when isAverageSelected,
    ''' otherwise of the raw series (0); for example, MaxY 400 gives 420.
    ''' </summary>
    Public Function GraphPIDAAddTestPoint(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal TestPoint As Integer, ByVal TestValue As Double, Optional ByVal TestValue2 As Double = 0.0, Optional ByVal isAverageSelected As Boolean = True) As Boolean

        Try
            '------------------------------------------------------------
            ' FILL IN ALL OF THE DATA
            '------------------------------------------------------------

            Dim a_series As C1.Win.C1Chart.ChartDataSeries

            a_series = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList(0)

            a_series.X.Add(TestPoint * 5)
            a_series.Y.Add(TestValue)

            a_series = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList(1)

            a_series.X.Add((TestPoint * 5))
            a_series.Y.Add(TestValue2)
            Dim PIDAMaxVal As Double
            ' Adding 5% of the maximum moves the bound away from zero in both directions: MaxY
            ' -100 gives -105, which is below the data.
            If isAverageSelected = True Then
                PIDAMaxVal = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList(1).MaxY + (Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList(1).MaxY * 0.05)
            Else
                PIDAMaxVal = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList(0).MaxY + (Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList(0).MaxY * 0.05)
            End If
            Chart.ChartArea.AxisY.Max = PIDAMaxVal


            SetAxisAnnoFormat(Chart.ChartArea.AxisY)
            Return True

        Catch ex As Exception
            Throw ex


        End Try

    End Function

    ''' <summary>
    ''' Plots a complete PIDA data set. RawData, plus AverageData when supplied, is packed into a
    ''' [1, series, point] array and passed to GraphMCEData with both ttest and tc at 5. Styling is
    ''' then applied to group 0.
    ''' </summary>
    Public Function GraphPIDA(ByRef Chart As C1.Win.C1Chart.C1Chart, _
                              ByVal ChGroup_Prm As Byte, ByVal RawData As Object, ByVal TestType As Integer, _
                              ByVal SectionName As String, _
                              Optional ByRef AverageData As Object = Nothing) As Boolean

        '------------------------------------------------------------
        ' Do the init checks for the Graph
        '------------------------------------------------------------
        Dim GraphName As String = "PIDA"


        Dim ch_group_tl As Byte
        ch_group_tl = getchGroup_Sec(ChGroup_Prm)

        Dim tc As Double 'increment for graph
        Dim ttest As Double 'start point for graph

        Dim TotalData As Integer
        If AverageData Is Nothing Then 'PHASOR
            TotalData = 1
        Else
            TotalData = 2
        End If

        ' The point count comes from RawData's upper bound, so AverageData must not be longer than
        ' RawData. A shorter AverageData leaves the rest of series 1 at 0.
        Dim raw_data(0, TotalData - 1, UBound(RawData, 1)) As Double
        Dim i As Long
        Try
            For i = 0 To UBound(RawData, 1)
                raw_data(0, 0, i) = 1.0E+308
            Next


            For i = 0 To UBound(RawData, 1)
                raw_data(0, 0, i) = RawData(i)
            Next

            Dim length1 As Integer

            If TotalData = 2 Then
                ' .length is late-bound on an Object; for an array it is the element count, so
                ' length1 is the last index.
                length1 = AverageData.length - 1
                For i = 0 To length1
                    raw_data(0, 1, i) = AverageData(i)
                Next
            End If

            ''Graph Type 3 and 4 are for correlate and reliability
            Select Case TestType
                ' Only TestType 2 and 3 call InitializeChart first; other types go straight to
                ' AddGroups on the chart as it stands.
                Case 3
                    InitializeChart(Chart, "")
                Case 2
                    InitializeChart(Chart, "")
            End Select

            AddGroups(Chart, ChGroup_Prm, TotalData, 0)
            SetGraphType(Chart, "Line", 1)

            tc = 5
            ttest = 5

            GraphMCEData(Chart, ChGroup_Prm, raw_data, CDbl(ttest), CDbl(tc), CInt(TestType))

            SetAnnotation(Chart, GraphName, ChGroup_Prm)
            Chart.ChartArea.Axes(1).AutoMajor = True
            Chart.ChartArea.Axes(1).AutoMinor = True
            Chart.ChartArea.Axes(1).AutoMax = True
            Chart.ChartArea.Axes(1).AutoMin = True
            '------------------------------------------------------------
            'Raw Data
            '------------------------------------------------------------

            With Chart.ChartGroups
                'sets graph 0
                .Item(0).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                .Item(0).ChartData.SeriesList(0).LineStyle.Color = Color.Red
                .Item(0).ChartData.SeriesList(0).LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
                .Item(0).ChartData.SeriesList(0).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                .Item(0).ChartData.SeriesList(0).Label = ""
            End With

            ' X runs from 5 to UBound × 5; for example, 24 raw values (UBound 23) give a range of
            ' 5 to 115.
            Chart.ChartArea.AxisX.Max = UBound(RawData, 1) * 5
            Chart.ChartArea.AxisX.Min = 5
            Chart.ChartArea.AxisY.Min = 0
            ' Display is set on group 0 directly, whatever ChGroup_Prm is; series 1 is touched
            ' only when AverageData was supplied.
            Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            If TotalData = 2 Then
                Chart.ChartGroups.Group0.ChartData.SeriesList(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End If
            Return True
        Catch ex As Exception
            Throw ex
        End Try
       
    End Function


    ''' <summary>
    ''' Calls InitializeChart with the optional header and then SetGraphType; ChGroup_Prm is not
    ''' used.
    ''' </summary>
    Public Function GraphRIC_Imb_InitTest(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, Optional ByVal header As String = "") As Boolean

        InitializeChart(Chart, header)
        SetGraphType(Chart, "Line", 1)
        Return True
    End Function

    ''' <summary>
    ''' Same two calls as GraphRIC_Imb_InitTest; ChGroup_Prm is not used.
    ''' </summary>
    Public Function GraphRIC_Ind_InitTest(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, Optional ByVal header As String = "") As Boolean
        InitializeChart(Chart, header)
        SetGraphType(Chart, "Line", 1)
        Return True
    End Function

#End Region

#End Region


End Class
