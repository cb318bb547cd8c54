' Builds power-measurement plots on a C1Chart from flat, interleaved arrays of Double values. Each
' public function runs the same sequence: InitializeChart, AddGroups, SetGraphType, then unpacks
' displayData into one Single array per channel, copies those arrays into chart series with
' CopyDataIn, and sets the annotation, colors from CreatePowerColorArray, translated labels and
' axis limits. The time-domain plots put currents in the primary chart group and voltages in the
' secondary group returned by getchGroup_Sec. The instantaneous-power and harmonic plots fill only
' the primary group. Each function ends by returning True, and an input array that is too short
' throws on the first index past its end.
Imports C1.Win.C1Chart

Partial Public Class Charting

    ''' <summary>
    ''' Expects displayData to hold 9 values per sample, in the order V1, I1, V2, I2, V3, I3, V12,
    ''' V23, V13, for 2048 samples. That is at least 18432 elements. sampFreq, in samples per
    ''' second, only sets the time axis.
    ''' </summary>
    Public Function GraphPowerVCTimeDomain(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal DisplayData() As Double, Optional ByVal sampFreq As Single = 12288) As Boolean

        Dim noOfAxes As Integer

        'for each Pair
        Dim ii As Long
        ' Index of the secondary chart group, derived from the primary index by getchGroup_Sec. It
        ' receives the six voltage series.
        Dim ChGroup_Sec As Byte
        Dim annot As String 'holds Annotation

        annot = "VCTimeDomain"

        'Put the Group 0 in the secondary group variable
        ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)

        'Initialize the chart
        InitializeChart(Chart, "")

        'Add Groups

        AddGroups(Chart, ChGroup_Prm, 3, 6)

        'Put it in LINE Mode
        SetGraphType(Chart, "Line", 1)


        Dim SeriesCol As ChartDataSeriesCollection
        Dim SeriesCol_temp As ChartDataSeriesCollection

        ' SeriesCol addresses the primary group, which holds currents, and SeriesCol_temp
        ' addresses the secondary group, which holds voltages. Both exist only after the AddGroups
        ' call above.
        SeriesCol = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList
        SeriesCol_temp = Chart.ChartGroups.Item(ChGroup_Sec).ChartData.SeriesList

        'set up test variables
        Dim SampNo As Integer = 2048 'number of samples
        ' VB array bounds are inclusive, so each array has 2049 elements. The loop below starts at
        ' 1, so element 0 keeps its default of 0 and is copied into the series as a point at (0,
        ' 0).
        Dim MagValsI_1(SampNo) As Single 'magnitude of I_1 phasor (arb units)
        Dim MagValsI_2(SampNo) As Single 'magnitude of I_2 phasor (arb units)
        Dim MagValsI_3(SampNo) As Single 'magnitude of I_3 phasor (arb units)
        Dim MagValsV_1(SampNo) As Single 'magnitude of V_1 phasor (volt)
        Dim MagValsV_2(SampNo) As Single 'magnitude of V_2 phasor (volt)
        Dim MagValsV_3(SampNo) As Single 'magnitude of V_3 phasor (volt)
        Dim MagValsV_12(SampNo) As Single 'magnitude of V12 phasor (volt)
        Dim MagValsV_23(SampNo) As Single 'magnitude of V23 phasor (volt)
        Dim MagValsV_13(SampNo) As Single 'magnitude of V13 phasor (volt)
        Dim xVals(SampNo), zVals(SampNo) As Single 'times
        Dim ChartGroups As ChartGroups = Chart.ChartGroups

        ' Sample ii is placed at time (ii - 1) / sampFreq. With the default 12288, sample 1 sits
        ' at 0 s, sample 2 at about 81.4 µs and sample 2048 at about 0.1666 s.
        For ii = 1 To 2048
            'set the sample times
            xVals(ii) = (ii - 1) / sampFreq
            zVals(ii) = (ii - 1) / sampFreq

            ' Each sample starts at (ii - 1) * 9 in displayData. For ii = 2 the base is 9, so V1
            ' is read from 9, I1 from 10, and so on up to V13 at 17.
            MagValsV_1(ii) = CSng(DisplayData((ii - 1) * 9))
            MagValsI_1(ii) = CSng(DisplayData((ii - 1) * 9 + 1))
            MagValsV_2(ii) = CSng(DisplayData((ii - 1) * 9 + 2))
            MagValsI_2(ii) = CSng(DisplayData((ii - 1) * 9 + 3))
            MagValsV_3(ii) = CSng(DisplayData((ii - 1) * 9 + 4))
            MagValsI_3(ii) = CSng(DisplayData((ii - 1) * 9 + 5))
            MagValsV_12(ii) = CSng(DisplayData((ii - 1) * 9 + 6))
            MagValsV_23(ii) = CSng(DisplayData((ii - 1) * 9 + 7))
            MagValsV_13(ii) = CSng(DisplayData((ii - 1) * 9 + 8))
        Next

        ' Series indices 0 to 2 in the primary group and 0 to 5 in the secondary group match the 3
        ' and 6 passed to AddGroups. Adding series here would also need a change to that call.
        SeriesCol.Item(0).X.CopyDataIn(zVals)
        SeriesCol.Item(0).Y.CopyDataIn(MagValsI_1)
        SeriesCol.Item(1).X.CopyDataIn(zVals)
        SeriesCol.Item(1).Y.CopyDataIn(MagValsI_2)
        SeriesCol.Item(2).X.CopyDataIn(zVals)
        SeriesCol.Item(2).Y.CopyDataIn(MagValsI_3)

        SeriesCol_temp.Item(0).X.CopyDataIn(xVals)
        SeriesCol_temp.Item(0).Y.CopyDataIn(MagValsV_1)
        SeriesCol_temp.Item(1).X.CopyDataIn(xVals)
        SeriesCol_temp.Item(1).Y.CopyDataIn(MagValsV_2)
        SeriesCol_temp.Item(2).X.CopyDataIn(xVals)
        SeriesCol_temp.Item(2).Y.CopyDataIn(MagValsV_3)
        SeriesCol_temp.Item(3).X.CopyDataIn(xVals)
        SeriesCol_temp.Item(3).Y.CopyDataIn(MagValsV_12)
        SeriesCol_temp.Item(4).X.CopyDataIn(xVals)
        SeriesCol_temp.Item(4).Y.CopyDataIn(MagValsV_23)
        SeriesCol_temp.Item(5).X.CopyDataIn(xVals)
        SeriesCol_temp.Item(5).Y.CopyDataIn(MagValsV_13)

        ChartGroups = Nothing

        noOfAxes = 2
        'Add Annotation
        SetAnnotation(Chart, annot, ChGroup_Prm)

        'Set both Groups to XY plots
        Chart.ChartGroups.Item(0).ChartType = Chart2DTypeEnum.XYPlot

        Chart.ChartGroups.Item(1).ChartType = Chart2DTypeEnum.XYPlot

        'grab the power color array
        Dim PowerColor(8) As Color
        ' PowerColor(8) gives nine colors, indices 0 to 8. Currents take colors 0 to 2 and
        ' voltages take colors 3 to 8, so every channel keeps the same color across these plots.
        CreatePowerColorArray(PowerColor)

        'Group Zero
        With SeriesCol
            'set the DATA Format
            .Item(0).Display = SeriesDisplayEnum.Show
            .Item(1).Display = SeriesDisplayEnum.Show
            .Item(2).Display = SeriesDisplayEnum.Show
            'Set Colors to Phases
            .Item(0).LineStyle.Color = PowerColor(0)
            .Item(1).LineStyle.Color = PowerColor(1)
            .Item(2).LineStyle.Color = PowerColor(2)
            'Set the Legend
            .Item(0).Label = Global.belmemex.util.MultiLang.Translate("I 1")
            .Item(1).Label = Global.belmemex.util.MultiLang.Translate("I 2")
            .Item(2).Label = Global.belmemex.util.MultiLang.Translate("I 3")

            .Item(0).LegendEntry = True
            .Item(1).LegendEntry = True
            .Item(2).LegendEntry = True
        End With

        'Group One
        With SeriesCol_temp
            'set the DATA Format
            .Item(0).Display = SeriesDisplayEnum.Show
            .Item(1).Display = SeriesDisplayEnum.Show
            .Item(2).Display = SeriesDisplayEnum.Show
            ' Line-to-line voltages are loaded but start hidden. Their legend entries are still
            ' set below, so they stay listed in the legend.
            .Item(3).Display = SeriesDisplayEnum.Hide
            .Item(4).Display = SeriesDisplayEnum.Hide
            .Item(5).Display = SeriesDisplayEnum.Hide
            'Set Colors to Phases
            .Item(0).LineStyle.Color = PowerColor(3)
            .Item(1).LineStyle.Color = PowerColor(4)
            .Item(2).LineStyle.Color = PowerColor(5)
            .Item(3).LineStyle.Color = PowerColor(6)
            .Item(4).LineStyle.Color = PowerColor(7)
            .Item(5).LineStyle.Color = PowerColor(8)
            'Set the Legend
            .Item(0).Label = Global.belmemex.util.MultiLang.Translate("V 1")
            .Item(1).Label = Global.belmemex.util.MultiLang.Translate("V 2")
            .Item(2).Label = Global.belmemex.util.MultiLang.Translate("V 3")
            .Item(3).Label = Global.belmemex.util.MultiLang.Translate("V 1-2")
            .Item(4).Label = Global.belmemex.util.MultiLang.Translate("V 2-3")
            .Item(5).Label = Global.belmemex.util.MultiLang.Translate("V 1-3")
            .Item(0).LegendEntry = True
            .Item(1).LegendEntry = True
            .Item(2).LegendEntry = True
            .Item(3).LegendEntry = True
            .Item(4).LegendEntry = True
            .Item(5).LegendEntry = True
        End With

        With Chart.ChartArea
            .AxisX.Min = 0
            ' The X axis spans the 2048 sample periods. With the default rate that is 2048 / 12288
            ' ≈ 0.1667 s.
            .AxisX.Max = (2048 / sampFreq)
        End With

        Dim varAxes As AxesCollection
        Dim varChartGroups As ChartGroups
        varAxes = Chart.ChartArea.Axes
        varChartGroups = Chart.ChartGroups
        ' Axes(1) and Axes(2) are the Y and Y2 axes. Each gets the Y extents of the matching
        ' group, which are read after the data was copied in so they reflect the new values.
        Call CenterAxisOnZero(varAxes(1), varChartGroups(0).ChartData.MaxY, varChartGroups(0).ChartData.MinY)
        Call CenterAxisOnZero(varAxes(2), varChartGroups(1).ChartData.MaxY, varChartGroups(1).ChartData.MinY)
        Return True

    End Function
    ''' <summary>
    ''' Reads the same 9-values-per-sample layout as GraphPowerVCTimeDomain but uses only offsets 0,
    ''' 1 and 3. The value at offset 0 becomes one voltage series in the secondary group, and the
    ''' values at offsets 1 and 3 become two current series in the primary group. The sample rate is
    ''' fixed inside the function and the annotation text is shared with the VC time-domain plot.
    ''' </summary>
    Public Function GraphDCPowerTimeDomain(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal displayData() As Double) As Boolean

        Dim noOfAxes As Integer

        'for each Pair
        Dim ii As Long
        Dim ChGroup_Sec As Byte
        Dim annot As String 'holds Annotation

        annot = "VCTimeDomain"

        'Put the Group 0 in the secondary group variable
        ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)

        'Initialize the chart
        InitializeChart(Chart, "")

        'Add Groups

        AddGroups(Chart, ChGroup_Prm, 2, 1)

        'Put it in LINE Mode
        SetGraphType(Chart, "Line", 1)

        'set up the Series Collection
        Dim SeriesCol As ChartDataSeriesCollection
        Dim SeriesCol_temp As ChartDataSeriesCollection

        SeriesCol = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList
        SeriesCol_temp = Chart.ChartGroups.Item(ChGroup_Sec).ChartData.SeriesList

        'set up test variables
        Dim SampNo As Integer = 2048 'number of samples
        Dim MagValsI_12(SampNo) As Single 'magnitude of I_1 phasor (arb units)
        Dim MagValsI_32(SampNo) As Single 'magnitude of I_2 phasor (arb units)
        Dim MagValsV_12(SampNo) As Single 'magnitude of V_1 phasor (volt)
        Dim xVals(SampNo) As Single 'times
        Dim zVals(SampNo) As Single 'times
        Dim ChartGroups As ChartGroups = Chart.ChartGroups

        ' Time uses the fixed divisor 12288.03. Sample 2 lands at about 81.4 µs and sample 2048 at
        ' about 0.1666 s. The X-axis maximum below uses the same divisor, so the two must change
        ' together.
        For ii = 1 To 2048
            'time
            zVals(ii) = CSng(((ii) - 1) / (12288.03))
            xVals(ii) = CSng(((ii) - 1) / (12288.03))

            ' Offsets 2 and 4 to 8 of each 9-value block are skipped. For ii = 3 the reads come
            ' from indices 18, 19 and 21.
            MagValsV_12(ii) = CSng(displayData(0 + (ii - 1) * 9))
            MagValsI_12(ii) = CSng(displayData(1 + (ii - 1) * 9))
            MagValsI_32(ii) = CSng(displayData(3 + (ii - 1) * 9))
        Next

        ' Primary series 0 and 1 and secondary series 0 match the 2 and 1 passed to AddGroups.
        SeriesCol.Item(0).X.CopyDataIn(xVals)
        SeriesCol.Item(0).Y.CopyDataIn(MagValsI_12)
        SeriesCol.Item(1).X.CopyDataIn(xVals)
        SeriesCol.Item(1).Y.CopyDataIn(MagValsI_32)

        SeriesCol_temp.Item(0).X.CopyDataIn(zVals)
        SeriesCol_temp.Item(0).Y.CopyDataIn(MagValsV_12)

        ChartGroups = Nothing

        noOfAxes = 2
        'Add Annotation
        SetAnnotation(Chart, annot, ChGroup_Prm)

        'Set both Groups to XY plots
        Chart.ChartGroups.Item(0).ChartType = Chart2DTypeEnum.XYPlot

        Chart.ChartGroups.Item(1).ChartType = Chart2DTypeEnum.XYPlot

        'grab the power color array
        Dim PowerColor(8) As Color
        CreatePowerColorArray(PowerColor)

        'Group Zero
        With SeriesCol.Item(0)
            'set the DATA Format, Color and Legend
            .Display = SeriesDisplayEnum.Show
            ' The voltage uses PowerColor(3) rather than the next free index, so it matches the V
            ' 1 color in GraphPowerVCTimeDomain. Color 2 is left unused here.
            .LineStyle.Color = PowerColor(0)
            .Label = Global.belmemex.util.MultiLang.Translate("I 1")
            .LegendEntry = True
        End With
        With SeriesCol.Item(1)
            .Display = SeriesDisplayEnum.Show
            .LineStyle.Color = PowerColor(1)
            .Label = Global.belmemex.util.MultiLang.Translate("I 2")
            .LegendEntry = True
        End With
        'Group One
        With SeriesCol_temp.Item(0)
            'set the DATA Format, Color and Legend
            .Display = SeriesDisplayEnum.Show
            .LineStyle.Color = PowerColor(3)
            .Label = Global.belmemex.util.MultiLang.Translate("V 1")
            .LegendEntry = True
        End With


        With Chart.ChartArea
            'Temporary set to better visualize the graph.
            .AxisX.Min = (0.0)
            .AxisX.Max = (2048 / 12288.03)
        End With

        Dim varAxes As AxesCollection
        Dim varChartGroups As ChartGroups
        varAxes = Chart.ChartArea.Axes
        varChartGroups = Chart.ChartGroups
        ' The Y axis gets the current group's extents and the Y2 axis gets the voltage group's
        ' extents.
        Call CenterAxisOnZero(varAxes(1), varChartGroups(0).ChartData.MaxY, varChartGroups(0).ChartData.MinY)
        Call CenterAxisOnZero(varAxes(2), varChartGroups(1).ChartData.MaxY, varChartGroups(1).ChartData.MinY)
        Return True

    End Function

    ''' <summary>
    ''' Expects displayData to hold 3 values per sample, one per phase. sampleNumber - 1 samples are
    ''' read, so the array needs at least 3 * (sampleNumber - 1) elements. For example, sampleNumber
    ''' = 2048 gives SampNo = 2046 and 2047 points, and the last index read is 6140.
    ''' </summary>
    Public Function GraphPowerInstantaneousPower(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal displayData() As Double, ByVal sampleNumber As Long, ByVal sampleFrequency As Single) As Boolean

        Dim noOfAxes As Integer

        'for each Pair
        Dim ii As Long
        Dim ChGroup_Sec As Byte
        Dim annot As String 'holds Annotation


        annot = "InstantPower"

        'Put the Group 0 in the secondary group variable
        ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)

        'Initialize the chart
        InitializeChart(Chart, "")

        'Add Groups

        AddGroups(Chart, ChGroup_Prm, 3, 0)

        'Put it in XY plot Mode
        SetGraphType(Chart, "XYPLOT", 1)


        Dim SeriesCol As ChartDataSeriesCollection


        SeriesCol = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList


        'set up test variables
        Dim SampNo As Integer = sampleNumber - 2 'number of samples
        Dim xVals(SampNo) As Single 'times
        Dim Pow1(SampNo), Pow2(SampNo), Pow3(SampNo) As Single
        Dim ChartGroups As ChartGroups = Chart.ChartGroups

        ' Unlike the time-domain plots, the loop starts at 0, so point ii is at time ii /
        ' sampleFrequency and the first sample is at 0 s.
        For ii = 0 To SampNo

            xVals(ii) = ii / sampleFrequency
            Pow1(ii) = displayData(ii * 3)
            Pow2(ii) = displayData(ii * 3 + 1)
            Pow3(ii) = displayData(ii * 3 + 2)

        Next
        SeriesCol.Item(0).X.CopyDataIn(xVals)
        SeriesCol.Item(0).Y.CopyDataIn(Pow1)
        SeriesCol.Item(1).X.CopyDataIn(xVals)
        SeriesCol.Item(1).Y.CopyDataIn(Pow2)
        SeriesCol.Item(2).X.CopyDataIn(xVals)
        SeriesCol.Item(2).Y.CopyDataIn(Pow3)
        ChartGroups = Nothing

        noOfAxes = 2
        'Add Annotation
        SetAnnotation(Chart, annot, ChGroup_Prm)

        'grab the power color array
        Dim PowerColor(8) As Color
        CreatePowerColorArray(PowerColor)

        'Group One
        With SeriesCol.Item(0)
            'set the DATA Format, Color and Legend
            .Display = SeriesDisplayEnum.Show
            .LineStyle.Color = PowerColor(0)
            .Label = Global.belmemex.util.MultiLang.Translate("Phase 1")
            .LegendEntry = True
        End With
        With SeriesCol.Item(1)
            .Display = SeriesDisplayEnum.Show
            .LineStyle.Color = PowerColor(1)
            .Label = Global.belmemex.util.MultiLang.Translate("Phase 2")
            .LegendEntry = True
        End With
        With SeriesCol.Item(2)
            .Display = SeriesDisplayEnum.Show
            .LineStyle.Color = PowerColor(2)
            .Label = Global.belmemex.util.MultiLang.Translate("Phase 3")
            .LegendEntry = True
        End With

        ' Both axes are fitted to the data extents. The Y axis index is ChGroup_Prm + 1, so a
        ' primary group of 0 sets Axes(1) (Y) and a primary group of 1 sets Axes(2) (Y2).
        Dim chartAxes As AxesCollection = Chart.ChartArea.Axes
        With Chart.ChartGroups(ChGroup_Prm).ChartData
            chartAxes(0).Min = .MinX
            chartAxes(0).Max = .MaxX
            chartAxes(ChGroup_Prm + 1).Min = .MinY
            chartAxes(ChGroup_Prm + 1).Max = .MaxY
        End With

        Return True

    End Function
    ''' <summary>
    ''' Expects 3 values per harmonic order, one per phase, for orders 0 to 24. That is at least 75
    ''' elements. A fourth series holds the sum of the three phases.
    ''' </summary>
    Public Function GraphPowerHarmonics(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal displayData() As Double) As Boolean

        Dim noOfAxes As Integer

        'for each Pair
        Dim ii As Long
        Dim ChGroup_Sec As Byte
        Dim annot As String 'holds Annotation

        annot = "PowerHarmonics"

        'Put the Group 0 in the secondary group variable
        ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)

        'Initialize the chart
        InitializeChart(Chart, Global.belmemex.util.MultiLang.Translate("Power (kW)"))

        'Add Groups

        AddGroups(Chart, ChGroup_Prm, 4, 0)

        'Put it in BAR Mode
        SetGraphType(Chart, "Bar", 1)


        Dim SeriesCol As ChartDataSeriesCollection

        SeriesCol = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList

        'set up test variables
        Dim SampNo As Integer = 26 'number of points
        ' Each array has 27 elements. Indices 0 to 24 hold orders 0 to 24, and indices 25 and 26
        ' are used only as padding points after the loop.
        Dim MagValsP_1(SampNo) As Single
        Dim MagValsP_2(SampNo) As Single
        Dim MagValsP_3(SampNo) As Single
        Dim MagValsP_Total(SampNo) As Single
        Dim xVals(SampNo) As Single 'times
        Dim ChartGroups As ChartGroups = Chart.ChartGroups

        ' The loop stops at SampNo - 2 = 24. The last reads are indices 72, 73 and 74.
        For ii = 0 To SampNo - 2 Step 1

            'harmonic order
            xVals(ii) = CSng(ii)

            MagValsP_1(ii) = CSng(displayData(0 + ii * 3))
            MagValsP_2(ii) = CSng(displayData(1 + ii * 3))
            MagValsP_3(ii) = CSng(displayData(2 + ii * 3))
            ' The total is summed from the values already converted to Single, not from the Double
            ' inputs.
            MagValsP_Total(ii) = MagValsP_1(ii) + MagValsP_2(ii) + MagValsP_3(ii)

        Next

        ' Padding points at -0.5 and 24.5 carry a Y of 0. They stretch the data's X range half a
        ' unit beyond the first and last order, so the end bars are not cut off.
        xVals(25) = CSng(-0.5)
        xVals(26) = CSng(24.5)

        SeriesCol.Item(0).X.CopyDataIn(xVals)
        SeriesCol.Item(0).Y.CopyDataIn(MagValsP_1)
        SeriesCol.Item(1).X.CopyDataIn(xVals)
        SeriesCol.Item(1).Y.CopyDataIn(MagValsP_2)
        SeriesCol.Item(2).X.CopyDataIn(xVals)
        SeriesCol.Item(2).Y.CopyDataIn(MagValsP_3)
        SeriesCol.Item(3).X.CopyDataIn(xVals)
        SeriesCol.Item(3).Y.CopyDataIn(MagValsP_Total)

        ChartGroups = Nothing

        noOfAxes = 2
        'Add Annotation
        SetAnnotation(Chart, annot, ChGroup_Prm)

        'Set both Groups to bars
        Chart.ChartGroups.Item(0).ChartType = Chart2DTypeEnum.Bar

        Chart.ChartGroups.Item(1).ChartType = Chart2DTypeEnum.Bar

        'grab the power color array
        Dim PowerColor(8) As Color
        CreatePowerColorArray(PowerColor)

        'Group Zero
        With SeriesCol
            'set the DATA Format
            .Item(0).Display = SeriesDisplayEnum.Show
            .Item(0).LineStyle.Color = PowerColor(0)
            .Item(0).Label = Global.belmemex.util.MultiLang.Translate("Phase 1")
            .Item(0).LegendEntry = True
            .Item(1).Display = SeriesDisplayEnum.Show
            .Item(1).LineStyle.Color = PowerColor(1)
            .Item(1).Label = Global.belmemex.util.MultiLang.Translate("Phase 2")
            .Item(1).LegendEntry = True
            .Item(2).Display = SeriesDisplayEnum.Show
            .Item(2).LineStyle.Color = PowerColor(2)
            .Item(2).Label = Global.belmemex.util.MultiLang.Translate("Phase 3")
            .Item(2).LegendEntry = True
            .Item(3).Display = SeriesDisplayEnum.Show
            .Item(3).LineStyle.Color = PowerColor(3)
            .Item(3).Label = Global.belmemex.util.MultiLang.Translate("Total")
            .Item(3).LegendEntry = True
        End With

        Return True

    End Function

    ''' <summary>
    ''' Expects 9 values per harmonic order in the same channel order as the time-domain layout,
    ''' with orders up to 50. At least 459 elements are needed, and the block for order 0 (indices 0
    ''' to 8) is never read.
    ''' </summary>
    Public Function GraphPowerVCHarmonics(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal displayData() As Double) As Boolean

        Dim noOfAxes As Integer

        'for each Pair
        Dim ii As Long
        Dim ChGroup_Sec As Byte
        Dim annot As String 'holds Annotation

        annot = "VCHarmonics"

        'Put the Group 0 in the secondary group variable
        ChGroup_Sec = getchGroup_Sec(ChGroup_Prm)

        'Initialize the chart
        InitializeChart(Chart, Global.belmemex.util.MultiLang.Translate("Voltage and Current (dB)"))

        'Add Groups

        AddGroups(Chart, ChGroup_Prm, 9, 0)

        'Put it in BAR Mode
        SetGraphType(Chart, "Bar", 1)


        Dim SeriesCol As ChartDataSeriesCollection

        SeriesCol = Chart.ChartGroups.Item(ChGroup_Prm).ChartData.SeriesList

        'set up test variables
        Dim SampNo As Integer = 52 'number of points
        ' Each array has 53 elements. Index 0 stays 0, indices 1 to 50 hold orders 1 to 50, and
        ' indices 51 and 52 are padding.
        Dim MagValsI_1(SampNo) As Single 'magnitude of I_1 phasor (arb units)
        Dim MagValsI_2(SampNo) As Single 'magnitude of I_2 phasor (arb units)
        Dim MagValsI_3(SampNo) As Single 'magnitude of I_3 phasor (arb units)
        Dim MagValsV_1(SampNo) As Single 'magnitude of V_1 phasor (volt)
        Dim MagValsV_2(SampNo) As Single 'magnitude of V_2 phasor (volt)
        Dim MagValsV_3(SampNo) As Single 'magnitude of V_3 phasor (volt)
        Dim MagValsV_12(SampNo) As Single 'magnitude of V12 phasor (volt)
        Dim MagValsV_23(SampNo) As Single 'magnitude of V23 phasor (volt)
        Dim MagValsV_13(SampNo) As Single 'magnitude of V13 phasor (volt)
        Dim xVals(SampNo) As Single 'times
        Dim ChartGroups As ChartGroups = Chart.ChartGroups

        ' Order 1 must be stored before any higher order, because every later order divides by the
        ' value stored at index 1. The ascending loop guarantees this.
        For ii = 1 To SampNo - 2 Step 1

            'harmonic order
            xVals(ii) = CSng(ii)

            'divide by the first order as a percentage
            If (ii > 1) Then

                ' Orders 2 to 50 become percentages of the channel's order-1 value. For example, a
                ' fundamental of 230 and a reading of 6.9 at order 3 gives 6.9 / 230 * 100 = 3. A
                ' zero fundamental gives Infinity or NaN rather than an exception, because the
                ' division is in Double.
                MagValsV_1(ii) = CSng(displayData(0 + ii * 9) / MagValsV_1(1) * 100)
                MagValsI_1(ii) = CSng(displayData(1 + ii * 9) / MagValsI_1(1) * 100)
                MagValsV_2(ii) = CSng(displayData(2 + ii * 9) / MagValsV_2(1) * 100)
                MagValsI_2(ii) = CSng(displayData(3 + ii * 9) / MagValsI_2(1) * 100)
                MagValsV_3(ii) = CSng(displayData(4 + ii * 9) / MagValsV_3(1) * 100)
                MagValsI_3(ii) = CSng(displayData(5 + ii * 9) / MagValsI_3(1) * 100)
                MagValsV_12(ii) = CSng(displayData(6 + ii * 9) / MagValsV_12(1) * 100)
                MagValsV_23(ii) = CSng(displayData(7 + ii * 9) / MagValsV_23(1) * 100)
                MagValsV_13(ii) = CSng(displayData(8 + ii * 9) / MagValsV_13(1) * 100)

            Else

                ' Order 1 is stored unscaled here so it can serve as the divisor for the higher
                ' orders.
                MagValsV_1(ii) = CSng(displayData(0 + ii * 9))
                MagValsI_1(ii) = CSng(displayData(1 + ii * 9))
                MagValsV_2(ii) = CSng(displayData(2 + ii * 9))
                MagValsI_2(ii) = CSng(displayData(3 + ii * 9))
                MagValsV_3(ii) = CSng(displayData(4 + ii * 9))
                MagValsI_3(ii) = CSng(displayData(5 + ii * 9))
                MagValsV_12(ii) = CSng(displayData(6 + ii * 9))
                MagValsV_23(ii) = CSng(displayData(7 + ii * 9))
                MagValsV_13(ii) = CSng(displayData(8 + ii * 9))

            End If


        Next

        ' Padding points at 1.5 and 50.5 with a Y of 0 extend the data's X range half a unit past
        ' order 50. Index 0 adds a further zero point at x = 0.
        xVals(51) = CSng(1.5)
        xVals(52) = CSng(50.5)
        'divide the dc by 10,000 to make to microamps
        MagValsI_1(1) = MagValsI_1(1) / 10000
        MagValsI_2(1) = MagValsI_2(1) / 10000
        MagValsI_3(1) = MagValsI_3(1) / 10000
        MagValsV_1(1) = MagValsV_1(1) / 10000
        MagValsV_2(1) = MagValsV_2(1) / 10000
        MagValsV_3(1) = MagValsV_3(1) / 10000
        MagValsV_12(1) = MagValsV_12(1) / 10000
        MagValsV_23(1) = MagValsV_23(1) / 10000
        MagValsV_13(1) = MagValsV_13(1) / 10000

        ' All nine channels go into the primary group, which matches the 9 passed to AddGroups.
        ' Currents are series 0 to 2 and voltages are 3 to 8, and each series uses the color of
        ' the same index.
        SeriesCol.Item(0).X.CopyDataIn(xVals)
        SeriesCol.Item(0).Y.CopyDataIn(MagValsI_1)
        SeriesCol.Item(1).X.CopyDataIn(xVals)
        SeriesCol.Item(1).Y.CopyDataIn(MagValsI_2)
        SeriesCol.Item(2).X.CopyDataIn(xVals)
        SeriesCol.Item(2).Y.CopyDataIn(MagValsI_3)
        SeriesCol.Item(3).X.CopyDataIn(xVals)
        SeriesCol.Item(3).Y.CopyDataIn(MagValsV_1)
        SeriesCol.Item(4).X.CopyDataIn(xVals)
        SeriesCol.Item(4).Y.CopyDataIn(MagValsV_2)
        SeriesCol.Item(5).X.CopyDataIn(xVals)
        SeriesCol.Item(5).Y.CopyDataIn(MagValsV_3)
        SeriesCol.Item(6).X.CopyDataIn(xVals)
        SeriesCol.Item(6).Y.CopyDataIn(MagValsV_12)
        SeriesCol.Item(7).X.CopyDataIn(xVals)
        SeriesCol.Item(7).Y.CopyDataIn(MagValsV_23)
        SeriesCol.Item(8).X.CopyDataIn(xVals)
        SeriesCol.Item(8).Y.CopyDataIn(MagValsV_13)

        ChartGroups = Nothing

        noOfAxes = 2
        'Add Annotation
        SetAnnotation(Chart, annot, ChGroup_Prm)

        'Set both Groups to bars
        Chart.ChartGroups.Item(0).ChartType = Chart2DTypeEnum.Bar

        Chart.ChartGroups.Item(1).ChartType = Chart2DTypeEnum.Bar

        'grab the power color array
        Dim PowerColor(8) As Color
        CreatePowerColorArray(PowerColor)

        'Group Zero
        With SeriesCol
            'set the DATA Format
            .Item(0).Display = SeriesDisplayEnum.Show
            .Item(0).LineStyle.Color = PowerColor(0)
            .Item(0).Label = Global.belmemex.util.MultiLang.Translate("I 1")
            .Item(1).Display = SeriesDisplayEnum.Show
            .Item(1).LineStyle.Color = PowerColor(1)
            .Item(1).Label = Global.belmemex.util.MultiLang.Translate("I 2")
            .Item(2).Display = SeriesDisplayEnum.Show
            .Item(2).LineStyle.Color = PowerColor(2)
            .Item(2).Label = Global.belmemex.util.MultiLang.Translate("I 3")
            .Item(3).Display = SeriesDisplayEnum.Show
            .Item(3).LineStyle.Color = PowerColor(3)
            .Item(3).Label = Global.belmemex.util.MultiLang.Translate("V 1")
            .Item(4).Display = SeriesDisplayEnum.Show
            .Item(4).LineStyle.Color = PowerColor(4)
            .Item(4).Label = Global.belmemex.util.MultiLang.Translate("V 2")
            .Item(5).Display = SeriesDisplayEnum.Show
            .Item(5).LineStyle.Color = PowerColor(5)
            .Item(5).Label = Global.belmemex.util.MultiLang.Translate("V 3")
            ' Line-to-line voltages start hidden, as in the time-domain plot, but keep legend
            ' entries.
            .Item(6).Display = SeriesDisplayEnum.Hide
            .Item(6).LineStyle.Color = PowerColor(6)
            .Item(6).Label = Global.belmemex.util.MultiLang.Translate("V 1-2")
            .Item(7).Display = SeriesDisplayEnum.Hide
            .Item(7).LineStyle.Color = PowerColor(7)
            .Item(7).Label = Global.belmemex.util.MultiLang.Translate("V 2-3")
            .Item(8).Display = SeriesDisplayEnum.Hide
            .Item(8).LineStyle.Color = PowerColor(8)
            .Item(8).Label = Global.belmemex.util.MultiLang.Translate("V 1-3")

            .Item(0).LegendEntry = True
            .Item(1).LegendEntry = True
            .Item(2).LegendEntry = True
            .Item(3).LegendEntry = True
            .Item(4).LegendEntry = True
            .Item(5).LegendEntry = True
            .Item(6).LegendEntry = True
            .Item(7).LegendEntry = True
            .Item(8).LegendEntry = True
        End With

        ' No axis limits are set here, unlike in the time-domain and instantaneous-power plots.
        Return True

    End Function


End Class
