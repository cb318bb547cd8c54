' Zooms and pans a chart axis, and sets up the chart's axes, series, styles, labels and image
' export. ChartZoom narrows the visible window of an axis to the data span divided by a power of
' two, centred on the current view. It then moves an optional scroll bar to match, and
' SliderScroll maps the scroll bar's value back to a window. Both paths end in SetMinXandMaxX,
' which keeps the window inside the data extent at a fixed width. Every zoom method reads the X
' data extent for an axis named "X" and the Y extent for any other axis. SetScale must run before
' SetSlider, because the slider position is worked out from the axis Min and Max that SetScale has
' just set.
#Region "Imports"

Imports System.Drawing
Imports belmemex.util
Imports C1.Win.C1Chart

#End Region

Partial Public Class Charting

#Region "Zoom"


    ''' <summary>
    ''' Runs scale, then slider, then annotation format. The order matters because SetSlider reads
    ''' the Min and Max that SetScale writes. Any exception from the three calls, including an
    ''' OverflowException from an integer conversion of a large data value, goes to
    ''' Debug.DisplayError and does not propagate.
    ''' </summary>
    Public Sub ChartZoom(ByVal Ax As Axis, ByVal ChartGroup As C1.Win.C1Chart.ChartGroup, ByVal SelectedIndex As Integer, Optional ByVal PassedSlider As System.Windows.Forms.HScrollBar = Nothing)
        Try
            SetScale(Ax, ChartGroup, SelectedIndex)

            If Not PassedSlider Is Nothing Then SetSlider(Ax, ChartGroup, PassedSlider, SelectedIndex)

            SetAxisAnnoFormat(Ax)

        Catch exp As OverflowException
            Debug.DisplayError(exp, "")
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Public Sub SetScale(ByVal Ax As Axis, ByVal chartGroup As C1.Win.C1Chart.ChartGroup, ByVal ChartScale As Integer)

        ' A negative zoom level leaves the axis unchanged.
        If ChartScale < 0 Then Exit Sub

        Dim dataMax As Double, dataMin As Double

        If Ax.Name = "X" Then
            dataMax = chartGroup.ChartData.MaxX
            dataMin = chartGroup.ChartData.MinX
        Else
            dataMax = chartGroup.ChartData.MaxY
            dataMin = chartGroup.ChartData.MinY
        End If

        Ax.AutoMajor = True

        Dim center As Double
        ' 1.0E+308 on either bound is taken as an unset axis, so the zoom centres on 0 instead of
        ' on the current view.
        If Ax.Max = 1.0E+308 Or Ax.Min = 1.0E+308 Then
            center = 0
        Else
            center = (Ax.Max - Ax.Min) / 2 + Ax.Min
        End If

        ' Each zoom step halves the window. With data 0..100 and an axis at 0..100, level 2 gives
        ' range 25, centre 50, and a requested window of 37.5..62.5. Level 0 requests the full
        ' data span.
        Dim range As Double = (dataMax - dataMin) / 2 ^ ChartScale
        Dim newMin As Double = center - range / 2
        Dim newMax As Double = newMin + range

        ' The requested window may run past the data. SetMinXandMaxX shifts it back inside while
        ' keeping the width.
        SetMinXandMaxX(Ax, chartGroup, newMin, newMax, range)

    End Sub

    Public Sub SetSlider(ByVal Ax As Axis, ByVal ChartGroup As C1.Win.C1Chart.ChartGroup, ByVal pSlider As System.Windows.Forms.HScrollBar, ByVal zScale As Integer)

        ' Both MaxX and MaxY are checked whichever axis is passed, so a NaN on either one leaves
        ' the slider untouched.
        If Double.IsNaN(ChartGroup.ChartData.MaxX) Or Double.IsNaN(ChartGroup.ChartData.MaxY) Then Exit Sub

        Dim sliderRange As Double, sliderMax As Double, viewRange As Double, position As Double, dataMax As Double, dataMin As Double

        If Ax.Name = "X" Then
            dataMax = ChartGroup.ChartData.MaxX
            dataMin = ChartGroup.ChartData.MinX
        Else
            dataMax = ChartGroup.ChartData.MaxY
            dataMin = ChartGroup.ChartData.MinY
        End If

        With pSlider
            ' The slider's top follows the data maximum rounded to an integer. Data that never
            ' goes above 1 gets a fixed top of 100 instead.
            If Math.Floor(dataMax) > 0 Then
                .Maximum = CInt(dataMax)
            Else
                .Maximum = 100
            End If

            sliderRange = .Maximum - .Minimum
            .LargeChange = CInt(sliderRange / .Maximum)
            ' The small step shrinks by a power of two at each zoom level, but it is never set
            ' below 2.
            .SmallChange = CInt(.LargeChange / 2 ^ zScale)
            If .SmallChange < 2 Then .SmallChange = 2

            viewRange = Ax.Max - Ax.Min
            ' sliderMax is the top usable position. For Maximum 100 and LargeChange 1 it is 98.
            sliderMax = pSlider.Maximum - (pSlider.LargeChange + 1)

            If sliderMax < 1 Then
                position = 0
            Else
                ' Maps the window's offset from the data start into 0..sliderMax. With data 0..100
                ' and a view of 37.5..62.5, the offset is 37.5 and the divisor is 75/98, so the
                ' position is 49. The division is skipped when the view already spans all the
                ' data, which would divide by zero, or when the offset is 0.
                position = Ax.Min - dataMin
                If Not (dataMax - viewRange - dataMin = 0) And Not (position = 0) Then position /= (dataMax - viewRange - dataMin) / sliderMax
            End If

            ' The bounds are widened first because an HScrollBar rejects a Value outside
            ' Minimum..Maximum.
            If position < .Minimum Then .Minimum = CInt(position)
            If position > .Maximum Then .Maximum = CInt(position)
            .Value = CInt(position)
        End With

        ' At zoom level 0 the whole span is already shown, so there is nothing to scroll.
        If zScale = 0 Then
            pSlider.Visible = False
        Else
            pSlider.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Inverse of the mapping in SetSlider: turns the slider's Value into a window of the current
    ''' width, then clamps it through SetMinXandMaxX.
    ''' </summary>
    Public Sub SliderScroll(ByVal Ax As Axis, ByVal chartGroup As C1.Win.C1Chart.ChartGroup, ByRef pSlider As System.Windows.Forms.HScrollBar)

        Dim viewRange, sliderMax, newMin, newMax, dataMax, dataMin As Double

        If Ax.Name = "X" Then
            dataMax = chartGroup.ChartData.MaxX
            dataMin = chartGroup.ChartData.MinX
        Else
            dataMax = chartGroup.ChartData.MaxY
            dataMin = chartGroup.ChartData.MinY
        End If

        viewRange = Ax.Max - Ax.Min
        ' This uses the same LargeChange that SetSlider derived from the slider bounds, so the
        ' step sizes reset below do not change the result.
        sliderMax = pSlider.Maximum - (CInt((pSlider.Maximum - pSlider.Minimum) / pSlider.Maximum) + 1)

        ' The step sizes are three times the axis unit, rounded up, with a floor of 1.
        Dim majorStep As Integer = CInt(Math.Ceiling(Ax.UnitMajor * 3))
        Dim minorStep As Integer = CInt(Math.Ceiling(Ax.UnitMinor * 3))

        If majorStep < 1 Then
            pSlider.LargeChange = 1
        Else
            pSlider.LargeChange = Convert.ToInt32(Math.Floor(majorStep))
        End If

        If minorStep < 1 Then
            pSlider.SmallChange = 1
        Else
            pSlider.SmallChange = Convert.ToInt32(Math.Floor(minorStep))
        End If

        If sliderMax > 0 Then
            ' With span 100, view 25, sliderMax 98 and Value 49, newMin = 75 / 98 * 49 + 0 = 37.5.
            ' This gives back the window that SetSlider started from.
            newMin = (dataMax - viewRange - dataMin) / sliderMax * pSlider.Value + dataMin
            newMax = newMin + viewRange
            ' Passing viewRange keeps the window width fixed when the clamp has to shift it.
            SetMinXandMaxX(Ax, chartGroup, newMin, newMax, viewRange)
        Else
            ' A sliderMax of 0 or less leaves the axis where it is.
            Debug.WriteLine("Was about to divide by 0 with SliderMax in Charting.SliderScroll()")
        End If

    End Sub

    ''' <summary>
    ''' Sets the axis to nMin..nMax, but pins one edge to the data extent when the request crosses
    ''' it, keeping the width at vRange. A NaN request changes nothing.
    ''' </summary>
    Public Sub SetMinXandMaxX(ByVal ax As Axis, ByVal chartGroup As C1.Win.C1Chart.ChartGroup, ByVal nMin As Double, ByVal nMax As Double, ByVal vRange As Double)

        Dim data As ChartData = chartGroup.ChartData
        Dim dataMax As Double, dataMin As Double

        If ax.Name = "X" Then
            dataMax = data.MaxX
            dataMin = data.MinX
        Else
            dataMax = data.MaxY
            dataMin = data.MinY
        End If

        If Double.IsNaN(nMin) Or Double.IsNaN(nMax) Then
            Debug.WriteLine("Tried to set nMin or nMax in Charting.SetMinXandMaxX() to something that is NaN")
        Else
            ' When the window moves right, the left data edge is checked first, otherwise the
            ' right edge is. Only the first edge that is crossed gets pinned. With data 0..100 and
            ' vRange 200, a request of -50..150 from an axis at Min 0 takes the else branch and
            ' becomes -100..100.
            If ax.Min < nMin Then
                If dataMin > nMin Then
                    ax.Min = dataMin
                    ax.Max = dataMin + vRange
                ElseIf dataMax < nMax Then
                    ax.Max = dataMax
                    ax.Min = dataMax - vRange
                Else
                    ax.Max = nMax
                    ax.Min = nMin
                End If
            Else
                If dataMax < nMax Then
                    ax.Max = dataMax
                    ax.Min = dataMax - vRange
                ElseIf dataMin > nMin Then
                    ax.Min = dataMin
                    ax.Max = dataMin + vRange
                Else
                    ax.Min = nMin
                    ax.Max = nMax
                End If
            End If
        End If

    End Sub

#End Region
#Region "Annotation"

    'Annotate the axis and set the origin
    Public Sub SetAnnotation(ByRef Chart As C1Chart, ByVal Graphname As String, ByVal ChGroup_Prm As Byte)
        ' The third group index is one past the value that getchGroup_Sec returns, while the
        ' second is one past the primary. All three index the three-element arrays below, so an
        ' index above 2 throws.
        Dim ChGroup_Next As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim ChGroup_Sec As Byte
        Dim ChGroup_Third As Byte

        ChGroup_Sec = ChGroup_Prm + 1
        ChGroup_Third = ChGroup_Next + 1

        Dim Index As Integer
        Dim Rotation(2), AnnoMethod(2), Format(2) As Integer
        Dim FormatString(2), Text(2) As String
        Dim YvalVisible(2), YvalAuto(2) As Boolean
        Dim pText As Single, pMaxY As Single, pMinY As Single
        Dim fmt As String

        ' Defaults for all three axes: format "#0", no title, no rotation, shown. The third axis
        ' is then turned off below unless a graph case turns it back on.
        For Index = 0 To 2
            AnnoMethod(Index) = 0
            Rotation(Index) = 0
            Format(Index) = 0
            FormatString(Index) = "#0"
            YvalVisible(Index) = True
            Text(Index) = ""
            YvalAuto(Index) = True
        Next Index
        YvalVisible(ChGroup_Third) = False
        YvalAuto(ChGroup_Third) = False


        ' Only titles and third-axis visibility depend on the graph name. Names with empty cases,
        ' and names with no case at all, keep the defaults.
        Select Case Graphname
            Case "PIDA"
                Text(0) = MultiLang.Translate("Time (Seconds)")
                Text(ChGroup_Sec) = MultiLang.Translate("Mohm")

            Case "RIC"
                Text(0) = MultiLang.Translate("Degrees")
                Text(ChGroup_Sec) = MultiLang.Translate("mH")
                Text(ChGroup_Third) = MultiLang.Translate("%Imbal")
                YvalAuto(ChGroup_Third) = True

            Case "EccenSpectrum"

                Text(0) = MultiLang.Translate("Frequency (Hz)")
                Text(1) = MultiLang.Translate("Amplitude (dB)")

            Case "CTimeDomain"

                Text(0) = MultiLang.Translate("Time (Seconds)")
                Text(1) = MultiLang.Translate("Current (A)")

            Case "DemodSpectrum"

                Text(0) = MultiLang.Translate("Frequency (Hz)")
                Text(ChGroup_Sec) = MultiLang.Translate("Amplitude (dB)")

            Case "DemodTimeDomain"


            Case "VCTimeDomain"

                YvalAuto(ChGroup_Third) = True

                Text(ChGroup_Sec) = MultiLang.Translate("Current (A)")
                Text(ChGroup_Third) = MultiLang.Translate("Voltage (V)")

                YvalAuto(ChGroup_Third) = True
                ' Test type 19 on the history entry, or test type 18 or 19 on the current test,
                ' hides the third axis for this graph.
                If _ui.activeselection.testHistory.test_type_id = 19 Then YvalAuto(ChGroup_Third) = False

                With _ui.activeselection
                    If Not .test Is Nothing Then
                        If Val(.test.test_type_id) = 18 Or Val(.test.test_type_id) = 19 Then YvalAuto(ChGroup_Third) = False
                    End If
                End With

            Case "Phasor"


            Case "StartUp"

                Text(0) = MultiLang.Translate("Time (Seconds)")
                Text(1) = MultiLang.Translate("Current (A)")

            Case "StartUpSixChannel"

                Text(0) = MultiLang.Translate("Time (Seconds)")
                Text(1) = MultiLang.Translate("Current (A)")
                Text(ChGroup_Third) = MultiLang.Translate("Voltage (V)")
                YvalAuto(ChGroup_Third) = True
            Case "StepVoltage"
                Text(0) = MultiLang.Translate("Current") & " " & MultiLang.Translate("(µA)")
                Text(ChGroup_Sec) = MultiLang.Translate("Voltage (v)")
                Text(ChGroup_Third) = MultiLang.Translate("Time (Seconds)")
                YvalAuto(ChGroup_Third) = True
            Case "StepVoltageTest"
                Text(0) = MultiLang.Translate("Voltage")
                Text(ChGroup_Sec) = MultiLang.Translate("µA")
            Case "StepTimeTest"
                Text(0) = MultiLang.Translate("Time")
                Text(ChGroup_Sec) = MultiLang.Translate("µA")
            Case "VCFFT"
                Text(0) = MultiLang.Translate("Frequency (Hz)")
                YvalVisible(ChGroup_Third) = True
                YvalAuto(ChGroup_Third) = True
            Case "PowerFFT"
                Text(0) = MultiLang.Translate("Frequency (Hz)")

            Case "InstantPower"
                Text(0) = MultiLang.Translate("Time (Seconds)")
                Text(1) = MultiLang.Translate("Power (kW)")

            Case "Graph"
                Text(0) = MultiLang.Translate("Date")

            Case Else

        End Select

        For Index = 0 To 2

            ' Axes 0, 1 and 2 take the array entries with the same index. Their visibility comes
            ' from YvalAuto.
            With Chart.ChartArea.Axes(Index)
                .AnnoMethod = AnnoMethod(Index)
                .AnnotationRotation = Rotation(Index)
                .AnnoFormat = Format(Index)
                .AnnoFormatString = FormatString(Index)
                .Text = Text(Index)
                .Visible = YvalAuto(Index)
                .AutoOrigin = True
            End With
        Next Index

        'Fix double
        If Double.IsNaN(Chart.ChartGroups(ChGroup_Prm).ChartData.MaxY) Then Exit Sub

        'Adjust the increment of the secondary y-axis to 10 ticks, using the largest value as the top of the axis
        pMaxY = Chart.ChartGroups(ChGroup_Prm).ChartData.MaxY
        ' The Y range comes from the primary group's data and is applied to axis 1.
        pMinY = Chart.ChartGroups(ChGroup_Prm).ChartData.MinY

        fmt = "#0"

        ' When the data is flat, axis 1's minimum is moved one unit below it.
        If pMaxY = pMinY Then
            Chart.ChartArea.Axes(1).Min = pMinY - 1
        End If
        ' The span is padded by 1 on each side before it is split into ticks.
        pMaxY += 1
        pMinY -= 1

        With Chart.ChartArea.Axes(1) 'Charted data is in secondary Y-axis
            ' Ten major divisions of the padded span, with minor ticks at half that. Data 1..49
            ' pads to 0..50, giving a major unit of 5 and a minor unit of 2.5.
            .UnitMajor = (pMaxY - pMinY) / 10
            .UnitMinor = .UnitMajor / 2

            ' For a major unit of 5, CInt(0.5) rounds to even and gives 0. "0" has length 1, so
            ' the loop adds two zeros and the format becomes "#0.00". A major unit of 500 gives
            ' 50, which has length 2, so the format stays "#0".
            pText = CInt(.UnitMajor / 10)

            If Not pText.ToString.Length > 1 Then
                fmt += "."
                For Index = 0 To pText.ToString.Length
                    fmt += "0"
                Next Index
            End If

            ' Automatic units are switched off so the units computed above are kept.
            .AutoMajor = 0     'per bug 256
            .AutoMinor = 0     'set to 0 to allow manual setting of minor
            .AnnoFormatString = fmt

        End With

        ' X-axis labels are slanted at -45 degrees and the X-axis minor ticks are removed.
        Chart.ChartArea.Axes(0).AnnotationRotation = -45
        Chart.ChartArea.Axes(0).AutoMinor = False
        Chart.ChartArea.Axes(0).UnitMinor = 0   'bug 1463

    End Sub

    ''' <summary>
    ''' Makes sure the Y axis covers the mean plus and minus 20 resolution steps. The step size
    ''' grows with the mean, and a mean of 5000 or more keeps the starting value of 25.
    ''' </summary>
    Public Sub SetRICResolution(ByRef Chart As C1Chart, ByVal RawData As Object, ByVal MeanFigure As Double, ByVal StandardDeviation As Double)

        Dim resolution As Double = 25

        If MeanFigure < 10 Then
            resolution = 0.005
        ElseIf MeanFigure < 50 Then
            resolution = 0.01
        ElseIf MeanFigure < 100 Then
            resolution = 0.05
        ElseIf MeanFigure < 250 Then
            resolution = 0.1
        ElseIf MeanFigure < 500 Then
            resolution = 0.5
        ElseIf MeanFigure < 1000 Then
            resolution = 1
        ElseIf MeanFigure < 1500 Then
            resolution = 2.5
        ElseIf MeanFigure < 2500 Then
            resolution = 5
        ElseIf MeanFigure < 3500 Then
            resolution = 10
        ElseIf MeanFigure < 5000 Then
            resolution = 25
        End If

        Dim steps As Integer = 40
        Dim yAxis As Axis = Chart.ChartArea.AxisY

        ' This only widens the axis and never narrows it. A mean of 120 uses 0.1, so the axis must
        ' include at least 118..122.
        If yAxis.Max < MeanFigure + steps / 2 * resolution Then yAxis.Max = MeanFigure + steps / 2 * resolution
        If yAxis.Min > MeanFigure - steps / 2 * resolution Then yAxis.Min = MeanFigure - steps / 2 * resolution

    End Sub


#End Region

#Region "Graph Type"


    ' Set the graph style to all be the same
    Public Sub SetGraphType(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal GraphType As String, Optional ByVal LineWidth As Integer = 1)

        ' Sets the chart type of each group for each of its series, so a group with no series
        ' keeps its current type. Only the XYPlot branch applies LineWidth.
        Dim Index As Integer
        Dim iSeries As Integer
        Dim pAxes As AxesCollection

        With Chart.ChartGroups
            For Index = 0 To .Count - 1
                For iSeries = 0 To .Item(Index).ChartData.SeriesList.Count - 1

                    If GraphType = "Bar" Then
                        .Item(Index).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Bar
                        .Item(Index).Bar.ClusterWidth = 75
                        .Item(Index).Use3D = False

                    ElseIf GraphType = "Polar" Then

                        .Item(Index).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.Polar

                        .Item(Index).ChartData.SeriesList.Item(iSeries).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                        .Item(Index).ChartData.SeriesList.Item(iSeries).LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid

                    Else
                        .Item(Index).ChartType = C1.Win.C1Chart.Chart2DTypeEnum.XYPlot
                        .Item(Index).ChartData.SeriesList.Item(iSeries).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
                        .Item(Index).ChartData.SeriesList.Item(iSeries).LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
                        .Item(Index).ChartData.SeriesList.Item(iSeries).LineStyle.Thickness = LineWidth
                    End If
                Next iSeries
            Next Index

        End With

        pAxes = Chart.ChartArea.Axes
        ' For "Line", or for "Bar" when the X range straddles zero, axes 1 and 2 copy axis 0's
        ' range. The branch decides which bound to write first so that Min never goes above Max
        ' between the two assignments.
        If GraphType = "Line" Or (GraphType = "Bar" And Chart.ChartArea.AxisX.Min < 0.0 And Chart.ChartArea.AxisX.Max > 0.0) Then
            If pAxes(1).Min > pAxes(0).Max Then
                pAxes(1).Min = pAxes(0).Min
                pAxes(1).Max = pAxes(0).Max
            Else
                pAxes(1).Max = pAxes(0).Max
                pAxes(1).Min = pAxes(0).Min
            End If

            If pAxes(2).Min > pAxes(0).Max Then
                pAxes(2).Min = pAxes(0).Min
                pAxes(2).Max = pAxes(0).Max
            Else
                pAxes(2).Max = pAxes(0).Max
                pAxes(2).Min = pAxes(0).Min
            End If

        ElseIf GraphType = "Bar" Then
            ' For bars whose X range lies wholly below or wholly above zero, axis 1 gets axis 0's
            ' range with one end moved to 0.
            If pAxes(0).Max < 0 Then
                pAxes(1).Max = 0
                pAxes(1).Min = pAxes(0).Min
            End If

            If pAxes(0).Min > 0 Then
                pAxes(1).Max = pAxes(0).Max
                pAxes(1).Min = 0
            End If

        ElseIf GraphType = "Polar" Then
            ' Only group 0 gets the overlay layout.
            Chart.ChartGroups(0).ChartData.Layout = C1.Win.C1Chart.Chart2DLayoutEnum.ClusterOverlay
        End If


    End Sub
#End Region

#Region "Charting Initialization"

    ''' <summary>
    ''' Applies the base style, hides the header when the text is empty, and sets all three axes to
    ''' manual bounds with automatic ticks. It then empties the series of groups 0 and 1.
    ''' </summary>
    Public Sub InitializeChart(ByRef Chart As C1.Win.C1Chart.C1Chart, Optional ByVal Header As String = "")

        With Chart

            'Basic Title configuration
            .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Groove
            .Style.Border.Thickness = 3
            .Style.BackColor = Color.White
            .Style.BackColor2 = Color.White


            With .Header
                If Not Header = "" Then
                    .Text = Header
                    .Style.ForeColor = Color.Black			'This seems to be white unless you set it explicitly
                    .Style.BackColor = Color.White			'This seems to be white unless you set it explicitly
                    .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Groove	'Bug 1610
                    .Style.Border.Thickness = 0
                Else
                    .Visible = False

                End If
            End With

            'Basic Legend configuration		'Bug 1610
            With .Legend
                .Text = ""
                .Style.ForeColor = Color.Black				'Bug 2484
                .Style.BackColor = Color.White
                .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Groove
                .Style.Border.Thickness = 2
            End With

            With .ChartArea
                .Style.ForeColor = Color.Black			'This seems to be white unless you set it explicitly
                .Style.BackColor = Color.White			'This seems to be white unless you set it explicitly
                .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Groove
                .Style.Border.Thickness = 2

            End With
        End With

        With Chart.ChartArea.Axes
            .Item(0).AutoMin = False            'bug 1637 - turned off
            .Item(1).AutoMin = False            'bug 1637 - turned off
            .Item(2).AutoMin = False

            .Item(0).AutoMax = False     'bug 1637 - turned off
            .Item(1).AutoMax = False     'bug 1637 - turned off
            .Item(2).AutoMax = False

            .Item(0).AutoMajor = True
            .Item(1).AutoMajor = True
            .Item(2).AutoMajor = True
            .Item(0).AutoMinor = True        'per bug 1442
            .Item(1).AutoMinor = True
            .Item(2).AutoMinor = True   'per bug 1442
        End With

        ' Only groups 0 and 1 are cleared. Series are added again later, for example by AddGroups.
        Chart.ChartGroups(0).ChartData.SeriesList.RemoveAll()          'Bug 1610
        Chart.ChartGroups(1).ChartData.SeriesList.RemoveAll()          'Bug 1610

    End Sub


    ''' <summary>
    ''' Repeats the chart and legend styling from InitializeChart, empties groups 0 and 1, then
    ''' recreates blank series through AddGroups. It returns True on every path that does not throw.
    ''' </summary>
    Public Function InitializeChartLegends(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, Optional ByVal PrmGroupCount As Integer = 0, Optional ByVal SecGroupCount As Integer = 0) As Boolean

        'Basic Title configuration
        With Chart
            .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Groove
            .Style.Border.Thickness = 3
            .Style.BackColor = Color.White
            .Style.BackColor2 = Color.White


            With .Legend
                .Text = ""
                .Style.ForeColor = Color.Black				'Bug 2484
                .Style.BackColor = Color.White
                .Style.Border.BorderStyle = C1.Win.C1Chart.BorderStyleEnum.Groove
                .Style.Border.Thickness = 2
            End With
        End With

        'Remove all labels - fix for vt204
        Chart.ChartGroups(0).ChartData.SeriesList.RemoveAll()
        Chart.ChartGroups(1).ChartData.SeriesList.RemoveAll()

        ' With the default counts of 0, no series are added back, so both groups stay empty.
        AddGroups(Chart, ChGroup_Prm, PrmGroupCount, SecGroupCount)

        Return True

    End Function

    ''' <summary>
    ''' Adds blank series (no symbol, solid line, thickness 1) to the primary and secondary groups
    ''' until each reaches its requested count. Existing series are never removed, and a count at or
    ''' below the current size adds nothing. It always returns True.
    ''' </summary>
    Public Function AddGroups(ByRef chart As C1.Win.C1Chart.C1Chart, ByVal ChGroup_Prm As Byte, ByVal PrmGroupCount As Integer, ByVal SecGroupCount As Integer) As Boolean

        Dim ChGroup_Sec As Byte = getchGroup_Sec(ChGroup_Prm)
        Dim prmSeries As ChartDataSeriesCollection = chart.ChartGroups(ChGroup_Prm).ChartData.SeriesList
        Dim secSeries As ChartDataSeriesCollection

        Do While PrmGroupCount > prmSeries.Count
            Dim series As New ChartDataSeries
            series.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            series.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            series.LineStyle.Thickness = 1
            prmSeries.Add(series)
        Loop

        secSeries = chart.ChartGroups(ChGroup_Sec).ChartData.SeriesList

        Do While SecGroupCount > secSeries.Count
            Dim series As New ChartDataSeries
            series.SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.None
            series.LineStyle.Pattern = C1.Win.C1Chart.LinePatternEnum.Solid
            series.LineStyle.Thickness = 1
            secSeries.Add(series)
        Loop

        Return True

    End Function

#End Region

#Region "Visibility"

    ''' <summary>
    ''' Shows or hides the header. The footer and legend methods below do the same for their
    ''' elements.
    ''' </summary>
    Public Sub ChartHeader(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal Visible As Boolean)

        Chart.Header.Visible = Visible

    End Sub

    Public Sub ChartFooter(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal Visible As Boolean)

        Chart.Footer.Visible = Visible

    End Sub

    Public Sub ChartLegend(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal Visible As Boolean)

        Chart.Legend.Visible = Visible

    End Sub

    ''' <summary>
    ''' Saves the chart as a BMP at filePath &amp; "/" &amp; fileName. The Single sizes are
    ''' converted to integer pixels, and any exception from SaveImage is not caught here.
    ''' </summary>
    Public Function getChartImage(ByVal Chart As C1.Win.C1Chart.C1Chart, ByVal w As Single, ByVal h As Single, ByRef fileName As String, ByRef filePath As String) As Boolean


        Dim graphName As String = filePath & "/" & fileName
        Dim imageSize As Size

        imageSize.Height = h
        imageSize.Width = w
        Chart.SaveImage(graphName, System.Drawing.Imaging.ImageFormat.Bmp, imageSize)

        Return True

    End Function

    Public Sub AddLabel(ByRef Chart As C1.Win.C1Chart.C1Chart, ByVal Group As Integer, ByVal Series As Integer, ByVal Item As Integer, ByVal Label As String, ByVal Name As String, ByVal lComp As C1.Win.C1Chart.LabelCompassEnum, ByVal lAlign As C1.Win.C1Chart.AlignImageEnum, ByVal Rot As C1.Win.C1Chart.RotationEnum, ByVal c As System.Drawing.Color, ByVal IsBold As Boolean, Optional ByVal Att As C1.Win.C1Chart.AttachMethodEnum = C1.Win.C1Chart.AttachMethodEnum.DataIndex, Optional ByVal X As Double = -1, Optional ByVal YorPoint As Double = -1, Optional ByVal offset As Long = 0, Optional ByVal isConnected As Boolean = True)

        Dim yMax As Long
        Dim labels As LabelsCollection

        labels = Chart.ChartLabels.LabelsCollection
        ' Adds default labels until index Item exists. Labels created in between stay at their
        ' defaults.
        While labels.Count < Item + 1
            labels.AddNewLabel()
        End While

        Dim l As C1.Win.C1Chart.Label

        If IsBold = True Then
            labels(Item).Style.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Bold)
        Else
            labels(Item).Style.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular)
        End If

        l = labels.Item(Item)
        With l
            .Visible = True
            .Connected = isConnected
            .Text = Label
            .Name = Name
            .Compass = lComp
            .Style.HorizontalAlignment = lAlign
            .Style.Rotation = Rot
            .Style.ForeColor = c
            .AttachMethod = Att
            .Offset = offset
            ' These alignments are set after lAlign, so the final horizontal alignment is always
            ' Far.
            .Style.HorizontalAlignment = C1.Win.C1Chart.AlignHorzEnum.Far
            .Style.VerticalAlignment = C1.Win.C1Chart.AlignVertEnum.Bottom

            With .AttachMethodData
                .GroupIndex = Group
                .SeriesIndex = Series
                ' The coordinate methods take X and YorPoint as a position. The data-index methods
                ' use YorPoint as the point index instead.
                If Att = C1.Win.C1Chart.AttachMethodEnum.Coordinate Then
                    .X = X              'Bug 1140
                    .Y = YorPoint

                ElseIf Att = C1.Win.C1Chart.AttachMethodEnum.DataCoordinate Then
                    .X = X              'Bug 1140
                    .Y = YorPoint

                ElseIf Att = C1.Win.C1Chart.AttachMethodEnum.DataIndex Then
                    .PointIndex = YorPoint  'Bug 1093
                ElseIf Att = C1.Win.C1Chart.AttachMethodEnum.DataIndexY Then
                    .PointIndex = YorPoint
                    ' The label is pinned to the Y axis maximum, which goes through a Long, so any
                    ' fractional part is rounded off.
                    yMax = Chart.ChartArea.AxisY.Max
                    .Y = yMax

                End If
            End With

        End With

    End Sub

#End Region

End Class
