' Plots power-analysis results on a ComponentOne chart: a frequency spectrum of phase currents and
' voltages, a three-phase spectrum, a phasor diagram, and generic multi-series data from a 3-D
' array. Each Graph function follows the same order: reset the chart with InitializeChart, create
' series with AddGroups, fill X and Y arrays from the flat input, copy them into the series, then
' set colours, labels, legend and axis ranges. The later formatting steps index fixed series
' positions, so they depend on AddGroups having created at least that many series. Colours come
' from CreatePowerColorArray, and index 0 to 8 of that palette is used throughout.
Option Strict Off
Option Explicit On

Imports belmemex.util
Imports Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Math
Imports belmemex.belmemexDN
Imports System.Drawing

Partial Public Class Charting
#Region "power gropup: VCFFT"
    ''' <summary>
    ''' Draws a current/voltage spectrum: currents go to the primary group's three series and
    ''' voltages to the secondary group's six series, all sharing one frequency axis. Always returns
    ''' True; exceptions are not caught here.
    ''' </summary>
    Public Function GraphPowerVCFFT(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal displayData() As Double, ByVal sampleNumber As Long, ByVal sampleFrequency As Single) As Boolean
        Dim loc_title As String = "VCFFT"
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)

        'call helper functions
        InitializeChart(Chart, "")
        ' The later code indexes series 0 to 2 of the primary group and 0 to 5 of the secondary
        ' group, which matches the 4 and 6 requested here.
        AddGroups(Chart, ChGroup_Prm, 4, 6)

        'set graph type 
        SetGraphType(Chart, "Line", 1)

        'local variables
        Dim idx As Long
        Dim group As Integer
        Dim i1Series As C1.Win.C1Chart.ChartDataSeriesCollection = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
        Dim v1Series As C1.Win.C1Chart.ChartDataSeriesCollection = Chart.ChartGroups(ChGroup_Sec).ChartData.SeriesList
        Dim dataLength As Integer
        ' Under Option Strict Off the Double quotient is rounded into the Integer, so only the
        ' lower quarter of the bins is plotted; for sampleNumber = 1024 this gives 255, which
        ' means 256 points per series.
        dataLength = (sampleNumber / 4) - 1
        Dim i1X(dataLength) As Single
        Dim v1X(dataLength) As Single
        Dim i1Y(dataLength) As Single
        Dim v1Y(dataLength) As Single
        Dim i2Y(dataLength) As Single
        Dim v2Y(dataLength) As Single
        Dim i3Y(dataLength) As Single
        Dim v3Y(dataLength) As Single
        Dim v12Y(dataLength) As Single
        Dim v23Y(dataLength) As Single
        Dim v13Y(dataLength) As Single

        'add data to X and Y arrays
        With Chart.ChartGroups

            ' displayData holds 9 interleaved values per bin in the order V1, I1, V2, I2, V3, I3,
            ' V1-2, V2-3, V1-3. Reading starts at (idx + 1) * 9, so bin 0 is skipped, and the last
            ' index read is (dataLength + 1) * 9 + 8, which is 2312 for 1024 samples.
            For idx = 0 To dataLength
                ' Frequency of bin idx+1 is (idx+1) * fs / N; with fs = 10000 and N = 1024 the
                ' first point sits at about 9.77 and the spacing is the same.
                v1X(idx) = ((idx + 1) * sampleFrequency / sampleNumber)
                i1X(idx) = ((idx + 1) * sampleFrequency / sampleNumber)
                v1Y(idx) = displayData((idx + 1) * 9)
                i1Y(idx) = displayData((idx + 1) * 9 + 1)
                v2Y(idx) = displayData((idx + 1) * 9 + 2)
                i2Y(idx) = displayData((idx + 1) * 9 + 3)
                v3Y(idx) = displayData((idx + 1) * 9 + 4)
                i3Y(idx) = displayData((idx + 1) * 9 + 5)
                v12Y(idx) = displayData((idx + 1) * 9 + 6)
                v23Y(idx) = displayData((idx + 1) * 9 + 7)
                v13Y(idx) = displayData((idx + 1) * 9 + 8)
            Next idx

            ' associate data with seriescollection's y axis
            i1Series(0).X.CopyDataIn(i1X)
            ' Every series reuses the same X array, so all curves line up on identical frequency
            ' points.
            i1Series(0).Y.CopyDataIn(i1Y)

            i1Series(1).X.CopyDataIn(i1X)
            i1Series(1).Y.CopyDataIn(i2Y)

            i1Series(2).X.CopyDataIn(i1X)
            i1Series(2).Y.CopyDataIn(i3Y)

            v1Series(0).X.CopyDataIn(v1X)
            v1Series(0).Y.CopyDataIn(v1Y)

            v1Series(1).X.CopyDataIn(v1X)
            v1Series(1).Y.CopyDataIn(v2Y)

            v1Series(2).X.CopyDataIn(v1X)
            v1Series(2).Y.CopyDataIn(v3Y)

            v1Series(3).X.CopyDataIn(v1X)
            v1Series(3).Y.CopyDataIn(v12Y)

            v1Series(4).X.CopyDataIn(v1X)
            v1Series(4).Y.CopyDataIn(v23Y)

            v1Series(5).X.CopyDataIn(v1X)
            v1Series(5).Y.CopyDataIn(v13Y)
        End With

        group = 2

        'set annotation
        SetAnnotation(Chart, loc_title, ChGroup_Prm)

        'set graph type
        SetGraphType(Chart, "Line", 1)

        'format each group
        Chart.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
        ' Groups 0 and 1 are both set to XY plots by fixed index, whatever ChGroup_Prm is.
        Chart.ChartGroups(1).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot

        'color to be used in the waveforms
        Dim crArray(8) As Color
        ' The caller's nine-element array is replaced by the ten-element array that
        ' CreatePowerColorArray allocates.
        CreatePowerColorArray(crArray)

        '------- group 0 formatting--------'

        'series for each group
        With i1Series
            ' Palette entries 0 to 2 go to the currents and entries 3 to 8 to the voltages, so the
            ' two groups never share a colour.
            .Item(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(2).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(0).LineStyle.Color = crArray(0)
            .Item(1).LineStyle.Color = crArray(1)
            .Item(2).LineStyle.Color = crArray(2)
            .Item(0).Label = MultiLang.Translate("I 1")
            .Item(1).Label = MultiLang.Translate("I 2")
            .Item(2).Label = MultiLang.Translate("I 3")
            .Item(0).LegendEntry = True
            .Item(1).LegendEntry = True
            .Item(2).LegendEntry = True
        End With

        '------- group 1 formatting--------'

        'series for each group
        With v1Series
            .Item(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(2).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            ' The line-to-line voltages are filled with data and keep legend entries, but they are
            ' excluded from display.
            .Item(3).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
            .Item(4).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
            .Item(5).Display = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
            .Item(0).LineStyle.Color = crArray(3)
            .Item(1).LineStyle.Color = crArray(4)
            .Item(2).LineStyle.Color = crArray(5)
            .Item(3).LineStyle.Color = crArray(6)
            .Item(4).LineStyle.Color = crArray(7)
            .Item(5).LineStyle.Color = crArray(8)
            .Item(0).Label = MultiLang.Translate("V 1")
            .Item(1).Label = MultiLang.Translate("V 2")
            .Item(2).Label = MultiLang.Translate("V 3")
            .Item(3).Label = MultiLang.Translate("V 1-2")
            .Item(4).Label = MultiLang.Translate("V 2-3")
            .Item(5).Label = MultiLang.Translate("V 1-3")
            .Item(0).LegendEntry = True
            .Item(1).LegendEntry = True
            .Item(2).LegendEntry = True
            .Item(3).LegendEntry = True
            .Item(4).LegendEntry = True
            .Item(5).LegendEntry = True
        End With

        'set axis'
        Dim Xaxes As C1.Win.C1Chart.AxesCollection
        Dim Yaxes1 As C1.Win.C1Chart.Axis
        Dim Yaxes2 As C1.Win.C1Chart.Axis

        ' Bottom
        Xaxes = Chart.ChartArea.Axes
        ' Axes(0) is the shared X axis and Axes(n + 1) is taken as the Y axis for group n, so each
        ' group's Y range comes from its own data.
        Yaxes1 = Chart.ChartArea.Axes(ChGroup_Prm + 1)
        With Chart.ChartGroups(ChGroup_Prm).ChartData
            Xaxes.Item(0).Min = .MinX
            Xaxes.Item(0).Max = .MaxX
            Yaxes1.Min = .MinY
            Yaxes1.Max = .MaxY
        End With

        ' Left
        Yaxes2 = Chart.ChartArea.Axes(ChGroup_Sec + 1)
        ' Only the Y range is read from the secondary group, because the X axis was already set
        ' from the primary group.
        With Chart.ChartGroups(ChGroup_Sec).ChartData
            Yaxes2.Min = .MinY
            Yaxes2.Max = .MaxY
        End With

        'Match the Ys
        MatchYScales(Chart, 0)

        ' Primary and secondary Y scales are matched just above, after both ranges are set, so the
        ' matching sees final values.
        Return True

    End Function
#End Region

#Region "power group: PowerFFT"
    ''' <summary>
    ''' Draws a three-phase spectrum into the primary group only, using three series labelled Phase
    ''' 1 to 3. Always returns True.
    ''' </summary>
    Public Function GraphPowerFFT(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal displayData() As Double, ByVal sampleNumber As Long, ByVal sampleFrequency As Single) As Boolean
        Dim loc_title As String = "PowerFFT"
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)

        'call helper functions
        InitializeChart(Chart, "")
        ' No secondary series are requested, so only the primary group is filled and given an axis
        ' range here.
        AddGroups(Chart, ChGroup_Prm, 4, 0)

        'set graph type 
        SetGraphType(Chart, "Line", 1)

        'local variables
        Dim idx As Long
        Dim group As Integer
        Dim i1Series As C1.Win.C1Chart.ChartDataSeriesCollection = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList

        Dim dataLength As Integer
        ' Same rounding as the VCFFT plot: for 1024 samples the bins run from 0 to 255.
        dataLength = (sampleNumber / 4) - 1
        Dim i1X(dataLength) As Single
        Dim i1Y(dataLength) As Single
        Dim i2Y(dataLength) As Single
        Dim i3Y(dataLength) As Single

        'add data to X and Y arrays
        With Chart.ChartGroups

            ' Unlike the VCFFT plot, this one starts at bin 0 (X = 0) and reads 3 interleaved
            ' values per bin; the last index read is dataLength * 3 + 2.
            For idx = 0 To dataLength
                i1X(idx) = (idx * sampleFrequency / sampleNumber)
                i1Y(idx) = displayData(idx * 3)
                i2Y(idx) = displayData(idx * 3 + 1)
                i3Y(idx) = displayData(idx * 3 + 2)
            Next idx

            ' associate data with seriescollection's y axis
            i1Series(0).X.CopyDataIn(i1X)
            i1Series(0).Y.CopyDataIn(i1Y)

            i1Series(1).X.CopyDataIn(i1X)
            i1Series(1).Y.CopyDataIn(i2Y)

            i1Series(2).X.CopyDataIn(i1X)
            i1Series(2).Y.CopyDataIn(i3Y)


        End With

        group = 2

        'set annotation
        SetAnnotation(Chart, loc_title, ChGroup_Prm)

        'format each group
        Chart.ChartGroups(0).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
        ' Group 1 is switched to an XY plot as well, even though it receives no data here.
        Chart.ChartGroups(1).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot

        'color to be used in the waveforms
        Dim crArray(8) As Color
        CreatePowerColorArray(crArray)

        '------- group 0 formatting--------'

        'series for each group
        With i1Series
            .Item(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(2).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(0).LineStyle.Color = crArray(0)
            .Item(1).LineStyle.Color = crArray(1)
            .Item(2).LineStyle.Color = crArray(2)
            .Item(0).Label = MultiLang.Translate("Phase 1")
            .Item(1).Label = MultiLang.Translate("Phase 2")
            .Item(2).Label = MultiLang.Translate("Phase 3")
            .Item(0).LegendEntry = True
            .Item(1).LegendEntry = True
            .Item(2).LegendEntry = True
        End With

        'set axis'
        Dim Xaxes As C1.Win.C1Chart.AxesCollection
        Dim Yaxes1 As C1.Win.C1Chart.Axis

        ' Bottom
        Xaxes = Chart.ChartArea.Axes
        ' The X range and the primary Y range both come from the min and max of the plotted data.
        Yaxes1 = Chart.ChartArea.Axes(ChGroup_Prm + 1)
        With Chart.ChartGroups(ChGroup_Prm).ChartData
            Xaxes.Item(0).Min = .MinX
            Xaxes.Item(0).Max = .MaxX
            Yaxes1.Min = .MinY
            Yaxes1.Max = .MaxY
        End With

        Return True

    End Function
#End Region


#Region "Phasor plot"
    ''' <summary>
    ''' Draws nine vectors (I1 to I3, V1 to V3 and three line-to-line values) on a polar chart. Each
    ''' vector gets a marker series at its tip and a dotted series running out to the unit circle.
    ''' Returns True once formatting finishes; PhaseSeq, phaseConfig, SampNum, SampFreq and
    ''' AdjustedRawData are not read.
    ''' </summary>
    Public Function GraphPhasor(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal AdjustedRawData() As Double, ByRef DisplayData() As Double, ByVal SampNum As Long, ByVal SampFreq As Single, ByVal PhaseSeq As Integer, ByVal phaseConfig As Integer) As Boolean
        Dim loc_title As String = "Phasor"
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim rtnVal As Boolean

        rtnVal = False

        'call helper functions
        InitializeChart(Chart, "")
        ' 27 series are needed: 0 to 8 for the solid vectors, 9 to 17 for the tip markers and 18
        ' to 26 for the dotted extensions. The loops below index all of them.
        AddGroups(Chart, ChGroup_Prm, 27, 0)

        'set graph type 
        SetGraphType(Chart, "Polar", 1)

        'local variables - some are declared at the end of the variables list - near their use, for usability
        Dim maxI, maxV, maxP, maxXScale, maxYScale, maxPScale As Single

        ' Despite the max prefix, maxI, maxV and maxP keep the smallest of each triple, because
        ' they use the less-than comparison; DisplayData holds magnitudes at 2/6/10 (I), 0/4/8 (V)
        ' and 12/14/16, with angles at the following odd index.
        maxI = DisplayData(2)
        If DisplayData(6) < maxI Then maxI = DisplayData(6)
        If DisplayData(10) < maxI Then maxI = DisplayData(10)

        maxV = DisplayData(0)
        If DisplayData(4) < maxV Then maxV = DisplayData(4)
        If DisplayData(8) < maxV Then maxV = DisplayData(8)

        maxP = DisplayData(12)
        If DisplayData(14) < maxP Then maxP = DisplayData(14)
        If DisplayData(16) < maxP Then maxP = DisplayData(16)

        ' The Scale values are the true largest magnitudes in each triple; every radius is divided
        ' by them, so the biggest vector of each kind reaches radius 1. If all three are zero, the
        ' division yields NaN.
        maxXScale = DisplayData(2)
        If DisplayData(6) > maxXScale Then maxXScale = DisplayData(6)
        If DisplayData(10) > maxXScale Then maxXScale = DisplayData(10)

        maxYScale = DisplayData(0)
        If DisplayData(4) > maxYScale Then maxYScale = DisplayData(4)
        If DisplayData(8) > maxYScale Then maxYScale = DisplayData(8)

        maxPScale = DisplayData(12)
        If DisplayData(14) > maxPScale Then maxPScale = DisplayData(14)
        If DisplayData(16) > maxPScale Then maxPScale = DisplayData(16)


        Dim ThetaArray(2) As Single
        Dim RArray(2) As Single
        Dim rvArray(8) As Single
        Dim idx As Integer = 0
        Dim phasorSeriesColl As C1.Win.C1Chart.ChartDataSeriesCollection
        Dim labelPos As Integer
        Dim lbCmp As C1.Win.C1Chart.LabelCompassEnum
        Dim Yaxis1 As C1.Win.C1Chart.Axis
        Dim Xaxis1 As C1.Win.C1Chart.Axis

        ' Each pass builds a three-point solid vector: the origin, a point at 0.75 of the
        ' smallest-to-largest ratio, and the tip at magnitude / largest, all at the same angle.
        Do

            Select Case CInt(idx)
                Case 0
                    ThetaArray(1) = DisplayData(3)
                    ' With current magnitudes 5, 8 and 10: maxI is 5 and maxXScale is 10, so point
                    ' 1 lies at radius 0.375 and I1's tip at 0.5.
                    RArray(1) = maxI / maxXScale * 0.75
                    RArray(2) = DisplayData(2) / maxXScale
                Case 1
                    ThetaArray(1) = DisplayData(7)
                    RArray(1) = maxI / maxXScale * 0.75
                    RArray(2) = DisplayData(6) / maxXScale
                Case 2
                    ThetaArray(1) = DisplayData(11)
                    RArray(1) = maxI / maxXScale * 0.75
                    RArray(2) = DisplayData(10) / maxXScale
                Case 3
                    ThetaArray(1) = DisplayData(1)
                    RArray(1) = maxV / maxYScale * 0.75
                    RArray(2) = DisplayData(0) / maxYScale
                Case 4
                    ThetaArray(1) = DisplayData(5)
                    RArray(1) = maxV / maxYScale * 0.75
                    RArray(2) = DisplayData(4) / maxYScale
                Case 5
                    ThetaArray(1) = DisplayData(9)
                    RArray(1) = maxV / maxYScale * 0.75
                    RArray(2) = DisplayData(8) / maxYScale
                Case 6
                    ThetaArray(1) = DisplayData(13)
                    RArray(1) = maxP / maxPScale * 0.75
                    RArray(2) = DisplayData(12) / maxPScale
                Case 7
                    ThetaArray(1) = DisplayData(15)
                    RArray(1) = maxP / maxPScale * 0.75
                    RArray(2) = DisplayData(14) / maxPScale
                Case 8
                    ThetaArray(1) = DisplayData(17)
                    RArray(1) = maxP / maxPScale * 0.75
                    RArray(2) = DisplayData(16) / maxPScale
            End Select

            ' Points 0 and 2 are set after the Select, so every case shares the origin and the tip
            ' angle.
            ThetaArray(0) = 0
            ThetaArray(2) = ThetaArray(1)
            RArray(0) = 0
            ' Each vector's angle is stored so that getCompass can later place its label on the
            ' matching side.
            rvArray(idx) = ThetaArray(1)

            With Chart.ChartGroups
                With .ChartGroupsCollection(ChGroup_Prm).ChartData
                    .SeriesList(idx).X.CopyDataIn(ThetaArray)
                    .SeriesList(idx).Y.CopyDataIn(RArray)
                End With
            End With
            ' Fresh zeroed arrays are created before the next vector, so nothing carries over from
            ' the previous pass.
            ThetaArray = New Single(2) {}
            RArray = New Single(2) {}
            idx = idx + 1
        Loop While (idx <= 8)

        phasorSeriesColl = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList

        'create dotted vectors at tips of each solid vector
        idx = 0
        ' Series idx + 9 holds a single point copied from point 2 (the tip) of solid series idx,
        ' so it must run after the first loop.
        Do
            ThetaArray = New Single(0) {}
            RArray = New Single(0) {}
            ThetaArray(0) = phasorSeriesColl(idx).X(2)
            RArray(0) = phasorSeriesColl(idx).Y(2)
            With Chart.ChartGroups
                With .ChartGroupsCollection(ChGroup_Prm).ChartData
                    .SeriesList(idx + 9).X.CopyDataIn(ThetaArray)
                    .SeriesList(idx + 9).Y.CopyDataIn(RArray)
                End With
            End With
            idx = idx + 1
        Loop While (idx <= 8)

        idx = 0
        ' Series idx + 18 runs from the tip out to radius 1 at the same angle, which continues
        ' each vector to the outer edge of the radial axis.
        Do

            'Dummy Variable used to take initial data for dotted lines
            ThetaArray = New Single(1) {}
            RArray = New Single(1) {}

            'Location of tip of Solid Vectors
            ThetaArray(0) = phasorSeriesColl(idx).X(2)
            RArray(0) = phasorSeriesColl(idx).Y(2)

            'Location of one end of dotted line
            ThetaArray(1) = phasorSeriesColl(idx).X(2)
            ' 1 is the top of the radial axis set further down, so this endpoint lies on the outer
            ' circle.
            RArray(1) = 1S

            'Add points to series collection
            With Chart.ChartGroups
                With .ChartGroupsCollection(ChGroup_Prm).ChartData
                    .SeriesList(idx + 18).X.CopyDataIn(ThetaArray)
                    .SeriesList(idx + 18).Y.CopyDataIn(RArray)
                End With
            End With
            idx = idx + 1
        Loop While (idx <= 8)

        '--------------labels formatting--------------'
        Dim crLabels(8) As Color
        CreatePowerColorArray(crLabels)

        'add vector labels
        labelPos = 5
        ' Labels are added in series order 0 to 8, because the series formatting below reads
        ' ChartLabels(idx) by the same index. Currents, voltages and line-to-line labels get
        ' offsets of 5, 15 and 25 so that the three sets do not stack.
        idx = 0
        lbCmp = getCompass(rvArray(idx))

        'Label for I1
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("I1"), "I1", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        idx = 1
        lbCmp = getCompass(rvArray(idx))

        'Label for I2
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("I2"), "I2", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        idx = 2
        lbCmp = getCompass(rvArray(idx))

        'Label for I3
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("I3"), "I3", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        ' Voltage labels use a larger offset than the current labels.
        labelPos = 15
        idx = 3
        lbCmp = getCompass(rvArray(idx))

        'Label for V1
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("V1"), "V1", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        idx = 4
        lbCmp = getCompass(rvArray(idx))

        'Label for V2
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("V2"), "V2", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        idx = 5
        lbCmp = getCompass(rvArray(idx))

        'Label for V3
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("V3"), "V3", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        ' The line-to-line labels get the largest offset; they are hidden again in the series
        ' loop.
        labelPos = 25
        idx = 6
        lbCmp = getCompass(rvArray(idx))

        'Label for V1-2
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("V1-2"), "V1-2", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        idx = 7
        lbCmp = getCompass(rvArray(idx))

        'Label for V2-3
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("V2-3"), "V2-3", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        idx = 8
        lbCmp = getCompass(rvArray(idx))

        'Label for V1-3
        AddLabel(Chart, 0, idx, idx, MultiLang.Translate("V1-3"), "V1-3", lbCmp, CType(5, C1.Win.C1Chart.AlignImageEnum), C1.Win.C1Chart.RotationEnum.Rotate0, crLabels(idx), True, C1.Win.C1Chart.AttachMethodEnum.DataCoordinate, rvArray(idx), 1, labelPos, True)

        '--------------series formatting--------------'

        'solid vectors
        idx = 0
        ' Each solid series takes its legend text from the label added above, so the label and the
        ' legend stay in step.
        Do
            With phasorSeriesColl(idx)
                .Label = Chart.ChartLabels(idx).Text
                .LineStyle.Thickness = 1
                .LineStyle.Color = crLabels(idx)
                .LegendEntry = True
                .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                ' Only the first six vectors (currents and phase voltages) are shown; series 6 to
                ' 8 and their labels are hidden.
                If idx < 6 Then
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                    Chart.ChartLabels(idx).Visible = True
                Else
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                    Chart.ChartLabels(idx).Visible = False
                End If
            End With
            idx = idx + 1
        Loop While (idx <= 8)

        'dotted vectors
        idx = 9
        ' Tip series have no line and no symbol shape, so they draw nothing visible even when
        ' shown; the same cut-off hides 15 to 17.
        Do
            With phasorSeriesColl(idx)
                .Label = Chart.ChartLabels(idx - 9).Text + "_dot"
                .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.None
                .SymbolStyle.Color = crLabels(idx - 9)
                .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                .SymbolStyle.Size = 5
                .LegendEntry = False
                ' 15 is 9 + 6, which matches the six visible solid vectors.
                If idx < 15 Then
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                Else
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                End If
            End With
            idx = idx + 1
        Loop While (idx <= 17)

        'Setting up dottedline labels
        idx = 18
        ' The dotted extensions use the same cut-off at 18 + 6 = 24, and the colour of each one
        ' follows its solid vector.
        Do
            With phasorSeriesColl(idx)
                .Label = Chart.ChartLabels(idx - 18).Text + "_dottedLine"
                .LineStyle.Thickness = 1
                .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Dot
                .LineStyle.Color = crLabels(idx - 18)
                .LegendEntry = False
                .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                If idx < 24 Then
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                Else
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                End If
            End With
            idx = idx + 1
        Loop While (idx <= 26)

        '--------------radial axis formatting--------------'

        ' Left axis settings
        Yaxis1 = Chart.ChartArea.AxisY
        ' The radial axis is fixed to 0 to 1 to match the normalised radii.
        With Yaxis1
            ' Both branches end at 0 to 1, but the order of assignment differs, so that Min never
            ' rises above the current Max in between steps.
            If .Max > 0 Then
                .Min = 0
                .Max = 1
            Else
                .Max = 1
                .Min = 0
            End If
            .Thickness = 1
            .UnitMajor = 0
            .UnitMinor = 0
        End With

        '--------------circular axis formatting--------------'

        ' Bottom axis settings Angle
        Xaxis1 = Chart.ChartArea.AxisX
        ' The angular axis uses fixed tick spacing instead of automatic spacing.
        With Xaxis1
            .Thickness = 1
            .AutoMajor = False
            .AutoMinor = False
            .TickMajor = C1.Win.C1Chart.TickMarksEnum.Cross
            .TickMinor = C1.Win.C1Chart.TickMarksEnum.Cross
            ' Major ticks fall every 45 angular units and minor ticks every 15.
            .UnitMajor = 45
            .UnitMinor = 15
        End With

        rtnVal = True

        Return rtnVal

    End Function
#End Region

#Region "Analyze MCE Data"
    ''' <summary>
    ''' Copies a late-bound 3-D array, indexed by group, series and point, into the existing series
    ''' of groups 0 and 1. Then it sizes the axes from the primary group. Returns False after
    ''' reporting any exception through DisplayError.
    ''' </summary>
    Public Function GraphMCEData(Chart As C1.Win.C1Chart.C1Chart, ChGroup_Prm As Byte, Data As Object, XStart As Double, XStep As Double, TestType As Integer) As Boolean
        Try

            Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)

            Dim dataLength As Integer
            ' When TestType is 3, at most 13 points are plotted (indices 0 to 12); otherwise the
            ' full third dimension is used.
            If TestType = 3 And UBound(Data, 3) > 12 Then dataLength = 12 Else dataLength = UBound(Data, 3)
            Dim seriesCollLength As Integer

            With Chart.ChartGroups

                ' Group 1 is filled only if it already has series; otherwise only group 0 is
                ' written, so Data needs a first dimension of matching size.
                If (.Item(1).ChartData.SeriesList.Count > 0) Then seriesCollLength = 2 Else seriesCollLength = 1

                Dim idx As Integer

                For idx = 0 To seriesCollLength - 1
                    Dim idxCnt As Integer
                    ' The number of series in each group sets how many entries along Data's second
                    ' dimension are read.
                    For idxCnt = 0 To .Item(idx).ChartData.SeriesList.Count - 1
                        Dim resX(dataLength) As Single
                        Dim resY(dataLength) As Single
                        Dim idx2 As Integer

                        For idx2 = 0 To dataLength
                            ' X values are evenly spaced: with XStart 0 and XStep 0.5 the points
                            ' fall at 0, 0.5, 1.0 and so on.
                            resX(idx2) = idx2 * XStep + XStart
                            ' The element is fetched by late binding and converted to Single, so a
                            ' non-numeric element throws and is caught below.
                            resY(idx2) = CSng(Data(idx, idxCnt, idx2))
                        Next idx2

                        Dim series As C1.Win.C1Chart.ChartDataSeries = .Item(idx).ChartData.SeriesList.Item(idxCnt)
                        series.X.CopyDataIn(resX)
                        series.Y.CopyDataIn(resY)
                    Next idxCnt
                Next idx

            End With

            Dim axes As C1.Win.C1Chart.AxesCollection = Chart.ChartArea.Axes
            Dim margin As Double

            With Chart.ChartGroups(ChGroup_Prm).ChartData
                axes.Item(0).Min = 0 'we always want the X to start at zero.
                axes.Item(0).Max = .MaxX

                ' Adds 5% of the Y span above and below the data: MinY 10 and MaxY 30 give an axis
                ' of 9 to 31.
                margin = 0.05 * (.MaxY - .MinY)
                axes.Item(1).Max = .MaxY + margin
                axes.Item(1).Min = .MinY - margin
            End With

            ' Each NaN bound is replaced by 1, one at a time.
            If Double.IsNaN(axes.Item(1).Max) Then axes.Item(1).Max = 1
            If Double.IsNaN(axes.Item(1).Min) Then axes.Item(1).Min = 1

            Return True

        Catch ex As Exception
            ' All failures, from indexing Data to setting the axes, end here and report False to
            ' the caller.
            DisplayError(ex, "")
            Return False
        End Try
    End Function
#End Region

#Region "Create Color Array"
    ''' <summary>
    ''' Creates the array of colors used for power charting
    ''' </summary>
    Private Sub CreatePowerColorArray(ByRef cr() As Color)
        ' ReDim allocates ten elements, 0 to 9, and discards the caller's array; only 0 to 8 are
        ' assigned, so element 9 keeps the default Color.
        ReDim cr(9)
        cr(0) = Color.Black
        cr(1) = Color.Blue
        cr(2) = Color.DarkRed
        cr(3) = Color.DimGray
        cr(4) = Color.RoyalBlue
        cr(5) = Color.Red
        cr(6) = Color.DarkGray
        cr(7) = Color.DeepSkyBlue
        cr(8) = Color.Coral
    End Sub
#End Region

End Class
