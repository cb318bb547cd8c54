' Builds and updates C1Chart line plots for several test displays: an inductive imbalance trend, a
' three-trace inductance trend, a bar-to-bar resistance plot, and demod and current spectra. The
' trend plots follow a fixed call order. A BeginTest method fills a chart group with X positions
' and -1 placeholders, the AddTestPoint methods write values by index and rescale the Y axis, and
' the IncreaseSeriesSizeBy methods lengthen the series when more points arrive than were allotted.
' The spectrum methods instead rebuild the whole chart in one call from supplied arrays, add flat
' threshold series and pin the axis ranges. All of them address series by fixed index inside the
' group ChGroup_Prm.
Option Strict Off
Option Explicit On
Imports belmemex
Partial Public Class Charting
	
	
	'****************************************************************************
	'  GraphRIC_IMB_BeginTest
	'  standard code for starting a new plot
	'****************************************************************************
    Public Function GraphRIC_Imb_BeginTest(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal InitTotPoints As Integer, ByVal InitIncrement As Single) As Boolean
        Dim i As Long
        Dim GraphName As String = "RIC_IMB"
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        ' The group is used afterwards as holding series 0 and 1, and GraphRIC_Imb_AddTestPoint
        ' writes to both.
        AddGroups(Chart, ChGroup_Prm, 2, 0)
        ' With Hole set to -1 the chart treats every -1 Y value as missing, so the placeholders
        ' filled below stay undrawn until a real value replaces them.
        Chart.ChartGroups(ChGroup_Prm).ChartData.Hole = -1
        ' X positions are evenly spaced from 0; for InitTotPoints = 5 and InitIncrement = 0.5 they
        ' are 0, 0.5, 1, 1.5 and 2.
        Dim x(InitTotPoints - 1) As Single
        Dim y(InitTotPoints - 1) As Double
        For i = 0 To InitTotPoints - 1
            x(i) = i * InitIncrement
            y(i) = -1
        Next i
        ' The first point is set to 0 so the series starts with one drawn point at the origin;
        ' GraphRIC_Imb_IncreaseSeriesSizeBy relies on X(0) being 0 when it extends X as i times
        ' the spacing.
        y(0) = 0
        'fill in Z axis (the one at the bottom of the graph)
        With Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)
            .X.CopyDataIn(x) 'x axis for value series
            .Y.CopyDataIn(y) 'ZERO Values on it
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .LineStyle.Color = System.Drawing.Color.Black
            .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
            .SymbolStyle.Size = 3
            .Label = Util.MultiLang.Translate("Inductive Imbalance")
        End With
        ' The X axis spans exactly the preallocated points, 2 in the example above; the Y axis
        ' starts at 0 to 1 and is widened only by the AddTestPoint methods.
        Chart.ChartArea.AxisX.Max = (InitTotPoints - 1) * InitIncrement
        Chart.ChartArea.AxisX.Min = 0
        Chart.ChartArea.AxisY.Max = 1
        Chart.ChartArea.AxisY.Min = 0
        SetAxisAnnoFormat(Chart.ChartArea.AxisY)
        Return True
    End Function
    '****************************************************************************

    '****************************************************************************
    '  GraphRIC_IMB_AddTestPoint
    '  standard code for adding a point to a live time plot others my add 
    ' mroe value sets etc...
    '****************************************************************************
    Public Function GraphRIC_Imb_AddTestPoint(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, _
                                      ByVal TestPoint As Integer, ByVal TestValue As Double) As Boolean
        Dim ptr As C1.Win.C1Chart.ChartDataSeries
        ' TestPoint indexes the preallocated series directly, so it must lie inside the current
        ' length; GraphRIC_Imb_IncreaseSeriesSizeBy has to be called first when it would not.
        ptr = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)
        ptr.Y(TestPoint) = TestValue
        ' The margin is 5% of the series' Y range, added on each side.
        Dim diffY As Single = ptr.MaxY - ptr.MinY

        ' The axis changes only once the padded maximum passes 1, so small values stay on the 0 to
        ' 1 scale from GraphRIC_Imb_BeginTest. With MaxY 2 and MinY 0 the axis becomes -0.1 to
        ' 2.1, while MaxY 0.5 and MinY 0 give a padded 0.525 and leave it as is. Once widened, the
        ' axis is not shrunk back here.
        If ptr.MaxY + diffY * 0.05 > 1 Then 'just adjust the scale
            Chart.ChartArea.AxisY.Max = ptr.MaxY + diffY * 0.05
            Chart.ChartArea.AxisY.Min = ptr.MinY - diffY * 0.05
        End If

        ' Series 1 holds two Y values pinned to the current axis top and bottom, so it is
        ' refreshed after every rescale.
        Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(1).Y(0) = Chart.ChartArea.AxisY.Max
        Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(1).Y(1) = Chart.ChartArea.AxisY.Min
        SetAxisAnnoFormat(Chart.ChartArea.AxisY)
        Return True
    End Function
    '****************************************************************************
    '  GraphRIC_Ind_AddTestPoint
    '  standard code for adding a point to a live time plot others my add 
    ' mroe value sets etc...
    '****************************************************************************
    Public Function GraphRIC_Ind_AddTestPoint(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, _
                                      ByVal series As C1.Win.C1Chart.ChartDataSeries, ByVal TestPoint As Integer, ByVal TestValue As Double, Optional ByVal MoveVline As Boolean = False) As Boolean
        Dim ptr As C1.Win.C1Chart.ChartDataSeries

        ' The value goes into the caller's series, which is not checked against this group; the
        ' scale below is read from series 0 to 2 of ChGroup_Prm, so the new value only counts
        ' toward it when the passed series is one of those.
        series.Y(TestPoint) = TestValue
        Dim max, min As Single

        ' Series 0 seeds max and min, and series 1 and 2 can only widen them, giving the combined
        ' range of the three traces.
        For series_index As Short = 0 To 2
            ptr = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(series_index)
            If series_index = 0 Then
                max = ptr.MaxY
                min = ptr.MinY
            Else
                If max < ptr.MaxY Then
                    max = ptr.MaxY
                End If
                If min > ptr.MinY Then
                    min = ptr.MinY
                End If
            End If
        Next

        Dim diffY As Single = max - min
        ' Uses the same 5% padding and threshold of 1 as the imbalance plot, but clamps the bottom
        ' at 0. A combined range of 0.2 to 3 pads by 0.14 to give 0.06 to 3.14, while -0.5 to 3
        ' pads by 0.175 and its bottom of -0.675 is clamped to 0.
        If max + diffY * 0.05 > 1 Then 'just adjust the scale
            Chart.ChartArea.AxisY.Max = max + diffY * 0.05
            Chart.ChartArea.AxisY.Min = min - diffY * 0.05
            If Chart.ChartArea.AxisY.Min < 0 Then
                Chart.ChartArea.AxisY.Min = 0
            End If
        End If

        ' Only the first Y value of series 3, the unlabeled line set up in GraphRIC_Ind_BeginTest,
        ' follows the axis top.
        Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(3).Y(0) = Chart.ChartArea.AxisY.Max
        SetAxisAnnoFormat(Chart.ChartArea.AxisY)
        Return True
    End Function
    '****************************************************************************

    '****************************************************************************
    '  GraphRIC_Imb_IncreaseSeriesSizeBy
    '   increase the size of the series buffer to new size
    '****************************************************************************
    Public Sub GraphRIC_Imb_IncreaseSeriesSizeBy(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal AddPoints As Integer)
        Dim i As Long
        ' Zero or negative counts return at once, so the series is never shortened here.
        If AddPoints <= 0 Then 'cant go down 
            Exit Sub
        End If
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)

        'get the orgip(first point) deltalt (time increment between points)
        With Chart.ChartGroups(ChGroup_Prm).ChartData
            Dim oldsize As Integer = .Item(0).PointData.Length
            ' The spacing is read from the first two X values, so a series with fewer than two
            ' points is left unchanged.
            If oldsize > 1 Then
                'current increment
                Dim deltalt As Single = .Item(0).X(1) - .Item(0).X(0)

                'grow series length to new size
                .Item(0).PointData.Length = oldsize + AddPoints
                ' New X values assume the series starts at 0, as GraphRIC_Imb_BeginTest sets it;
                ' with 5 old points spaced 0.5 and AddPoints 3, indices 5 to 7 get X 2.5, 3 and
                ' 3.5. Their Y of -1 equals the Hole value, so they stay undrawn.
                For i = oldsize To (oldsize + AddPoints - 1)
                    .Item(0).X(i) = i * deltalt
                    .Item(0).Y(i) = -1 'blank out Z plane
                Next i
            End If 'if old size >1
        End With 'Chart.ChartGroups(ChGroup_Prm).ChartData
    End Sub
    '****************************************************************************

    '****************************************************************************
    '  GraphRIC_Ind_BeginTest
    '  standard code for starting a new plot
    '****************************************************************************
    Public Function GraphRIC_Ind_BeginTest(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal InitTotPoints As Integer, ByVal InitIncrement As Single) As Boolean
        Dim i As Long
        Dim GraphName As String = "RIC_IMB"
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        ' Four series are used afterwards: 0 to 2 hold the three traces, and 3 is the unlabeled
        ' line whose first Y value GraphRIC_Ind_AddTestPoint keeps at the axis top.
        AddGroups(Chart, ChGroup_Prm, 4, 0)
        ' As in GraphRIC_Imb_BeginTest, -1 marks not-yet-measured points that the chart skips.
        Chart.ChartGroups(ChGroup_Prm).ChartData.Hole = -1
        Dim x(InitTotPoints - 1) As Single
        Dim y(InitTotPoints - 1) As Double
        For i = 0 To InitTotPoints - 1
            x(i) = i * InitIncrement
            y(i) = -1
        Next i
        y(0) = 0

        Dim dat As C1.Win.C1Chart.ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData

        'fill in Z axis (the one at the bottom of the graph)
        For i = 0 To 2
            With dat.Item(i)
                .X.CopyDataIn(x) 'x axis for value series
                .Y.CopyDataIn(y) 'ZERO Values on it
            End With
        Next i

        With dat.Item(0)
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .LineStyle.Color = System.Drawing.Color.Red
            .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
            .SymbolStyle.Size = 3
            .Label = Util.MultiLang.Translate("Ind 1 - 2")
        End With

        With dat.Item(1)
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .LineStyle.Color = System.Drawing.Color.Green
            .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
            .SymbolStyle.Size = 3
            .Label = Util.MultiLang.Translate("Ind 2 - 3")
        End With

        With dat.Item(2)
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .LineStyle.Color = System.Drawing.Color.DarkBlue
            .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
            .SymbolStyle.Size = 4
            .SymbolStyle.Color = System.Drawing.Color.Cyan
            .Label = Util.MultiLang.Translate("Ind 3 - 1")
        End With

        ' Series 3 is drawn as a plain line with no symbols and no legend text.
        With dat.Item(3)
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .LineStyle.Color = System.Drawing.Color.Blue
            .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            .SymbolStyle.Size = 3
            .Label = ""
        End With

        Chart.ChartArea.AxisX.Max = ((InitTotPoints - 1) * InitIncrement)
        Chart.ChartArea.AxisX.Min = 0
        Chart.ChartArea.AxisY.Max = 1
        Chart.ChartArea.AxisY.Min = 0
        SetAxisAnnoFormat(Chart.ChartArea.AxisY)
        Return True
    End Function
    '****************************************************************************

    '****************************************************************************
    '  GraphRIC_Ind_IncreaseSeriesSizeBy
    '   increase the size of the series buffer to new size
    '****************************************************************************
    Public Sub GraphRIC_Ind_IncreaseSeriesSizeBy(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal AddPoints As Integer)
        Dim i As Long
        If AddPoints <= 0 Then 'cant go down 
            Exit Sub
        End If
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)

        'get the orgip(first point) deltalt (time increment between points)
        Const GraphName As String = "RIC_IMB"
        With Chart.ChartGroups(ChGroup_Prm).ChartData
            Dim oldsize As Integer = .Item(0).PointData.Length
            If oldsize > 1 Then
                'current increment
                Dim deltalt As Single = .Item(0).X(1) - .Item(0).X(0)

                'grow series length to new size
                .Item(0).PointData.Length = oldsize + AddPoints
                .Item(1).PointData.Length = oldsize + AddPoints
                .Item(2).PointData.Length = oldsize + AddPoints
                For i = oldsize To (oldsize + AddPoints - 1)
                    .Item(0).X(i) = i * deltalt
                    .Item(0).Y(i) = -1 'blank out Z plane
                    .Item(1).X(i) = i * deltalt
                    .Item(1).Y(i) = -1 'blank out Z plane
                    .Item(2).X(i) = i * deltalt
                    .Item(2).Y(i) = -1 'blank out Z plane
                Next i
            End If 'if old size >1
        End With 'Chart.ChartGroups(ChGroup_Prm).ChartData
    End Sub
    '****************************************************************************
    '  GraphBarToBar_InitTest
    '  standard code for starting a new plot
    '****************************************************************************
    '****************************************************************************
    Public Function GraphBarToBar_InitTest(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte) As Boolean
        ' Resets the chart and sets line display before GraphBarToBar_BeginTest adds the data
        ' group, then turns off minor ticks on the X axis.
        InitializeChart(Chart, "")
        SetGraphType(Chart, "Line", 1)
        Chart.ChartArea.AxisX.TickMinor = C1.Win.C1Chart.TickMarksEnum.None
        Return True
    End Function
    '****************************************************************************
    '  GraphBarToBar_BeginTest
    '  standard code for starting a new plot
    '****************************************************************************
    Public Function GraphBarToBar_BeginTest(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal InitTotPoints As Integer, ByVal FirstTestPoint As Single) As Boolean
        Dim i As Long
        Dim GraphName As String = "BarToBar"
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        ' Series 0 of the group holds the bar readings.
        AddGroups(Chart, ChGroup_Prm, 2, 0)
        Chart.ChartGroups(ChGroup_Prm).ChartData.Hole = -1
        Dim x(InitTotPoints - 1) As Integer
        Dim y(InitTotPoints - 1) As Double
        For i = 0 To InitTotPoints - 1
            ' Bars are numbered from 1, and only the slot whose index equals FirstTestPoint starts
            ' at 0 while the rest are -1 holes. For InitTotPoints 4 and FirstTestPoint 2, X is 1,
            ' 2, 3, 4 and Y is -1, -1, 0, -1. FirstTestPoint is a Single compared with the index,
            ' so only a whole value matches a slot.
            x(i) = i + 1
            If i = FirstTestPoint Then
                y(i) = 0
            Else
                y(i) = -1
            End If
        Next i
        'fill in Z axis (the one at the bottom of the graph)
        With Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)
            .X.CopyDataIn(x) 'x axis for value series
            .Y.CopyDataIn(y) 'ZERO Values on it
            ' SetAnnotation runs after the data has been copied into the series.
            SetAnnotation(Chart, GraphName, ChGroup_Prm)
            .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .LineStyle.Color = System.Drawing.Color.Black
            .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.Dot
            .SymbolStyle.Size = 3
            .Label = Util.MultiLang.Translate("Inductive Imbalance")
        End With
        ' The X axis runs from 0 to InitTotPoints, leaving a gap to the left of bar 1.
        Chart.ChartArea.AxisX.Max = InitTotPoints
        Chart.ChartArea.AxisX.Min = 0
        Chart.ChartArea.AxisY.Max = 1
        Chart.ChartArea.AxisY.Min = 0
        Chart.ChartArea.AxisX.Text = Util.MultiLang.Translate("Bar Number")
        Chart.ChartArea.AxisY.Text = Util.MultiLang.Translate("Resistance (Ohms)")
        Return True
    End Function
    '****************************************************************************

    '****************************************************************************
    '  GraphBarToBar_AddTestPoint
    '  standard code for adding a point to a live time plot others my add 
    ' mroe value sets etc...
    '****************************************************************************
    Public Function GraphBarToBar_AddTestPoint(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, _
                                      ByVal TestPoint As Integer, ByVal TestValue As Double) As Boolean
        Dim ptr As C1.Win.C1Chart.ChartDataSeries
        ptr = Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0)

        ' An index at or past the current length appends the value at the end instead of at TestPoint.
        ' Otherwise the existing slot is overwritten.
        If ptr.Y.Length <= TestPoint Then
            ptr.Y.Add(TestValue)
        Else
            ptr.Y(TestPoint) = TestValue
        End If

        ' Unlike the RIC plots, the top is recomputed on every call with no threshold, so it can
        ' shrink as well as grow, and the bottom stays at 0. MaxY 10 with MinY 0 gives an axis of
        ' 0 to 10.5.
        Dim diffY As Single = ptr.MaxY - ptr.MinY
        Chart.ChartArea.AxisY.Max = ptr.MaxY + diffY * 0.05 'just adjust the scale
        Chart.ChartArea.AxisY.Min = 0
        SetAxisAnnoFormat(Chart.ChartArea.AxisY)
        Return True
    End Function
    '*****************************************************************************
    '  GraphBarToBar_IncreaseSeriesSizeBy
    '   increase the size of the series buffer to new size
    '****************************************************************************
    Public Sub GraphBarToBar_IncreaseSeriesSizeBy(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal AddPoints As Integer)
        Dim i As Long
        If AddPoints <= 0 Then 'cant go down 
            Exit Sub
        End If
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)

        'get the orgip(first point) deltalt (time increment between points)
        Const GraphName As String = "RIC_IMB"
        With Chart.ChartGroups(ChGroup_Prm).ChartData
            Dim oldsize As Integer = .Item(0).PointData.Length
            ' As in the other resize methods, at least two points are needed to read the spacing.
            If oldsize > 1 Then
                'current increment
                Dim deltalt As Single = .Item(0).X(1) - .Item(0).X(0)

                'grow series length to new size
                .Item(0).PointData.Length = oldsize + AddPoints
                ' With 10 bars spaced 1, new indices 10 and 11 get X 11 and 12.
                For i = oldsize To (oldsize + AddPoints - 1)
                    ' Bars are numbered from X(0) = 1, so the new bars continue from there.
                    .Item(0).X(i) = .Item(0).X(0) + i * deltalt
                    .Item(0).Y(i) = -1 'blank out Z plane
                Next i
            End If 'if old size >1
        End With 'Chart.ChartGroups(ChGroup_Prm).ChartData
    End Sub
    '****************************************************************************
    '  GraphDemodSpectrum
    '  display Demod spectrum
    '****************************************************************************
    Public Function GraphDemodSpectrum(ByRef Chart As C1.Win.C1Chart.C1Chart, _
                                ByVal ChGroup_Prm As Byte, ByVal DemodRange As Integer, ByVal SampNum As Long, ByVal SampFreq As Single, _
                                ByVal CyclePoints As Long, ByVal RawData As Object, ByVal TestTypeID As Integer) As Boolean
        Dim i As Long
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim GraphName As String = "DemodSpectrum"
        ' RawData is accessed late-bound; GetUpperBound(0), Length and RawData(i) need an array,
        ' and all RawDataUBound + 1 elements are plotted.
        Dim RawDataUBound As Long = CLng(RawData.GetUpperBound(0))
        Dim RawSize As Long

        InitializeChart(Chart, "")
        AddGroups(Chart, ChGroup_Prm, 3, 30) '3 Groups ... 1 for Data, 1 for Marker Lines, 1 for nothing....but must have 3
        SetGraphType(Chart, "Line", 1)

        With Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
            ' DemodRange is divided by 60; for example, 1800 gives Freq 30.
            Dim Freq As Single = DemodRange / 60
            RawSize = RawData.Length
            Dim Holder(0, RawDataUBound) As Single

            Dim DeltaLT As Single
            ' Worked example: SampFreq 1000 and CyclePoints 100 give a numerator of 20, and
            ' RawSize 330 with Freq 30 gives (11 - 1) * 2 = 20, so DeltaLT is 1 and point i sits
            ' at X = i. A RawSize equal to Freq makes the denominator 0.
            DeltaLT = (SampFreq / (CyclePoints / 2)) / ((RawSize / Freq - 1) * 2) 'original 'for 1st level demod
            Dim x(RawDataUBound) As Double
            Dim y(RawDataUBound) As Double
            For i = 0 To RawDataUBound
                x(i) = i * DeltaLT
                ' Each raw value is converted to Double as it is copied.
                y(i) = RawData(i)
            Next

            .Item(0).X.CopyDataIn(x) 'x axis for value series
            .Item(0).Y.CopyDataIn(y)
            SetAnnotation(Chart, GraphName, ChGroup_Prm)
            .Item(0).LineStyle.Color = System.Drawing.Color.Black
            .Item(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            .Item(0).Label = ""
            .Item(0).LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            .Item(0).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None

            Dim CD As C1.Win.C1Chart.ChartDataSeries
            ' Series 0 of the secondary group, found through getchGroup_Sec, is only styled here;
            ' no data is copied into it.
            CD = Chart.ChartGroups(ChGroup_Sec).ChartData.SeriesList(0)
            With CD
                .LineStyle.Color = System.Drawing.Color.Blue
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                .Label = ""
                .LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
                .SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            End With

        End With

        'this fixes the axis
        With Chart.ChartArea.Axes
            Dim ax As C1.Win.C1Chart.ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData
            ' Min and Max are assigned in whichever order keeps the minimum from passing the
            ' maximum in between. If the old minimum is above the new maximum, the minimum is
            ' lowered first; otherwise the maximum is set first.
            If .Item(0).Min > ax.MaxX Then
                .Item(0).Min = ax.MinX
                .Item(0).Max = ax.MaxX
            Else
                .Item(0).Max = ax.MaxX
                .Item(0).Min = ax.MinX
            End If
            ' Axes 1 and 2, the Y and second Y axes, both take the primary group's Y range.
            If .Item(1).Min > ax.MaxY Then
                .Item(1).Min = ax.MinY
                .Item(1).Max = ax.MaxY
            Else
                .Item(1).Max = ax.MaxY
                .Item(1).Min = ax.MinY
            End If
            If .Item(2).Min > ax.MaxY Then
                .Item(2).Min = ax.MinY
                .Item(2).Max = ax.MaxY
            Else
                .Item(2).Max = ax.MaxY
                .Item(2).Min = ax.MinY
            End If
        End With
        MatchYScales(Chart, 0)


        ' Each group's axis is reached at its group index plus one, past the X axis at index 0;
        ' the Compass and Rotation values follow the trailing comments.
        Chart.ChartArea.Axes(ChGroup_Prm + 1).Compass = 3
        Chart.ChartArea.Axes(ChGroup_Prm + 1).Rotation = 3 'this is the demod axis
        Chart.ChartArea.Axes(ChGroup_Sec + 1).Compass = 2 'below ... this is the data plane
        Chart.ChartArea.Axes(ChGroup_Sec + 1).Rotation = 1

        ' Tick spacing on both axes is left to the chart.
        Chart.ChartArea.AxisX.AutoMajor = True
        Chart.ChartArea.AxisX.AutoMinor = True
        Chart.ChartArea.AxisY.AutoMajor = True
        Chart.ChartArea.AxisY.AutoMinor = True
        Return True
    End Function
    '****************************************************************************
    '  GraphCurrentSpectrum
    '  display current spectrum
    '****************************************************************************
    Public Function GraphCurrentSpectrum(ByRef Chart As C1.Win.C1Chart.C1Chart, _
                                ByVal ChGroup_Prm As Byte, ByVal SampNum As Long, ByVal SampFreq As Single, ByVal AdjustedRawData() As Double, _
                                ByVal mean As Double, ByVal std As Double, Optional ByVal WindowsFunction As Integer = 6, Optional ByVal show_alarm_line As Boolean = True) As Boolean
        Dim i As Long
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim GraphName As String = "EccenSpectrum"
        Dim f As Double
        Dim upper_bound As Long

        InitializeChart(Chart, "") 'could save this as a graph name someday maybe
        AddGroups(Chart, ChGroup_Prm, 7, 0) '7 Groups 3 for I1,I2,I3 ,3 for AlarmLines and Nothing
        SetGraphType(Chart, "Line", 1)         'Sets the Axis properties

        ' AdjustedRawData interleaves three values per bin: I1, I2, I3. With 300 elements UBound
        ' is 299, and 299 / 3 - 1 = 98.67 rounds to 99, giving 100 bins that read indices 0 to
        ' 299. With 301 elements the last element is left out.
        upper_bound = CLng(UBound(AdjustedRawData) / 3 - 1)

        Dim freq(upper_bound) As Double
        Dim I1_data(upper_bound) As Double
        Dim I2_data(upper_bound) As Double
        Dim I3_data(upper_bound) As Double

        With Chart.ChartGroups(ChGroup_Prm)
            For i = 0 To upper_bound
                ' The bin spacing is SampFreq / SampNum; SampFreq 1000 and SampNum 2000 give 0.5,
                ' so bin 10 sits at 5.
                f = i * (SampFreq / SampNum)
                freq(i) = f
                I1_data(i) = AdjustedRawData(i * 3)
                I2_data(i) = AdjustedRawData(i * 3 + 1)
                I3_data(i) = AdjustedRawData(i * 3 + 2)
            Next i

            With .ChartData
                .SeriesList(0).X.CopyDataIn(freq)
                .SeriesList(0).Y.CopyDataIn(I1_data)
                .SeriesList(1).X.CopyDataIn(freq)
                .SeriesList(1).Y.CopyDataIn(I2_data)
                .SeriesList(2).X.CopyDataIn(freq)
                .SeriesList(2).Y.CopyDataIn(I3_data)
            End With
        End With

        Dim freq_line(1) As Double
        Dim pos_alarm_line_0(1) As Double, pos_alert_line_0(1) As Double, pos_blue_line_0(1) As Double
        ' The threshold lines run from one bin width to SampFreq / 2, because SampNum / 2 bins of
        ' width SampFreq / SampNum multiply back to half of SampFreq: 0.5 to 500 in the example
        ' above.
        freq_line(0) = SampFreq / SampNum
        freq_line(1) = (SampNum / 2) * (SampFreq / SampNum)
        ' The three lines are flat at -36, -45 and -54, each two points long.
        pos_alarm_line_0(0) = -36
        pos_alarm_line_0(1) = -36
        pos_alert_line_0(0) = -45
        pos_alert_line_0(1) = -45
        pos_blue_line_0(0) = -54
        pos_blue_line_0(1) = -54


        With Chart.ChartGroups(ChGroup_Prm)
            With .ChartData
                .SeriesList(3).X.CopyDataIn(freq_line)
                .SeriesList(3).Y.CopyDataIn(pos_alarm_line_0)
                .SeriesList(4).X.CopyDataIn(freq_line)
                .SeriesList(4).Y.CopyDataIn(pos_alert_line_0)
                .SeriesList(5).X.CopyDataIn(freq_line)
                .SeriesList(5).Y.CopyDataIn(pos_blue_line_0)
            End With
        End With

        SetAnnotation(Chart, GraphName, ChGroup_Prm)

        With Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
            ' The loop shows series 0 to 5 and gives them thin solid lines with no symbols; series
            ' 6 is not styled.
            For i = 0 To 5
                .Item(i).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                .Item(i).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                .Item(i).LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
                .Item(i).LineStyle.Thickness = 1
            Next i

            With .Item(0) 'I1 Phase A
                .Label = Util.MultiLang.Translate("I1")
                .LineStyle.Color = System.Drawing.Color.Black
                .LegendEntry = True
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End With

            With .Item(1) 'I2 Phase B
                .Label = Util.MultiLang.Translate("I2")
                .LineStyle.Color = System.Drawing.Color.Blue
                .LegendEntry = True
                ' I2 and I3 start hidden but keep their legend entries.
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            End With

            With .Item(2) 'I3 Phase C
                .Label = Util.MultiLang.Translate("I3")
                .LineStyle.Color = System.Drawing.Color.Red
                .LegendEntry = True
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
            End With


            ' When show_alarm_line is False, series 3 to 5 keep the Show setting from the loop
            ' above and get no label, color or legend setting here.
            If show_alarm_line Then
                With .Item(3) 'AlarmLine
                    .Label = Util.MultiLang.Translate("AlarmLine")
                    .LineStyle.Color = System.Drawing.Color.Red
                    .LegendEntry = False
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                End With
                With .Item(4) 'AlertLine
                    .Label = Util.MultiLang.Translate("AlertLine")
                    .LineStyle.Color = System.Drawing.Color.Yellow
                    .LegendEntry = False
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                End With
                With .Item(5) 'BlueLine
                    .Label = Util.MultiLang.Translate("BlueLine")
                    .LineStyle.Color = System.Drawing.Color.Blue
                    .LegendEntry = False
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                End With
            End If

        End With

        'this fixes the axis
        With Chart.ChartArea.Axes
            Dim ax As C1.Win.C1Chart.ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData
            ' Unlike GraphDemodSpectrum, the Y axes are pinned with a top of 0 and a bottom at the
            ' group's minimum Y, and there is no ordering check.
            .Item(0).Min = ax.MinX
            .Item(0).Max = ax.MaxX
            .Item(1).Min = ax.MinY
            .Item(1).Max = 0
            .Item(2).Min = ax.MinY
            .Item(2).Max = 0
        End With
        MatchYScales(Chart, 0)

        Chart.ChartArea.AxisX.AutoMajor = True
        Chart.ChartArea.AxisX.AutoMinor = True
        Chart.ChartArea.AxisY.AutoMajor = True
        Chart.ChartArea.AxisY.AutoMinor = True
        Return True
    End Function
    '****************************************************************************

    '****************************************************************************
    '  GraphDCCurrentSpectrum
    '  display DC current spectrum
    '****************************************************************************
    Public Function GraphDCCurrentSpectrum(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal SampNum As Long, ByVal SampFreq As Single, ByVal AdjustedRawData() As Double, _
                                           ByVal mean As Double, ByVal std As Double, Optional ByVal WindowsFunction As Integer = 6) As Boolean
        Dim i As Long
        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim GraphName As String = "EccenSpectrum"
        Dim f As Double
        Dim upper_bound As Long

        InitializeChart(Chart, "") 'could save this as a graph name someday maybe
        AddGroups(Chart, ChGroup_Prm, 5, 0) '5 Groups 1 for I1,4 for AlarmLines
        SetGraphType(Chart, "Line", 1)         'Sets the Axis properties

        ' Uses the same triple layout as GraphCurrentSpectrum, but only the first value of each
        ' triple is plotted.
        upper_bound = CLng(UBound(AdjustedRawData) / 3 - 1)

        Dim freq(upper_bound) As Double
        Dim I1_data(upper_bound) As Double

        With Chart.ChartGroups(ChGroup_Prm)
            For i = 0 To upper_bound
                f = i * (SampFreq / SampNum)
                ' Bins at or above 150 are moved up by 0.215 percent: at 0.5 spacing, bin 400 (f
                ' 200) becomes 200.43, while 149.5 stays where it is. The threshold line end
                ' points below get no such correction.
                If f >= 150 Then
                    f = f + 0.00215 * f 'compensate for upstream cutoff filter effect
                End If
                freq(i) = f
                I1_data(i) = AdjustedRawData(i * 3)
            Next i

            With .ChartData
                .SeriesList(0).X.CopyDataIn(freq)
                .SeriesList(0).Y.CopyDataIn(I1_data)
            End With
        End With

        Dim freq_line(1) As Double
        Dim pos_alarm_line_0(1) As Double, pos_alert_line_0(1) As Double, pos_blue_line_0(1) As Double
        freq_line(0) = SampFreq / SampNum
        freq_line(1) = (SampNum / 2) * (SampFreq / SampNum)
        pos_alarm_line_0(0) = -36
        pos_alarm_line_0(1) = -36
        pos_alert_line_0(0) = -45
        pos_alert_line_0(1) = -45
        pos_blue_line_0(0) = -54
        pos_blue_line_0(1) = -54


        With Chart.ChartGroups(ChGroup_Prm)
            With .ChartData
                ' Here the threshold lines occupy series 1 to 3 instead of 3 to 5.
                .SeriesList(1).X.CopyDataIn(freq_line)
                .SeriesList(1).Y.CopyDataIn(pos_alarm_line_0)
                .SeriesList(2).X.CopyDataIn(freq_line)
                .SeriesList(2).Y.CopyDataIn(pos_alert_line_0)
                .SeriesList(3).X.CopyDataIn(freq_line)
                .SeriesList(3).Y.CopyDataIn(pos_blue_line_0)
            End With
        End With

        SetAnnotation(Chart, GraphName, ChGroup_Prm)

        With Chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
            ' The loop includes series 4, which gets no data in this method.
            For i = 0 To 4
                .Item(i).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                .Item(i).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                .Item(i).LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
                .Item(i).LineStyle.Thickness = 1
            Next i

            With .Item(0) 'I1 Phase A
                .Label = Util.MultiLang.Translate("I1")
                .LineStyle.Color = System.Drawing.Color.Black
                .LegendEntry = True
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End With

            With .Item(1) 'AlarmLine
                .Label = Util.MultiLang.Translate("AlarmLine")
                .LineStyle.Color = System.Drawing.Color.Red
                .LegendEntry = False
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End With
            With .Item(2) 'AlertLine
                .Label = Util.MultiLang.Translate("AlertLine")
                .LineStyle.Color = System.Drawing.Color.Yellow
                .LegendEntry = False
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End With
            With .Item(3) 'BlueLine
                .Label = Util.MultiLang.Translate("BlueLine")
                .LineStyle.Color = System.Drawing.Color.Blue
                .LegendEntry = False
                .Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End With
        End With

        'this fixes the axis
        With Chart.ChartArea.Axes
            Dim ax As C1.Win.C1Chart.ChartData = Chart.ChartGroups(ChGroup_Prm).ChartData
            ' The axis ranges follow the same fixed pattern as GraphCurrentSpectrum, with a Y top
            ' of 0.
            .Item(0).Min = ax.MinX
            .Item(0).Max = ax.MaxX
            .Item(1).Min = ax.MinY
            .Item(1).Max = 0
            .Item(2).Min = ax.MinY
            .Item(2).Max = 0
        End With
        MatchYScales(Chart, 0)

        Chart.ChartArea.AxisX.AutoMajor = True
        Chart.ChartArea.AxisX.AutoMinor = True
        Chart.ChartArea.AxisY.AutoMajor = True
        Chart.ChartArea.AxisY.AutoMinor = True
        Return True
    End Function
    '****************************************************************************
End Class
