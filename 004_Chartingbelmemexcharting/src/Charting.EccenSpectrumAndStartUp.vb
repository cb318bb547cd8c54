' Plots the EccenSpectrum view and the StartUp waveform onto a C1Chart group, and sets up the
' chart series that serve as cursors and peak overlays. GraphEccenSpectrum loads three spectra
' into series 0-2 and three horizontal reference lines into series 3-5, then styles them and fits
' the axes. AddEccenPeaks reads series 0-2 back and writes filtered copies into series 6-17.
' InitializeCursors fills two-point series for hidden vertical and horizontal marker lines.
' GraphStartUp builds a time axis from the sample index and fits the axes with a computed X
' minimum. Each plotting routine first calls InitializeChart, AddGroups and SetGraphType, and then
' writes series data by index.
Option Strict Off
Option Explicit On

Imports C1.Win.C1Chart
Imports util.Maths
Imports System.Math

Imports util
Imports util.interop
Imports belmemex.api
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports MultiLang = belmemex.util.MultiLang

Partial Public Class Charting

    ''' <summary>
    ''' Expects PointData to have rows 0-3: row 0 holds frequencies and rows 1-3 hold the three
    ''' spectra, with columns as points. Series 0-5 of the group are written by index, so the group
    ''' must hold at least six series. Returns True whenever it completes.
    ''' </summary>
    Public Function GraphEccenSpectrum(ByRef Chart As C1Chart, ByVal ChGroup_Prm As Byte, _
                                       ByVal SampNum As Long, ByVal SampFreq As Single, _
                                       ByVal PointData(,) As Double, ByVal mean As Single, _
                                       ByVal std As Single, ByRef ChartDataMax As Single, _
                                       ByRef ChartDataMin As Single, _
                                       Optional ByVal WindowsFunction As Integer = 6) _
                                       As Boolean

        'Variable Declarations
        'Counter for For loop
        Dim lCount As Long
        Dim G As Single
        Dim Sec2 As Byte
        Dim Title As String

        Dim co As AxesCollection
        Dim cd As ChartData
        Dim Series As ChartDataSeriesCollection
        Dim Sers As ChartDataSeries
        Dim i As Integer

        Title = "EccenSpectrum"

        Sec2 = getchGroup_Sec(ChGroup_Prm)

        'Prepare the chart for graphing
        InitializeChart(Chart, "")
        AddGroups(Chart, ChGroup_Prm, 7, 0)
        SetGraphType(Chart, "Line", 1)

        ' The upper bound of the column dimension sets the point count, so every spectrum shares
        ' the frequency array Freq.
        Dim UbX As Long = PointData.GetUpperBound(1)
        Dim Freq(UbX), Spec1(UbX), Spec2(UbX), Spec3(UbX) As Double

        With Chart.ChartGroups.Group(ChGroup_Prm)
            For lCount = 0 To UbX
                Freq(lCount) = PointData(0, lCount)
                Spec1(lCount) = PointData(1, lCount)
                Spec2(lCount) = PointData(2, lCount)
                Spec3(lCount) = PointData(3, lCount)
            Next lCount
            ' All three spectra share the same X values. Each is copied in as its own array.
            .ChartData.SeriesList(0).X.CopyDataIn(Freq)
            .ChartData.SeriesList(0).Y.CopyDataIn(Spec1)
            .ChartData.SeriesList(1).X.CopyDataIn(Freq)
            .ChartData.SeriesList(1).Y.CopyDataIn(Spec2)
            .ChartData.SeriesList(2).X.CopyDataIn(Freq)
            .ChartData.SeriesList(2).Y.CopyDataIn(Spec3)
        End With

        ' These values are read before the reference lines are added, so the range reported to the
        ' caller is the X span of the spectra alone.
        ChartDataMax = Chart.ChartGroups(ChGroup_Prm).ChartData.MaxX
        ChartDataMin = Chart.ChartGroups(ChGroup_Prm).ChartData.MinX

        'Now the Sample rate sets of symbols
        'or WindowLines

        ReDim Freq(1)
        ReDim Spec1(1), Spec2(1), Spec3(1)

        ' The reference lines run from the first frequency bin to half the sample rate. For
        ' example, with SampFreq 1000 and SampNum 1024 they run from about 0.977 to 512 × 0.977 =
        ' 500.
        Freq(0) = SampFreq / SampNum
        Freq(1) = ((SampNum / 2) * (SampFreq / SampNum))
        G = mean + std
        ' The three levels sit at mean+std+20, mean+std+15 and mean+std. With mean 10 and std 5
        ' the lines fall at 35, 30 and 15.
        Spec1(0) = (mean + std) + 20
        Spec1(1) = (mean + std) + 20
        Spec2(0) = (mean + std) + 15
        Spec2(1) = (mean + std) + 15
        Spec3(0) = mean + std
        Spec3(1) = mean + std

        With Chart.ChartGroups.Group(ChGroup_Prm).ChartData
            .SeriesList(3).X.CopyDataIn(Freq)
            .SeriesList(3).Y.CopyDataIn(Spec1)
            .SeriesList(4).X.CopyDataIn(Freq)
            .SeriesList(4).Y.CopyDataIn(Spec2)
            .SeriesList(5).X.CopyDataIn(Freq)
            .SeriesList(5).Y.CopyDataIn(Spec3)
        End With

        'Set the Annotation for this chart

        SetAnnotation(Chart, Title, ChGroup_Prm)
        ' The loop gives all six series the same solid, one-pixel, symbol-free style. The blocks
        ' that follow then set labels, colours and legend entries for each series.
        Series = Chart.ChartGroups.Group(ChGroup_Prm).ChartData.SeriesList
        For i = 0 To 5
            Sers = Series.Item(i)
            Sers.Display = SeriesDisplayEnum.Show
            Sers.SymbolStyle.Shape = SymbolShapeEnum.None
            Sers.LineStyle.Pattern = LinePatternEnum.Solid
            Sers.LineStyle.Thickness = 1
        Next i

        With Series.Item(0)
            .Label = MultiLang.Translate("I1")
            .LegendEntry = True
            .LineStyle.Color = Color.Black
            .Display = SeriesDisplayEnum.Show
        End With
        With Series.Item(1)
            .Label = MultiLang.Translate("I2")
            .LegendEntry = True
            .LineStyle.Color = Color.Blue
            .Display = SeriesDisplayEnum.Show
        End With
        With Series.Item(2)
            .Label = MultiLang.Translate("I3")
            .LegendEntry = True
            .LineStyle.Color = Color.Red
            .Display = SeriesDisplayEnum.Show
        End With
        With Series.Item(3)
            .Label = MultiLang.Translate("AlarmLine")
            .LegendEntry = False
            .LineStyle.Color = Color.Red
            .Display = SeriesDisplayEnum.Show
        End With
        With Series.Item(4)
            .Label = MultiLang.Translate("AlertLine")
            .LegendEntry = False
            .LineStyle.Color = Color.Yellow
            .Display = SeriesDisplayEnum.Show
        End With
        ' Series 5, the mean+std line, is filled with data but excluded from display, so by
        ' default only the +20 and +15 lines are drawn.
        With Series.Item(5)
            .Label = MultiLang.Translate("BlueLine")
            .LegendEntry = False
            .LineStyle.Color = Color.Blue
            .Display = SeriesDisplayEnum.Exclude

        End With

        co = Chart.ChartArea.Axes
        cd = Chart.ChartGroups(ChGroup_Prm).ChartData

        ' The axes are fitted to the group's data with no fixed limits. MatchYScales then aligns
        ' the Y scale, and the tick spacing is left on automatic.
        setMaxMinForAxesCollection(co, cd, Nothing, 0, 0, 0, 0, True, True, True)

        'Now set the Y scale equal...
        MatchYScales(Chart, 0)

        Chart.ChartArea.AxisX.AutoMajor = True
        Chart.ChartArea.AxisX.AutoMinor = True
        Chart.ChartArea.AxisY.AutoMajor = True
        Chart.ChartArea.AxisY.AutoMinor = True

        Return True

    End Function

    ''' <summary>
    ''' For each spectrum in series 0-2 and each threshold P1-P4, this keeps only the points whose Y
    ''' value is at or below the threshold. The kept points are written to a new series, so 3 × 4 =
    ''' 12 series are filled: indices 6-17, in spectrum-major order. For example, spectrum 1 with P3
    ''' lands in series 6 + 1×4 + 2 = 12.
    ''' </summary>
    Private Function AddEccenPeaks(ByRef c As C1Chart, ByVal grp As Byte, _
                                   ByVal P1 As Single, _
                                   ByVal P2 As Single, _
                                   ByVal P3 As Single, _
                                   ByVal P4 As Single) As Boolean

        Dim count As Long
        Dim S, u As Short
        Dim i As Integer
        Dim d As Single
        Dim NumSeries As Short
        Dim sColl As ChartDataSeriesCollection

        sColl = c.ChartGroups.Group(grp).ChartData.SeriesList

        ' in this loop I am going through the series...
        NumSeries = 5

        ' NumSeries starts at 5 and is incremented before each write, so the first target is
        ' series 6. The group must therefore hold at least 18 series.
        For S = 0 To 2
            'For each series get the amount of points
            'in the series
            count = sColl(S).Length - 1

            For u = 1 To 4
                Select Case u
                    Case 1
                        d = P1
                    Case 2
                        d = P2
                    Case 3
                        d = P3
                    Case 4
                        d = P4

                End Select

                NumSeries = NumSeries + 1
                Dim xs As New System.Collections.Generic.List(Of Double)
                Dim ys As New System.Collections.Generic.List(Of Double)
                For i = 0 To count
                    ' A point is kept when the threshold is greater than or equal to its Y value.
                    ' A threshold below every point leaves the target series empty.
                    If d >= sColl(S).Y(i) Then
                        xs.Add(CDbl(sColl(S).X(i)))
                        ys.Add(CDbl(sColl(S).Y(i)))

                    End If
                Next i
                ' Fresh lists are built on every pass, so each target series is replaced, not
                ' appended to.
                sColl(NumSeries).X.CopyDataIn(xs.ToArray())
                sColl(NumSeries).Y.CopyDataIn(ys.ToArray())

            Next u
        Next S

        Return True

    End Function

    ''' <summary>
    ''' Fills two-point series used as cursor markers and leaves them hidden, so they can be shown
    ''' and moved later. The line series are written to group "group", while the horizontal marker's
    ''' X extent comes from group ChGroup_Prm.
    ''' </summary>
    Public Function InitializeCursors(ByRef chart As C1Chart, _
                                      ByVal ChGroup_Prm As Byte, _
                                      ByVal Verticle As Boolean, _
                                      ByVal Horizontal As Boolean, _
                                      ByVal group As Short, _
                                      ByVal vLine As Short, _
                                      ByVal HLine As Short) As Boolean

        Dim Sec As Byte
        Dim X(1), Y(1) As Double

        Sec = getchGroup_Sec(ChGroup_Prm)

        If Verticle = True Then
            ' The vertical marker sits at the midpoint of the current X axis and spans the full Y
            ' axis. With an X axis from 0 to 100 it is drawn at X = 50.
            X(0) = (chart.ChartArea.AxisX.Max + chart.ChartArea.AxisX.Min) / 2
            X(1) = X(0)
            Y(0) = chart.ChartArea.AxisY.Min
            Y(1) = chart.ChartArea.AxisY.Max
            With chart.ChartGroups.Group(group).ChartData.SeriesList.Item(vLine)

                .X.CopyDataIn(X)
                .Y.CopyDataIn(Y)
                .LineStyle.Color = Color.Blue
                .LineStyle.Thickness = 1
                .Display = SeriesDisplayEnum.Hide
                .Label = "XLineMarker"
                .LegendEntry = False
                .LineStyle.Pattern = LinePatternEnum.Solid
                .SymbolStyle.Shape = SymbolShapeEnum.None

            End With
        End If

        If Horizontal = True Then
            ' The arrays are reallocated so the horizontal marker does not share the arrays
            ' already handed to the vertical series.
            ReDim X(1), Y(1)

            ' The horizontal marker spans the data range of ChGroup_Prm and sits at the midpoint
            ' of the Y axis.
            X(0) = chart.ChartGroups(ChGroup_Prm).ChartData.MaxX
            X(1) = chart.ChartGroups(ChGroup_Prm).ChartData.MinX
            Y(0) = (chart.ChartArea.AxisY.Max + chart.ChartArea.AxisY.Min) / 2
            Y(1) = Y(0)

            With chart.ChartGroups.Group(group).ChartData.SeriesList.Item(HLine)

                .X.CopyDataIn(X)
                .Y.CopyDataIn(Y)
                .LineStyle.Color = Color.Blue
                .LineStyle.Thickness = 1
                .Display = SeriesDisplayEnum.Hide
                .Label = MultiLang.Translate("YLineMarker")
                .LineStyle.Pattern = LinePatternEnum.Solid
                .SymbolStyle.Shape = SymbolShapeEnum.None

            End With

        End If

        Return True

    End Function

    ''' <summary>
    ''' Plots raw samples against time into series 0 of ChGroup_Prm and styles series 0 of the
    ''' secondary group as a baseline. Any exception is reported through Debug.DisplayError and
    ''' returns False.
    ''' </summary>
    Public Function GraphStartUp(ByRef Chart As C1Chart, _
                                 ByVal ChGroup_Prm As Byte, _
                                 ByVal SampNum As Long, _
                                 ByVal SampFreq As Single, _
                                 ByVal CyclePoints As Long, _
                                 ByVal Channel As Integer, _
                                 ByVal RawData As Object, ByVal TestTypeID As Integer) As Boolean

        Const Title As String = "StartUp"

        Dim Sec As Byte
        Dim i As Integer
        Dim xValues() As Single
        Dim yValues() As Single
        Dim XMin As Single
        Dim CO As AxesCollection
        Dim CD As ChartData

        Sec = getchGroup_Sec(ChGroup_Prm)

        Try

            'prepare the chart for graphing
            InitializeChart(Chart, "")
            AddGroups(Chart, ChGroup_Prm, 2, 1)
            SetGraphType(Chart, "Line", 1)

            With Chart.ChartGroups.Group(ChGroup_Prm)

                'e.g. SampNum = 1024, CyclePoints = 16
                SampNum = SampNum - 1
                ' SampNum has been reduced by one, so it now serves as the last index. RawData is
                ' indexed late-bound and must hold at least the original SampNum elements.
                ReDim xValues(SampNum)
                ReDim yValues(SampNum)
                'code copied from rundata.vb, function GraphStartup() !!!
                For i = 0 To SampNum
                    ' Each sample is placed at i × CyclePoints / SampFreq. With CyclePoints 16 and
                    ' SampFreq 1000 the step is 0.016, so sample 1023 lands at 16.368.
                    xValues(i) = i * (CyclePoints / SampFreq)
                    yValues(i) = RawData(i)
                Next

                ' prepare the chartdata x-, y-values and copy data in...
                With .ChartData.SeriesList(0)
                    .X.CopyDataIn(xValues)
                    .Y.CopyDataIn(yValues)
                End With

            End With

            'Set the Annotation for this chart
            SetAnnotation(Chart, Title, ChGroup_Prm)

            ' prepare the seriesCollection of that chart...

            With Chart.ChartGroups.Group(ChGroup_Prm).ChartData.SeriesList(0)

                ' set the style of the datapoints
                .Display = SeriesDisplayEnum.Show
                .LineStyle.Color = Color.Black
                .LineStyle.Pattern = LinePatternEnum.Solid
                .SymbolStyle.Shape = SymbolShapeEnum.None

                ' make a legendentry and set the label for the legendentry
                .LegendEntry = True
                ' Only channels 0-2 get a label. Any other value leaves the series label as it
                ' was.
                Select Case Channel
                    Case 0
                        .Label = MultiLang.Translate("I 1")
                    Case 1
                        .Label = MultiLang.Translate("I 2")
                    Case 2
                        .Label = MultiLang.Translate("I 3")

                End Select

            End With

            ' The baseline series in the secondary group is styled here, but no data is copied
            ' into it in this method.
            With Chart.ChartGroups.Group(Sec).ChartData.SeriesList(0)

                ' set the style of the datapoints
                .Display = SeriesDisplayEnum.Show
                .Label = MultiLang.Translate("Baseline")
                .LineStyle.Color = Color.Blue
                .LineStyle.Pattern = LinePatternEnum.Solid
                .SymbolStyle.Shape = SymbolShapeEnum.None

                ' make a legendentry and set the label for the legendentry
                .LegendEntry = False

            End With

            CO = Chart.ChartArea.Axes
            CD = Chart.ChartGroups(ChGroup_Prm).ChartData

            ' The first two axes stay visible and the third is hidden, matching the single-axis
            ' StartUp plot.
            CO.Item(0).Visible = True
            CO.Item(1).Visible = True
            CO.Item(2).Visible = False

1:
            ' SampNum is already the last index, so XMin is that index divided by CyclePoints. For
            ' example, 1023 / 16 = 63.9375 is passed as the X minimum to
            ' setMaxMinForAxesCollection.
            XMin = SampNum / CyclePoints

            ' set MaxMin
            setMaxMinForAxesCollection(CO, CD, Nothing, XMin, 0, 0, 0, True, True, False)
            ' If the fitted Y axis starts above zero, its minimum is pulled down to 0 so the
            ' waveform is always drawn from zero.
            If CO.Item(1).Min > 0 Then
                CO.Item(1).Min = 0
            End If

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return False

        End Try

    End Function


End Class
