' Fills C1 charts with time-domain plots: a six-channel start-up capture shown as raw samples or
' as RMS values, a demodulated signal, and three-phase or single-channel current waveforms. Every
' Graph function follows the same order. InitializeChart, AddGroups and SetGraphType reset the
' chart and prepare its groups. Arrays of sample times and values are then built and copied into
' the series with CopyDataIn, SetAnnotation is applied, and the axes get limits. Because those
' limits are read back from the ChartData extents, the data copy must happen before the axis step.
' The start-up functions reach their samples through the late-bound atd object's inrush member,
' and setMaxMinForAxesCollection turns ChartData extents into axis ranges.
Imports belmemex.util
Imports C1.Win.C1Chart

Imports System.Drawing
Imports System.Math
Partial Public Class Charting

    ''' <summary>
    ''' Plots the nine raw start-up channels against one time axis: currents I1 to I3 in group 0,
    ''' and V1 to V3 plus V1-2, V2-3 and V3-1 in group 1. On an exception the error goes to
    ''' Debug.DisplayError and execution falls out of the Try, so the function returns False instead
    ''' of True.
    ''' </summary>
    Public Function GraphStartUpSixChannelRawData(ByRef Chart As C1.Win.C1Chart.C1Chart, ByRef atd As Object, Optional ByVal resolution As Integer = 1) As Boolean
        Try
            Const annoStr As String = "StartupSixChannel"
            ' The parameter is reset here, so whatever the caller passes, every sample is read and
            ' the time step depends only on sampfreq and resolutionReduction.
            resolution = 1
            InitializeChart(Chart, "")
            AddGroups(Chart, 0, 3, 3)
            AddGroups(Chart, 1, 6, 3)
            SetGraphType(Chart, "Line", 1)

            Dim i As Long
            Dim ChGroup_Sec As Integer
            ' Channel 0's length sets the point count for all nine channels, so channels 1 to 8
            ' must be at least as long, or an index error sends control to the Catch.
            Dim firstChannel = atd.inrush.AdjustedRawDataSixChannel(0)
            Dim dataCount As Integer = 0
            dataCount = Floor(firstChannel.Length / resolution)

            Dim upperBound As Integer = dataCount - 1
            Dim timeArray1(upperBound) As Single
            Dim timeArray2(upperBound) As Single
            Dim V1Array1(upperBound) As Single
            Dim I1Array1(upperBound) As Single
            Dim V2Array1(upperBound) As Single
            Dim I2Array1(upperBound) As Single
            Dim V3Array1(upperBound) As Single
            Dim I3Array1(upperBound) As Single
            Dim V12Array1(upperBound) As Single
            Dim V23Array1(upperBound) As Single
            Dim V31Array1(upperBound) As Single

            Dim deltaT_r As Single = 0.0F
            Dim dataChartPowerSeriesCollection As ChartDataSeriesCollection
            Dim currentChartPowerSeriesCollection As ChartDataSeriesCollection
            Dim CurrentLabels() As String
            Dim VoltageLabels() As String
            Dim deltaT As Single
            Dim xn As Single
            With Chart.ChartGroups
                ' Index order in AdjustedRawDataSixChannel, as read below: 0 V1, 1 I1, 2 V2, 3 I2,
                ' 4 V3, 5 I3, 6 V12, 7 V23, 8 V31.
                Dim dataArrays() As Object = atd.inrush.AdjustedRawDataSixChannel
                Dim comMode As Integer = atd.com.m_mode
                For i = 0 To upperBound
                    xn = i * resolution
                    V1Array1(i) = dataArrays(0)(xn)
                    I1Array1(i) = dataArrays(1)(xn)
                    V2Array1(i) = dataArrays(2)(xn)
                    I2Array1(i) = dataArrays(3)(xn)
                    V3Array1(i) = dataArrays(4)(xn)
                    I3Array1(i) = dataArrays(5)(xn)
                    V12Array1(i) = dataArrays(6)(xn)
                    V23Array1(i) = dataArrays(7)(xn)
                    V31Array1(i) = dataArrays(8)(xn)
                    ' Each stored sample stands for resolutionReduction original samples. For
                    ' example, sampfreq 10000 and resolutionReduction 2 give deltaT 0.0002 s, so
                    ' xn 5 plots at 0.001 s plus the offset.
                    deltaT = ((1 / (atd.inrush.sampfreq)) * (atd.inrush.resolutionReduction))
                    ' After the loop, deltaT_r holds the last sample's time and becomes the X
                    ' maximum; with no samples it stays 0.
                    deltaT_r = CSng((deltaT * xn) + atd.inrush.UserSelectedData_Offset)
                    timeArray1(i) = deltaT_r
                    timeArray2(i) = deltaT_r
                Next
            End With

            ' Group 0's series list receives the three currents and group 1's receives the six
            ' voltages; both use the same time values.
            dataChartPowerSeriesCollection = Chart.ChartGroups.Item(0).ChartData.SeriesList
            currentChartPowerSeriesCollection = Chart.ChartGroups.Item(1).ChartData.SeriesList

            currentChartPowerSeriesCollection(0).X.CopyDataIn(timeArray2)
            currentChartPowerSeriesCollection(0).Y.CopyDataIn(V1Array1)
            dataChartPowerSeriesCollection(0).X.CopyDataIn(timeArray1)
            dataChartPowerSeriesCollection(0).Y.CopyDataIn(I1Array1)

            currentChartPowerSeriesCollection(1).X.CopyDataIn(timeArray2)
            currentChartPowerSeriesCollection(1).Y.CopyDataIn(V2Array1)
            dataChartPowerSeriesCollection(1).X.CopyDataIn(timeArray1)
            dataChartPowerSeriesCollection(1).Y.CopyDataIn(I2Array1)

            currentChartPowerSeriesCollection(2).X.CopyDataIn(timeArray2)
            currentChartPowerSeriesCollection(2).Y.CopyDataIn(V3Array1)
            dataChartPowerSeriesCollection(2).X.CopyDataIn(timeArray1)
            dataChartPowerSeriesCollection(2).Y.CopyDataIn(I3Array1)

            ' Series 3 to 5 of group 1 carry the line-to-line voltages and have no counterpart in
            ' group 0.
            currentChartPowerSeriesCollection(3).X.CopyDataIn(timeArray2)
            currentChartPowerSeriesCollection(3).Y.CopyDataIn(V12Array1)

            currentChartPowerSeriesCollection(4).X.CopyDataIn(timeArray2)
            currentChartPowerSeriesCollection(4).Y.CopyDataIn(V23Array1)

            currentChartPowerSeriesCollection(5).X.CopyDataIn(timeArray2)
            currentChartPowerSeriesCollection(5).Y.CopyDataIn(V31Array1)

            ChGroup_Sec = 2
            Chart.ChartGroups.Item(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
            Chart.ChartGroups.Item(1).ChartType = Chart2DTypeEnum.XYPlot

            ' Indices 0 to 8 are read below, so CreatePowerColorArray must leave at least nine
            ' colors: 0-2 for currents, 3-5 for phase voltages and 6-8 for line voltages.
            Dim colors(0) As Color
            CreatePowerColorArray(colors)
            VoltageLabels = {"I1", "I2", "I3", "V1", "V2", "V3"}
            CurrentLabels = {"V1-2", "V2-3", "V3-1"}

            ' Each pass styles one current, the matching phase voltage (label and color at index +
            ' 3) and the matching line voltage (color at index + 6). Each gets a "data-<label>"
            ' Tag, the same scheme the RMS view uses.
            For seriesIndex As Integer = 0 To 2
                With dataChartPowerSeriesCollection.Item(seriesIndex)
                    .LegendEntry = True
                    .Display = SeriesDisplayEnum.Show
                    .Label = VoltageLabels(seriesIndex)
                    .LineStyle.Color = colors(seriesIndex)
                    .SymbolStyle.Shape = SymbolShapeEnum.None

                    .Tag = String.Format("data-{0}", VoltageLabels(seriesIndex))
                End With

                With currentChartPowerSeriesCollection.Item(seriesIndex)
                    Dim voltageIndex As Integer = seriesIndex + 3
                    .LegendEntry = True
                    .Display = SeriesDisplayEnum.Show
                    .Label = VoltageLabels(voltageIndex)
                    .LineStyle.Color = colors(voltageIndex)
                    .SymbolStyle.Shape = SymbolShapeEnum.None

                    .Tag = String.Format("data-{0}", VoltageLabels(voltageIndex))
                End With

                With currentChartPowerSeriesCollection.Item(seriesIndex + 3)
                    .LegendEntry = True
                    .Display = SeriesDisplayEnum.Show
                    .Label = CurrentLabels(seriesIndex)
                    .LineStyle.Color = colors(seriesIndex + 6)
                    .SymbolStyle.Shape = SymbolShapeEnum.None

                    .Tag = String.Format("data-{0}", CurrentLabels(seriesIndex))
                End With
            Next

            ' The annotation group comes from Spec.chGroup_Prm rather than a fixed index, unlike
            ' the RMS view.
            SetAnnotation(Chart, "StartUpSixChannel", atd.inrush.Spec.chGroup_Prm)

            With Chart.ChartArea.Axes
                ' Spec.chGroup_Prm and chGroup_Sec choose which group drives each Y axis, so they
                ' need to be 0 or 1, the only groups filled above.
                Dim cdp As ChartData = Chart.ChartGroups.Item(atd.inrush.Spec.chGroup_Prm).ChartData
                Dim cds As ChartData = Chart.ChartGroups.Item(atd.inrush.Spec.chGroup_Sec).ChartData
                .Item(0).Visible = True
                .Item(1).Visible = True
                .Item(2).Visible = True
                Dim tempXMax As Single = deltaT_r
                ' This sets axes 0 and 1 from cdp's extents. The assignments that follow overwrite
                ' them, so its effect lasts only where nothing later replaces it.
                setMaxMinForAxesCollection(Chart.ChartArea.Axes, cdp)
                With Chart.ChartArea.AxisX
                    .Max = tempXMax
                    .Min = atd.inrush.UserSelectedData_Offset
                End With
                ' Every axis, the Y axes included, is first given the time range; the Y limits are
                ' replaced just below.
                For axisIndex As Integer = 0 To .Count - 1
                    .Item(axisIndex).Max = tempXMax
                    .Item(axisIndex).Min = atd.inrush.UserSelectedData_Offset
                Next
                'adjust voltage axis
                Chart.ChartArea.AxisY.Max = (cdp.MaxY * 1.1)
                ' The 1.1 factor widens both ends when MaxY is positive and MinY is negative: MaxY
                ' 50 and MinY -40 give 55 and -44. A positive MinY would raise the floor instead.
                Chart.ChartArea.AxisY.Min = (cdp.MinY * 1.1)
                Chart.ChartArea.AxisY2.Max = (cds.MaxY * 1.1)
                Chart.ChartArea.AxisY2.Min = (cds.MinY * 1.1)

                Chart.ChartArea.AxisX.GridMinor.Visible = False
                Chart.ChartArea.AxisX.OnTop = True
                With Chart.ChartArea.Axes
                    ' CenterAxisOnZero runs last on axes 1 and 2 with each group's own extents, so
                    ' any limits it sets replace the 1.1 ones.
                    CenterAxisOnZero(.Item(1), Chart.ChartGroups.Item(0).ChartData.MaxY, Chart.ChartGroups.Item(0).ChartData.MinY)
                    CenterAxisOnZero(.Item(2), Chart.ChartGroups.Item(1).ChartData.MaxY, Chart.ChartGroups.Item(1).ChartData.MinY)
                End With

                ' Y2 labels are shown with at most two decimals.
                If Not Chart.ChartArea.Axes(2) Is Nothing Then
                    Chart.ChartArea.Axes(2).AnnoFormatString = "#.##"
                End If
            End With

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' The RMS view of an all-channel start-up capture, beside GraphStartUpSixChannelRawData: the three RMS
    ''' currents in group 0 and the three RMS voltages in group 1, tagged "data-I1" ... "data-V3" as the raw view
    ''' is, over the time axis of the RMS points (SampFreqFactor / SampFreq apart, from UserSelectedData_Offset), and
    ''' each current's peak.
    ''' </summary>
    Public Function GraphStartUpSixChannelRMS(ByRef Chart As C1.Win.C1Chart.C1Chart, ByRef atd As Object, Optional ByVal resolution As Integer = 1) As Boolean
        Try
            InitializeChart(Chart, "")
            AddGroups(Chart, 0, 3, 3)
            SetGraphType(Chart, "Line", 1)

            ' Channel order of SixChannelRmsData: 0 V1, 1 I1, 2 V2, 3 I2, 4 V3, 5 I3.
            Dim rmsData() As Array = atd.inrush.SixChannelRmsData
            ' Unlike the raw view, resolution is applied here. For example, 1000 RMS points at
            ' resolution 3 give Floor(333.3) = 333 points, read at indices 0, 3, …, 996.
            Dim dataCount As Integer = Floor(rmsData(0).Length / resolution)
            Dim upperBound As Integer = dataCount - 1
            Dim timeArray(upperBound) As Single
            ' Jagged arrays hold one row per phase, indexed 0 to 2, each sized to the reduced
            ' point count.
            Dim currentArrays(2)() As Single
            Dim voltageArrays(2)() As Single
            For phase As Integer = 0 To 2
                ReDim currentArrays(phase)(upperBound)
                ReDim voltageArrays(phase)(upperBound)
            Next

            ' For example, SampFreqFactor 50 and SampFreq 10000 give 0.005 s between RMS points;
            ' at resolution 2, point i then lies at 0.01·i plus the offset.
            Dim deltaT As Single = atd.inrush.SampFreqFactor / atd.inrush.SampFreq
            Dim offset As Single = atd.inrush.UserSelectedData_Offset
            Dim xn As Integer
            For i As Integer = 0 To upperBound
                xn = i * resolution
                timeArray(i) = deltaT * xn + offset
                For phase As Integer = 0 To 2
                    ' Even channels are voltages and odd channels are currents, so phase p reads
                    ' channels 2p and 2p + 1.
                    voltageArrays(phase)(i) = rmsData(phase * 2)(xn)
                    currentArrays(phase)(i) = rmsData(phase * 2 + 1)(xn)
                Next
            Next

            Dim currentSeries As ChartDataSeriesCollection = Chart.ChartGroups.Item(0).ChartData.SeriesList
            Dim voltageSeries As ChartDataSeriesCollection = Chart.ChartGroups.Item(1).ChartData.SeriesList
            Chart.ChartGroups.Item(0).ChartType = Chart2DTypeEnum.XYPlot
            Chart.ChartGroups.Item(1).ChartType = Chart2DTypeEnum.XYPlot

            Dim colors(0) As Color
            CreatePowerColorArray(colors)
            Dim labels() As String = {"I1", "I2", "I3", "V1", "V2", "V3"}

            ' Currents take colors 0-2 and voltages 3-5, with the same labels and Tags as the raw
            ' view, so the two views match series for series.
            For phase As Integer = 0 To 2
                With currentSeries.Item(phase)
                    .X.CopyDataIn(timeArray)
                    .Y.CopyDataIn(currentArrays(phase))
                    .LegendEntry = True
                    .Display = SeriesDisplayEnum.Show
                    .Label = labels(phase)
                    .LineStyle.Color = colors(phase)
                    .SymbolStyle.Shape = SymbolShapeEnum.None
                    .Tag = String.Format("data-{0}", labels(phase))
                End With

                With voltageSeries.Item(phase)
                    .X.CopyDataIn(timeArray)
                    .Y.CopyDataIn(voltageArrays(phase))
                    .LegendEntry = True
                    .Display = SeriesDisplayEnum.Show
                    .Label = labels(phase + 3)
                    .LineStyle.Color = colors(phase + 3)
                    .SymbolStyle.Shape = SymbolShapeEnum.None
                    .Tag = String.Format("data-{0}", labels(phase + 3))
                End With
            Next

            ' Each current's largest RMS point, which the six-channel window's cursor and peak grid take ("current-peak-1" ...).
            For phase As Integer = 0 To If(dataCount > 0, 2, -1)
                ' Array.IndexOf returns the first occurrence of the maximum, so ties pick the
                ' earliest time. The loop bound becomes -1 when there are no points because Max
                ' throws on an empty array.
                Dim peak As Integer = Array.IndexOf(currentArrays(phase), currentArrays(phase).Max)
                ' AddNewSeries appends after the three curves, so the markers sit at series 3 to 5
                ' of group 0. They count toward cdp.MaxY but cannot raise it, since each is a
                ' value already on its curve.
                With currentSeries.AddNewSeries()
                    .X.CopyDataIn(New Single() {timeArray(peak)})
                    .Y.CopyDataIn(New Single() {currentArrays(phase)(peak)})
                    .Label = String.Format("ABSOLUTE_PEAKS-current-peak-{0}", phase + 1)
                    .Tag = String.Format("current-peak-{0}", phase + 1)
                    ' With no line pattern and a Dot symbol, the one-point series draws as a
                    ' single marker.
                    .LineStyle.Pattern = LinePatternEnum.None
                    .SymbolStyle.Shape = SymbolShapeEnum.Dot
                    .SymbolStyle.Color = colors(phase)
                End With
            Next

            ' The annotation is fixed to group 0 here.
            SetAnnotation(Chart, "StartUpSixChannel", 0)

            ' The time axis spans the points; the RMS axes run from zero to 10% above the largest value.
            Dim cdp As ChartData = Chart.ChartGroups.Item(0).ChartData
            Dim cds As ChartData = Chart.ChartGroups.Item(1).ChartData
            With Chart.ChartArea
                .Axes.Item(0).Visible = True
                .Axes.Item(1).Visible = True
                .Axes.Item(2).Visible = True
                ' With no points, timeArray is empty and the axis limits are left unchanged.
                If dataCount > 0 Then
                    .AxisX.Max = timeArray(upperBound)
                    .AxisX.Min = offset
                    .AxisY.Max = cdp.MaxY * 1.1
                    .AxisY.Min = 0
                    .AxisY2.Max = cds.MaxY * 1.1
                    .AxisY2.Min = 0
                End If
                .AxisX.GridMinor.Visible = False
                .AxisY2.AnnoFormatString = "#.##"
            End With

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Converts one or two ChartData extents into axis ranges. A limit argument of 0 means "take it
    ''' from the data", so an explicit zero limit can't be requested. With cd2, the range covers the
    ''' union of both data sets.
    ''' </summary>
    Private Sub setMaxMinForAxesCollection(ByVal ac As AxesCollection, ByVal cd1 As ChartData, Optional ByVal cd2 As ChartData = Nothing, Optional ByVal xMax As Single = 0, Optional ByVal xMin As Single = 0, Optional ByVal yMax As Single = 0, Optional ByVal yMin As Single = 0, Optional ByVal calcX As Boolean = True, Optional ByVal calcY As Boolean = True, Optional ByVal calcY2 As Boolean = False)
        If calcX Then
            ' For X, the larger MaxX and the smaller MinX of the two data sets win.
            If xMax = 0.0 Then
                xMax = cd1.MaxX
                If Not cd2 Is Nothing Then
                    If xMax < cd2.MaxX Then xMax = cd2.MaxX
                End If
            End If
            If xMin = 0.0 Then
                xMin = cd1.MinX
                If Not cd2 Is Nothing Then
                    If xMin > cd2.MinX Then xMin = cd2.MinX
                End If
            End If
        End If

        ' Y extents are computed if either Y axis is requested, and axes 1 and 2 then get the same
        ' yMax and yMin.
        If calcY Or calcY2 Then
            If yMax = 0.0 Then
                yMax = cd1.MaxY
                If Not cd2 Is Nothing Then
                    If yMax < cd2.MaxY Then yMax = cd2.MaxY
                End If
            End If
            If yMin = 0.0 Then
                yMin = cd1.MinY
                If Not cd2 Is Nothing Then
                    If yMin > cd2.MinY Then yMin = cd2.MinY
                End If
            End If
        End If

        If calcX Then
            ' Min is lowered first when it lies above the new Max, so Max is never set below the
            ' current Min mid-update. For example, axis 10..20 and new range 0..5: Min becomes 0,
            ' then Max 5.
            If ac(0).Min > xMax Then ac(0).Min = xMin
            ac(0).Max = xMax
            ac(0).Min = xMin
        End If

        If calcY Then
            If ac(1).Min > yMax Then ac(1).Min = yMin
            ac(1).Max = yMax
            ac(1).Min = yMin
        End If

        If calcY2 Then
            If ac(2).Min > yMax Then ac(2).Min = yMin
            ac(2).Max = yMax
            ac(2).Min = yMin
        End If

    End Sub

    ''' <summary>
    ''' Plots one demodulated trace in group ChGroup_Prm. There is no Try, so any exception goes
    ''' straight to the caller; otherwise the function returns True.
    ''' </summary>
    Public Function GraphDemodTimeDomain(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal DemodData() As Single, ByVal DemodRange As Integer, ByVal SampNum As Long, ByVal SampFreq As Single, ByVal CyclePoints As Long) As Boolean
        Const annoStr As String = "DemodTimeDomain"
        Dim ChGroup_Sec As Byte
        Dim i As Long

        ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)
        InitializeChart(Chart, "")
        AddGroups(Chart, ChGroup_Prm, 1, 0)
        SetGraphType(Chart, "Line", 1)
        ' DemodRange is divided by 60 to give the point count for one cycle; a range that isn't a
        ' multiple of 60 gives a fraction, which is rounded when used as an array bound.
        Dim DemodTimeSingleCycle As Single = DemodRange / 60
        ' This is two less than the element count, so the last two elements are never read.
        Dim arraylen As Long = DemodData.GetUpperBound(0) - 1
        ' For example, DemodRange 600 (cycle 10), UBound 101 (arraylen 100), SampFreq 10000 and
        ' CyclePoints 200 give 10000 / 100 / ((100 / 10 − 1) × 2) = 100 / 18 ≈ 5.56 per point.
        Dim deltaT As Single = SampFreq / (CyclePoints / 2) / (((arraylen / DemodTimeSingleCycle) - 1) * 2)

        ' With the example above, the bound is 100 − 10 = 90, so 91 points are plotted and
        ' DemodData(91..101) are left out.
        Dim timeArray((arraylen - DemodTimeSingleCycle)) As Single
        Dim DemodDataArray(arraylen - DemodTimeSingleCycle) As Single

        For i = 0 To arraylen - DemodTimeSingleCycle
            timeArray(i) = i * deltaT
            DemodDataArray(i) = DemodData(i)
        Next

        With Chart.ChartGroups.Item(ChGroup_Prm).ChartData
            .SeriesList(0).X.CopyDataIn(timeArray)
            .SeriesList(0).Y.CopyDataIn(DemodDataArray)
        End With
        SetAnnotation(Chart, annoStr, ChGroup_Prm)
        Dim dataChartPowerSeriesCollection As ChartDataSeriesCollection
        ' This styles the first series of the primary group, which is the plotted series.
        With Chart.ChartGroups.Item(ChGroup_Prm).ChartData
            dataChartPowerSeriesCollection = .SeriesList
        End With
        With dataChartPowerSeriesCollection.Item(0)
            .Display = SeriesDisplayEnum.Show
            .LineStyle.Color = Color.Black
            .Label = Translate("I 1")
            .LineStyle.Pattern = LinePatternEnum.Solid
            .SymbolStyle.Shape = SymbolShapeEnum.None
        End With


        Dim cd As ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData
        With Chart.ChartArea.Axes
            .Item(0).OnTop = True
            .Item(1).OnTop = True
            .Item(0).Visible = True
            .Item(1).Visible = True
            .Item(2).Visible = False

            ' As in setMaxMinForAxesCollection, when the new range lies wholly below the current
            ' Min, Min is moved first so Max never drops below it mid-update.
            If cd.MaxX < .Item(0).Min Then
                .Item(0).Min = cd.MinX
                .Item(0).Max = cd.MaxX
            Else
                .Item(0).Max = cd.MaxX
                .Item(0).Min = cd.MinX
            End If

            If cd.MaxY < .Item(1).Min Then
                .Item(1).Min = cd.MinY
                .Item(1).Max = cd.MaxY
            Else
                .Item(1).Max = cd.MaxY
                .Item(1).Min = cd.MinY
            End If
        End With

        Return True
    End Function


    ''' <summary>
    ''' Plots three currents from a flat buffer of interleaved samples in group ChGroup_Prm, with
    ''' time i / SampFreq from zero.
    ''' </summary>
    Public Function GraphCurrentTimeDomain(ByRef Chart As C1.Win.C1Chart.C1Chart, _
                                   ByVal ChGroup_Prm As Byte, _
                                   ByVal displayData() As Double, _
                                   ByVal SampNum As Long, _
                                   ByVal SampFreq As Single) As Boolean
        Try
            Const annoStr As String = "CTimeDomain"
            Dim ChGroup_Sec As Byte
            Dim i As Long

            ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)
            InitializeChart(Chart, "")
            AddGroups(Chart, ChGroup_Prm, 3, 0)
            SetGraphType(Chart, "Line", 1)
            ' SampNum becomes the last index. For example, 1000 samples at SampFreq 5000 give
            ' indices 0..999, and the last point sits at 0.1998 s.
            SampNum = SampNum - 1
            Dim timeArray(SampNum) As Double
            Dim I1Array(SampNum) As Double
            Dim I2Array(SampNum) As Double
            Dim I3Array(SampNum) As Double

            With Chart.ChartGroups
                For i = 0 To SampNum
                    timeArray(i) = i / SampFreq
                    ' displayData is read as I1, I2, I3 triples, so it needs at least 3 × SampNum
                    ' elements.
                    I1Array(i) = displayData(i * 3)
                    I2Array(i) = displayData(i * 3 + 1)
                    I3Array(i) = displayData(i * 3 + 2)
                Next
                With .ChartGroupsCollection(ChGroup_Prm).ChartData
                    .SeriesList(0).X.CopyDataIn(timeArray)
                    .SeriesList(0).Y.CopyDataIn(I1Array)
                    .SeriesList(1).X.CopyDataIn(timeArray)
                    .SeriesList(1).Y.CopyDataIn(I2Array)
                    .SeriesList(2).X.CopyDataIn(timeArray)
                    .SeriesList(2).Y.CopyDataIn(I3Array)
                End With
            End With
            SetAnnotation(Chart, annoStr, ChGroup_Prm)
            Dim dataChartPowerSeriesCollection As ChartDataSeriesCollection
            With Chart.ChartGroups.Item(ChGroup_Prm).ChartData
                dataChartPowerSeriesCollection = .SeriesList
            End With
            With dataChartPowerSeriesCollection
                .Item(0).Display = SeriesDisplayEnum.Show
                .Item(1).Display = SeriesDisplayEnum.Show
                .Item(2).Display = SeriesDisplayEnum.Show
            End With

            With dataChartPowerSeriesCollection
                .Item(0).LineStyle.Color = Color.Black
                .Item(1).LineStyle.Color = Color.Blue
                .Item(2).LineStyle.Color = Color.Red
            End With

            With dataChartPowerSeriesCollection
                .Item(0).Label = Translate("I 1")
                .Item(1).Label = Translate("I 2")
                .Item(2).Label = Translate("I 3")
            End With

            With dataChartPowerSeriesCollection
                .Item(0).LineStyle.Pattern = LinePatternEnum.Solid
                .Item(1).LineStyle.Pattern = LinePatternEnum.Solid
                .Item(2).LineStyle.Pattern = LinePatternEnum.Solid
            End With

            With dataChartPowerSeriesCollection
                .Item(0).SymbolStyle.Shape = SymbolShapeEnum.None
                .Item(1).SymbolStyle.Shape = SymbolShapeEnum.None
                .Item(2).SymbolStyle.Shape = SymbolShapeEnum.None
            End With

            With dataChartPowerSeriesCollection
                .Item(0).LegendEntry = True
                .Item(1).LegendEntry = True
                .Item(2).LegendEntry = True
            End With

            Dim cd As ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData
            With Chart.ChartArea.Axes
                .Item(0).OnTop = True
                .Item(1).OnTop = True
                .Item(0).Visible = True
                .Item(1).Visible = True
                ' The secondary axis is hidden because only the primary group is filled.
                .Item(2).Visible = False

                ' Limits follow the same ordering rule as in GraphDemodTimeDomain, so Max never
                ' lands below Min mid-update.
                If cd.MaxX < .Item(0).Min Then
                    .Item(0).Min = cd.MinX
                    .Item(0).Max = cd.MaxX
                Else
                    .Item(0).Max = cd.MaxX
                    .Item(0).Min = cd.MinX
                End If

                If cd.MaxY < .Item(1).Min Then
                    .Item(1).Min = cd.MinY
                    .Item(1).Max = cd.MaxY
                Else
                    .Item(1).Max = cd.MaxY
                    .Item(1).Min = cd.MinY
                End If
            End With
            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            ' After the error is shown it is rethrown, so the caller always sees the exception and
            ' False is never returned.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Plots a single current in group ChGroup_Prm, taken from the same interleaved triple buffer
    ''' that GraphCurrentTimeDomain uses.
    ''' </summary>
    Public Function GraphDCCurrentTimeDomain(ByRef Chart As C1.Win.C1Chart.C1Chart, _
                                   ByVal ChGroup_Prm As Byte, _
                                   ByVal displayData() As Double, _
                                   ByVal SampNum As Long, _
                                   ByVal SampFreq As Single) As Boolean
        Try
            Const annoStr As String = "CTimeDomain"
            Dim ChGroup_Sec As Byte
            Dim i As Long

            ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)
            InitializeChart(Chart, "")
            AddGroups(Chart, ChGroup_Prm, 1, 0)
            SetGraphType(Chart, "Line", 1)
            SampNum = SampNum - 1
            Dim timeArray(SampNum) As Double
            Dim I1Array(SampNum) As Double

            With Chart.ChartGroups
                For i = 0 To SampNum
                    timeArray(i) = i / SampFreq
                    ' Only the first value of each triple is read, so displayData still needs 3 ×
                    ' (SampNum − 1) + 1 elements.
                    I1Array(i) = displayData(i * 3)
                Next
                With .ChartGroupsCollection(ChGroup_Prm).ChartData
                    .SeriesList(0).X.CopyDataIn(timeArray)
                    .SeriesList(0).Y.CopyDataIn(I1Array)
                End With
            End With
            SetAnnotation(Chart, annoStr, ChGroup_Prm)
            Dim dataChartPowerSeriesCollection As ChartDataSeriesCollection
            With Chart.ChartGroups.Item(ChGroup_Prm).ChartData
                dataChartPowerSeriesCollection = .SeriesList
            End With
            With dataChartPowerSeriesCollection.Item(0)
                .Display = SeriesDisplayEnum.Show
            End With

            With dataChartPowerSeriesCollection.Item(0)
                .LineStyle.Color = Color.Black
            End With

            With dataChartPowerSeriesCollection.Item(0)
                .Label = Translate("I 1")
            End With

            With dataChartPowerSeriesCollection.Item(0)
                .LineStyle.Pattern = LinePatternEnum.Solid
            End With

            With dataChartPowerSeriesCollection.Item(0)
                .SymbolStyle.Shape = SymbolShapeEnum.None
            End With

            With dataChartPowerSeriesCollection.Item(0)
                .LegendEntry = True
            End With

            Dim cd As ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData
            With Chart.ChartArea.Axes
                .Item(0).OnTop = True
                .Item(1).OnTop = True
                .Item(0).Visible = True

                ' Uses the same Min-first ordering as the other time-domain functions when the new
                ' range lies below the current Min.
                If cd.MaxX < .Item(0).Min Then
                    .Item(0).Min = cd.MinX
                    .Item(0).Max = cd.MaxX
                Else
                    .Item(0).Max = cd.MaxX
                    .Item(0).Min = cd.MinX
                End If

                If cd.MaxY < .Item(1).Min Then
                    .Item(1).Min = cd.MinY
                    .Item(1).Max = cd.MaxY
                Else
                    .Item(1).Max = cd.MaxY
                    .Item(1).Min = cd.MinY
                End If
            End With
            Return True

        Catch ex As Exception
            ' Rethrown without Debug.DisplayError, so reporting is left entirely to the caller.
            Throw
        End Try
    End Function
End Class
