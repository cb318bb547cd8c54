Imports System.Data.SqlClient
Imports ScottPlot
Imports System.IO
Imports ScottPlot.Plottables
Imports Newtonsoft.Json
Imports ZenroLinVB
Imports Util
Imports BelteDor

Imports System.Drawing
Imports System.ComponentModel.Design
Imports belmemex.util


Namespace belmemex.assetmanager
Partial Public Class FormHistorian
    Inherits BelmemexForm

#Region " -------- Chart Update Related Code -------- "

    Private Sub UpdateScatterData()
        Try
            Dim thisPlot = formsPlot1.Plot

            ' Remove the old scatter plot if it exists
            If _activeScatter IsNot Nothing Then
                ' Remove the previous scatter so that only one data series is on the plot.
                thisPlot.Remove(_activeScatter)
            End If

            ' Styled chart types are redrawn in full so they keep their style
            Dim chartType = cboChartType.Text
            If chartType = "Area" OrElse chartType = "Step" OrElse chartType = "Bar" Then
                PlotData(False)
                Return
            End If

            ' Add a new scatter plot with updated data
            Dim lineColor = GetSafePlotColor(_lineColor, "#1A73E8", "line (UpdateScatterData)")
            ' This draws a plain line with markers off; Area, Step and Bar are redrawn above.
            Dim newScatter = thisPlot.Add.Scatter(_xData, _yData)
            newScatter.Color = lineColor
            newScatter.LineWidth = 2
            newScatter.MarkerSize = 0
            _activeScatter = newScatter

            'Refresh the plot
            formsPlot1.Plot.RenderManager.DisableAxisLimitsChangedEventOnNextRender = True
            formsPlot1.Refresh()
        Catch ex As Exception
            Debug.WriteLine("UpdateScatterData error: " & ex.ToString())
        End Try

    End Sub

#End Region

#Region " -------- Chart Plotting Related Code -------- "
    Private Sub ShowEmptyState()
        Try
            Dim thisPlot = formsPlot1.Plot
            thisPlot.Clear()
            _activeScatter = Nothing

            ' Center on "now" so the user has the same mental anchor they would
            ' have if data loaded — NOW always sits at the time-axis center.
            Dim nowOA As Double = DateTime.UtcNow.AddMinutes(tzOffset).ToOADate()
            Dim defaultHalfDays As Double = 15
            ' ±15 days gives a 30-day window with a dummy Y range of -1 to 1.
            thisPlot.Axes.SetLimits(nowOA - defaultHalfDays, nowOA + defaultHalfDays, -1, 1)
            thisPlot.Axes.DateTimeTicksBottom()
            thisPlot.Axes.Left.Label.Text = lblValueLabel.Text
            ApplyChartFontScale()
            thisPlot.FigureBackground.Color = ScottPlot.Color.FromHex("#FFFFFF")
            thisPlot.DataBackground.Color = ScottPlot.Color.FromHex("#FFFFFF")
            thisPlot.Grid.MajorLineColor = ScottPlot.Color.FromHex("#E6E6E6")

            Dim emptyText = thisPlot.Add.Annotation("No data in this window. Try a longer range like 3M, 6M, or All.")
            emptyText.LabelFontSize = 16
            emptyText.LabelFontColor = ScottPlot.Color.FromHex("#9E9E9E")
            emptyText.LabelBackgroundColor = ScottPlot.Colors.Transparent
            emptyText.LabelBorderColor = ScottPlot.Colors.Transparent
            emptyText.Alignment = ScottPlot.Alignment.MiddleCenter

            ' Hidden crosshair and marker still exist so that code using them has objects to work
            ' with when there is no data.
            _crosshair = thisPlot.Add.Crosshair(nowOA, 0)
            _crosshair.IsVisible = False

            _highlightMarker = thisPlot.Add.Marker(nowOA, 0, ScottPlot.MarkerShape.FilledCircle, BASE_LEGEND_FONT)
            _highlightMarker.IsVisible = False

            ' Reset axis limits to the defaults so the view is consistent
            ' with what it would be after load (no residual user-pan carryover).
            thisPlot.Axes.SetLimits(nowOA - defaultHalfDays, nowOA + defaultHalfDays, -1, 1)

            formsPlot1.Plot.RenderManager.DisableAxisLimitsChangedEventOnNextRender = True
            formsPlot1.Refresh()

            Debug.WriteLine("[Historian:EmptyState] Displayed no-data state centered on " &
                DateTime.UtcNow.AddMinutes(tzOffset).ToString("yyyy-MM-dd HH:mm"))
        Catch ex As Exception
            Debug.WriteLine("[Historian:EmptyState] Error: " & ex.Message)
        End Try
    End Sub
    Private Sub InsertGapBreaks()
        ' For range modes, gapDurationHours produces NaN rows only at actual gaps.
        ' Scan _xData for jumps much larger than the expected interval and insert
        ' explicit NaN break points so the line chart doesn't draw across them.
        If _xData Is Nothing OrElse _xData.Length < 2 Then Return

        ' --- Determine expected interval from the data itself ---
        Dim diffs As New List(Of Double)(_xData.Length - 1)
        For i As Integer = 0 To _xData.Length - 2
            If Not Double.IsNaN(_xData(i)) AndAlso Not Double.IsNaN(_xData(i + 1)) Then
                diffs.Add(_xData(i + 1) - _xData(i))
            End If
        Next
        If diffs.Count = 0 Then Return
        diffs.Sort()
        ' Sorting and taking index Count \ 2 picks the upper middle value when the count is even,
        ' e.g. diffs {1, 1, 2, 10} give 2. A few long outages therefore do not inflate the
        ' expected interval.
        Dim medianInterval As Double = diffs(diffs.Count \ 2)

        ' A gap exists when the gap between consecutive timestamps is
        ' more than 3× the median interval (i.e. at least two missed readings).
        Dim gapThreshold As Double = medianInterval * 3.0

        ' Find indices where insertion is needed
        Dim breakIndices As New List(Of Integer)
        For i As Integer = 0 To _xData.Length - 2
            If Double.IsNaN(_xData(i)) OrElse Double.IsNaN(_xData(i + 1)) Then Continue For
            Dim gap = _xData(i + 1) - _xData(i)
            ' The comparison is strictly greater than, so with a one-hour median a 3-hour step
            ' stays joined and a 3.1-hour step gets a break.
            If gap > gapThreshold Then breakIndices.Add(i)
        Next
        If breakIndices.Count = 0 Then Return

        ' --- Build arrays with NaN rows inserted at each gap ---
        Dim totalLen As Integer = _xData.Length + breakIndices.Count
        ' Each detected gap adds exactly one row, e.g. 100 points with 3 gaps give 103 rows.
        Dim newX(totalLen - 1) As Double
        Dim newY(totalLen - 1) As Double
        Dim newDates(totalLen - 1) As String
        Dim newDatelist As New Dictionary(Of Integer, String)

        Dim srcIdx As Integer = 0
        Dim dstIdx As Integer = 0
        Dim breakIdx As Integer = 0
        While srcIdx < _xData.Length
            ' _yData must be at least as long as _xData, because both are read with the same
            ' index.
            newX(dstIdx) = _xData(srcIdx)
            newY(dstIdx) = _yData(srcIdx)

            ' Preserve date string for this real data point
            newDates(dstIdx) = If(_dateStrings IsNot Nothing AndAlso srcIdx < _dateStrings.Length,
                                _dateStrings(srcIdx), "")

            ' Re-key datelist from source index to destination index
            If datelist IsNot Nothing AndAlso datelist.ContainsKey(srcIdx) Then
                ' Only source indices present in datelist are carried over. Break rows never get
                ' an entry, so lookups that land on a break row find no date.
                newDatelist(dstIdx) = datelist(srcIdx)
            End If

            ' Insert NaN break between this point and the next
            If breakIdx < breakIndices.Count AndAlso srcIdx = breakIndices(breakIdx) Then
                ' Advance past the real point first, so the break row sits between it and the next
                ' real point.
                dstIdx += 1
                ' Place NaN break at midpoint of the gap — a visible void,
                ' not a mislabeled timestamp that would confuse date lookups.
                Dim gapMidX = (_xData(srcIdx) + _xData(srcIdx + 1)) / 2.0
                newX(dstIdx) = gapMidX
                newY(dstIdx) = Double.NaN
                newDates(dstIdx) = ""
                breakIdx += 1
            End If

            srcIdx += 1
            dstIdx += 1
        End While

        ' Break rows carry real X values, so a second pass over these arrays treats them as
        ' ordinary points with half-sized intervals.
        _xData = newX
        _yData = newY
        _dateStrings = newDates
        datelist = newDatelist
    End Sub

    Private Sub PlotData(Optional autoScale As Boolean = True)
        Dim parseStartTime As DateTime = DateTime.Now
        Debug.WriteLine($"[PLOT] PlotData START at {parseStartTime.ToString("HH:mm:ss.fff")}: points={If(_xData IsNot Nothing, _xData.Length, 0)}, autoScale={autoScale}")

        ' Returns before Clear, so whatever is already on the plot stays in place.
        If _xData Is Nothing OrElse _xData.Length = 0 Then Return

        Dim thisPlot = formsPlot1.Plot

        ' Clear existing plot data before adding new data
        thisPlot.Clear()
        ' Clear removed the old scatter. The Bar case never sets this back, so it stays Nothing
        ' for bar charts.
        _activeScatter = Nothing  ' Reset active scatter reference

        ' Add the scatter plot with selected type
        Dim lineColor = GetSafePlotColor(_lineColor, "#1A73E8", "line (PlotData)")

        ' --- Ensure _yData contains at least one non-NaN value before calling Add.Scatter ---
        ' ScottPlot 5 throws InvalidOperationException ("Sequence contains no elements")
        ' when creating a Scatter plottable with all-NaN Y values.
        Dim hasRealYData As Boolean = False
        If _yData IsNot Nothing Then
            For yi As Integer = 0 To _yData.Length - 1
                If Not Double.IsNaN(_yData(yi)) Then
                    hasRealYData = True
                    Exit For
                End If
            Next
        End If

        If Not hasRealYData Then
            Debug.WriteLine("[PLOT] Skipping plottable — all Y values are NaN")
            ' Still set x-axis range so the chart isn't blank
            If _xData IsNot Nothing AndAlso _xData.Length > 1 Then
                Dim defaultRange = _xData(_xData.Length - 1) - _xData(0)
                thisPlot.Axes.SetLimits(_xData(0), _xData(_xData.Length - 1), -1, 1)
            End If
        Else
            ' The combo text must match these labels exactly. Any other text falls through to a
            ' plain line.
            Select Case cboChartType.Text
                Case "Line"
                    Dim newScatter = thisPlot.Add.Scatter(_xData, _yData)
                    newScatter.Color = lineColor
                    newScatter.LineWidth = 2
                    newScatter.MarkerSize = 0  ' No markers, just line
                    _activeScatter = newScatter

                Case "Area"
                    ' Create semi-transparent fill color
                    Dim fillColor = lineColor.WithAlpha(0.2)

                    Dim newScatter = thisPlot.Add.Scatter(_xData, _yData)
                    newScatter.Color = lineColor
                    newScatter.LineWidth = 2
                    newScatter.MarkerSize = 0
                    newScatter.FillY = True
                    ' The area fills toward Y = 0, not toward the bottom of the visible axis.
                    newScatter.FillYValue = 0
                    newScatter.FillYColor = fillColor
                    _activeScatter = newScatter

                Case "Bar"
                    ' Calculate appropriate bar width based on average time interval
                    Dim barWidth = CalculateBarWidth()

                    Dim bars As New List(Of Bar)
                    For i As Integer = 0 To _xData.Length - 1
                        Dim barItem As New Bar()
                        barItem.Position = _xData(i)
                        ' NaN values, including the inserted break rows, are drawn as zero-height
                        ' bars rather than being skipped.
                        barItem.Value = If(Double.IsNaN(_yData(i)), 0, _yData(i))
                        barItem.FillColor = lineColor
                        barItem.Size = barWidth
                        bars.Add(barItem)
                    Next
                    thisPlot.Add.Bars(bars.ToArray())

                Case "Step"
                    ' Use Scatter with step style instead of non-existent Steps class
                    Dim newScatter = thisPlot.Add.Scatter(_xData, _yData)
                    newScatter.Color = lineColor
                    newScatter.ConnectStyle = ConnectStyle.StepHorizontal
                    newScatter.LineWidth = 2
                    newScatter.MarkerSize = 0
                    _activeScatter = newScatter

                Case Else
                    ' Default to line chart
                    Dim newScatter = thisPlot.Add.Scatter(_xData, _yData)
                    newScatter.Color = lineColor
                    newScatter.LineWidth = 2
                    newScatter.MarkerSize = 0
                    _activeScatter = newScatter
            End Select
        End If ' hasRealYData

        ' Set DateTime format for x-axis (with exception guard for all-NaN data)
        Try
            thisPlot.Axes.DateTimeTicksBottom()
        Catch ex As InvalidOperationException
            Debug.WriteLine("[PLOT] DateTimeTicksBottom failed (likely all-NaN data): " & ex.Message)
        End Try
        thisPlot.Axes.Left.Label.Text = lblValueLabel.Text
        ApplyChartFontScale()
        thisPlot.FigureBackground.Color = ScottPlot.Color.FromHex("#FFFFFF")
        thisPlot.DataBackground.Color = ScottPlot.Color.FromHex("#FFFFFF")
        thisPlot.Grid.MajorLineColor = ScottPlot.Color.FromHex("#E6E6E6")

        ' Add a crosshair to the plot
        ' Initialize crosshair at a safer position to avoid NaN issues during mouse events
        Dim initialXPosition As Double = If(_xData IsNot Nothing AndAlso _xData.Length > 0,
                                              _xData(_xData.Length \ 2),  ' Use middle of data range
                                              DateTime.UtcNow.ToOADate())

        ' Add a crosshair to the plot with safer initial position
        _crosshair = thisPlot.Add.Crosshair(initialXPosition, 0)
        ' Crosshair and marker are created hidden on every replot, because Clear above removed the
        ' previous ones.
        _crosshair.LineColor = GetSafePlotColor(_cursorLineColor, "#6B7280", "cursor (PlotData)")
        _crosshair.LineWidth = 1
        _crosshair.IsVisible = False ' Hide it initially

        ' Create the single highlight marker that will be repositioned dynamically
        _highlightMarker = thisPlot.Add.Marker(initialXPosition, 0, ScottPlot.MarkerShape.FilledCircle, BASE_LEGEND_FONT, Nothing)
        _highlightMarker.Color = GetSafePlotColor(_lineColor, "#1A73E8", "line marker (PlotData)")
        _highlightMarker.MarkerSize = 8
        _highlightMarker.MarkerShape = MarkerShape.FilledSquare
        _highlightMarker.IsVisible = False  ' Initially invisible

        ' Also create the boundary lines while we're at it
        CreateBoundaryLines(thisPlot)

        'Refresh the plot
        ' Auto-scale the axes to show all data ONLY when requested
        If autoScale Then
            Try
                thisPlot.Axes.AutoScale()
            Catch ex As InvalidOperationException
                Debug.WriteLine("[PLOT] AutoScale failed (likely all-NaN data): " & ex.Message)
            End Try
        End If

        ' --- KEEP autoScale for X, re-expand Y to include alarm thresholds ---
        CreateAlarmThresholdLines(thisPlot)

        ' Re-expand Y-axis to include alarm thresholds (AutoScale just shrank it back)
        If autoScale Then
            Try
                ExpandYAxisToIncludeAlarmThresholds(thisPlot)
            Catch ex As InvalidOperationException
                Debug.WriteLine("[PLOT] ExpandYAxis failed: " & ex.Message)
            End Try
        End If

        ' --- Apply zero baseline AFTER threshold expansion ---
        ' If combined, the zero expansion will be the bigger expansion and
        ' include thresholds as well, making sure both are visible.
        If autoScale Then
            ' Runs last, so that a zero baseline covers both the data and the threshold range.
            ApplyYAxisZeroBaselineIfEnabled(thisPlot)
        End If

        ' If no real data was plotted, set the axis range ourselves
        ' (AutoScale fails on an empty plot) and skip label updates.
        If Not hasRealYData AndAlso _xData IsNot Nothing AndAlso _xData.Length > 1 Then
            Try
                ' This repeats the all-NaN limits after AutoScale and the threshold steps so those
                ' cannot override them.
                thisPlot.Axes.SetLimits(_xData(0), _xData(_xData.Length - 1), -1, 1)   ' dummy Y range
            Catch
            End Try
        End If

        ' Render throttling prevents problems during rapid scroll
        formsPlot1.Plot.RenderManager.DisableAxisLimitsChangedEventOnNextRender = True
        Dim strtimer2 As DateTime = DateTime.Now()
        Try
            formsPlot1.Refresh()
        Catch ex As InvalidOperationException
            Debug.WriteLine("[PLOT] formsPlot1.Refresh() failed (likely all-NaN data): " & ex.Message)
        End Try
        Debug.WriteLine($"[PLOT] PlotData formsPlot1.Refresh() took {(DateTime.Now - strtimer2).TotalMilliseconds}ms")

        Debug.WriteLine($"[PLOT] PlotData TOTAL completed in {(DateTime.Now - parseStartTime).TotalMilliseconds}ms")

        ' Update zoom indicator with new data range information
        Dim currentXMin As Double
        Dim currentXMax As Double
        Dim currentYMin As Double
        Dim currentYMax As Double
        If TryGetAxisLimits(currentXMin, currentXMax, currentYMin, currentYMax) Then
            ' --- Post-render Y expansion: guarantee thresholds stay in view ---
            ' formsPlot1.Refresh() triggers DataStreamer which can rescale the Y axis,
            ' undoing ExpandYAxisToIncludeAlarmThresholds. Check again and re-set if needed.
            If Not Double.IsNaN(_alarmThresholdMinY) AndAlso Not Double.IsNaN(_alarmThresholdMaxY) Then
                Dim minInView = ShouldIncludeAlarmThresholdInYAxis(currentYMin, currentYMax, _alarmThresholdMinY)
                Dim maxInView = ShouldIncludeAlarmThresholdInYAxis(currentYMin, currentYMax, _alarmThresholdMaxY)
                ' Expand only for a threshold that the inclusion check accepts and that actually
                ' lies outside the current view.
                Dim needsExpand = (minInView AndAlso _alarmThresholdMinY < currentYMin) OrElse
                                  (maxInView AndAlso _alarmThresholdMaxY > currentYMax)
                If needsExpand Then
                    Dim newYMin = If(minInView, Math.Min(currentYMin, _alarmThresholdMinY), currentYMin)
                    Dim newYMax = If(maxInView, Math.Max(currentYMax, _alarmThresholdMaxY), currentYMax)
                    ' The 0.001 floor keeps some padding when min equals max. For Y [10, 20] and a
                    ' max threshold of 25, the range is 15, padding is 0.75 and the limits become
                    ' [9.25, 25.75].
                    Dim yRange = Math.Max(0.001, newYMax - newYMin)
                    Dim yPadding = yRange * 0.05
                    Debug.WriteLine($"[Historian:Alarms] Post-render Y expand: currentY=[{currentYMin:0.###},{currentYMax:0.###}] thresholds=[{_alarmThresholdMinY:0.###},{_alarmThresholdMaxY:0.###}]")
                    SetAxisLimits(currentXMin, currentXMax, newYMin - yPadding, newYMax + yPadding)
                    If TryGetAxisLimits(currentXMin, currentXMax, currentYMin, currentYMax) Then
                        Debug.WriteLine($"[Historian:Alarms] Post-render Y final=[{currentYMin:0.###},{currentYMax:0.###}]")
                    End If
                End If
            End If

            ' The floor keeps the zoom indicator from receiving a zero or negative span.
            Dim visibleRange = Math.Max(0.000001, currentXMax - currentXMin)
            UpdateZoomIndicator(visibleRange)

            UpdateBoundaryLineVisibility(currentXMin, currentXMax)
        End If

        Dim parseTime As TimeSpan = DateTime.Now - parseStartTime
        Debug.WriteLine($"[PLOT] ParseAndPlotData COMPLETE in {parseTime.TotalMilliseconds}ms, _xData.Length={If(_xData IsNot Nothing, _xData.Length, 0)}")
    End Sub

    Private Function CalculateBarWidth() As Double
        ' Calculate an appropriate bar width based on the smallest time interval between points
        If _xData Is Nothing OrElse _xData.Length < 2 Then Return 0.5

        Dim minInterval As Double = Double.MaxValue

        ' Find the minimum interval between consecutive points
        For i As Integer = 0 To _xData.Length - 2
            If Double.IsNaN(_xData(i)) OrElse Double.IsNaN(_xData(i + 1)) Then
                Continue For
            End If

            Dim interval = _xData(i + 1) - _xData(i)
            ' Zero or negative steps (duplicate or out-of-order timestamps) are ignored so they
            ' cannot shrink the width to nothing.
            If interval > 0 AndAlso interval < minInterval Then
                minInterval = interval
            End If
        Next

        ' If no valid interval found, use default
        If minInterval = Double.MaxValue Then Return 0.5

        ' Use 80% of the minimum interval to avoid bar overlap
        Return minInterval * 0.8
    End Function

    Private Function CalculateEdgeFetchHours() As Integer

        Dim rangeStart As Double
        Dim rangeEnd As Double
        Dim visibleMin As Double
        Dim visibleMax As Double
        If Not TryGetAxisLimits(rangeStart, rangeEnd, visibleMin, visibleMax) Then
            Return 24
        End If

        Dim visibleRange = Math.Max(0.000001, rangeEnd - rangeStart)
        ' Visible span in days × 24 × 0.5 gives half the visible span in hours, never less than
        ' 24. For example, a 10-day view fetches 120 hours.
        Return Math.Max(24, CInt(visibleRange * 24 * 0.5))
    End Function

#End Region

#Region "  -------- Test Buttons  -------- "

    Private Sub Refresh_Click(sender As Object, e As EventArgs)
        ' Set to Line Scatter Type
        cboChartType.SelectedIndex = cboChartType.FindStringExact("Line")

        'Get the current timescale
        getTimeToGraphRecent(intervalSelected, durationInt, intervalInt)

        ' AutoScale after refresh
        formsPlot1.Plot.Axes.AutoScale()
        formsPlot1.Refresh()
    End Sub

    Private Sub GetTests_Click(sender As Object, e As EventArgs)
        ' Determine the start and end date for the search
        ' The open navigator (registered with the bus) queues the task and takes the EAC's answer.
        Dim FormSiteNavigator As FormSiteNavigator = If(clsFormRef.FormSiteNavigator, New FormSiteNavigator(_ref))
        Dim thisIndex = selectedDateIndexFromCursor
        Dim maxId = datelist.Count
        Dim rightSteps As Integer = 0
        Dim leftSteps As Integer = 0

        ' Go up to three spots right and two spots left on the datelist
        For i = 1 To 3
            ' Steps are taken only while the index stays below maxId - 1. With thisIndex = 5 and
            ' maxId = 7, this gives rightSteps = 1.
            If thisIndex + rightSteps < maxId - 1 Then rightSteps += 1
        Next

        For i = 1 To 2
            If thisIndex - leftSteps > 0 Then leftSteps += 1
        Next
        ' Both ends of the window must be keys in datelist, otherwise no test history is
        ' requested. Date.Parse uses the current culture.
        If datelist IsNot Nothing AndAlso datelist.ContainsKey(thisIndex - leftSteps) AndAlso datelist.ContainsKey(thisIndex + rightSteps) Then
            FormSiteNavigator.getTestHistoryPackage(Date.Parse(datelist(thisIndex - leftSteps)), Date.Parse(datelist(thisIndex + rightSteps)))
        End If

    End Sub

#End Region

#Region " -------- Time Range BUtton Management  -------- "

    Private Sub ApplyShortcutPreset(hours As Integer)
        ' The hour count must be set before FetchTicksRecent runs.
        _hoursToFetch = hours
        FetchTicksRecent()
    End Sub

    Private Sub btn1D_Click(sender As Object, e As EventArgs) Handles btn1D.Click
        ' Clear every button's style first so that only the button marked afterwards shows as
        ' active.
        UnMarkShortcutButtons()
        ApplyShortcutPreset(24)
        MarkActiveButton(btn1D)
    End Sub

    Private Sub btn5D_Click(sender As Object, e As EventArgs) Handles btn5D.Click
        UnMarkShortcutButtons()
        ApplyShortcutPreset(24 * 5)
        MarkActiveButton(btn5D)
    End Sub

    Private Sub btn1M_Click(sender As Object, e As EventArgs) Handles btn1M.Click
        UnMarkShortcutButtons()
        ' Presets count a month as 30 days and a year as 365, e.g. 1M = 720 hours, 6M = 4320
        ' hours, 5Y = 43800 hours.
        ApplyShortcutPreset(24 * 30)
        MarkActiveButton(btn1M)
    End Sub

    Private Sub btn3M_Click(sender As Object, e As EventArgs) Handles btn3M.Click
        UnMarkShortcutButtons()
        ApplyShortcutPreset(TICKS_FALLBACK_HOURS_THRESHOLD)
        MarkActiveButton(btn3M)
    End Sub

    Private Sub btn6M_Click(sender As Object, e As EventArgs) Handles btn6M.Click
        UnMarkShortcutButtons()
        ApplyShortcutPreset(24 * 30 * 6)
        MarkActiveButton(btn6M)
    End Sub

    Private Sub btn1Y_Click(sender As Object, e As EventArgs) Handles btn1Y.Click
        UnMarkShortcutButtons()
        ApplyShortcutPreset(24 * 365)
        MarkActiveButton(btn1Y)
    End Sub

    Private Sub btn5Y_Click(sender As Object, e As EventArgs) Handles btn5Y.Click
        UnMarkShortcutButtons()
        ApplyShortcutPreset(24 * 365 * 5)
        MarkActiveButton(btn5Y)
    End Sub

    Private Sub btnYTD_Click(sender As Object, e As EventArgs) Handles btnYTD.Click
        UnMarkShortcutButtons()
        ' CInt rounds the elapsed days. Early on 1 January this gives 0, which is raised to one
        ' day below.
        Dim daysSoFar As Integer = CInt((DateTime.UtcNow - New DateTime(DateTime.UtcNow.Year, 1, 1)).TotalDays)
        If daysSoFar <= 0 Then daysSoFar = 1
        ApplyShortcutPreset(daysSoFar * 24)
        MarkActiveButton(btnYTD)
    End Sub

    Private Sub btnAll_Click(sender As Object, e As EventArgs) Handles btnAll.Click
        UnMarkShortcutButtons()
        Me.Cursor = Cursors.WaitCursor
        EnsureAbsoluteBoundariesLoaded()
        Dim allHours As Integer = 24 * 365 * 10 ' fallback: 10 years
        If Not Double.IsNaN(_absoluteMinOADate) AndAlso Not Double.IsNaN(_absoluteMaxOADate) Then
            Dim spanDays As Double = _absoluteMaxOADate - _absoluteMinOADate
            If spanDays > 0 Then
                ' The full span plus a one-day margin, capped at 20 years (175200 hours). The
                ' fallback above is 87600 hours.
                allHours = CInt(Math.Min(spanDays * 24.0 + 24, 24 * 365 * 20)) ' cap at 20 years
            End If
        End If
        ApplyShortcutPreset(allHours)
        MarkActiveButton(btnAll)
    End Sub

    Private Sub UnMarkShortcutButtons()

        Dim buttons() As Button = {btn1D, btn5D, btn1M, btn3M, btn6M, btn1Y, btn5Y, btnYTD, btnAll}
        For Each btn In buttons
            btn.BackColor = System.Drawing.Color.White
            btn.FlatAppearance.BorderSize = 0
            btn.ForeColor = System.Drawing.ColorTranslator.FromHtml("#1A73E8")
            btn.FlatAppearance.MouseOverBackColor = System.Drawing.ColorTranslator.FromHtml(HOVER_BG)
        Next

    End Sub
    Private Sub MarkActiveButton(btn As Button)
        btn.BackColor = System.Drawing.ColorTranslator.FromHtml("#1A73E8")
        btn.ForeColor = System.Drawing.Color.White
        btn.FlatAppearance.MouseOverBackColor = System.Drawing.ColorTranslator.FromHtml("#1A73E8")
    End Sub


#End Region


#Region " -------- Settings  -------- "


    Private Sub btnAlarmLines_Click(sender As Object, e As EventArgs) Handles btnAlarmLines.Click
        _showAlarmLines = Not _showAlarmLines
        userCustomConfig.ShowAlarmLines = _showAlarmLines

        Dim configPath As String = Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location).ToString()
        configPath = Path.Combine(configPath, "Req", "HistorianConfiguration.txt")
        Dim outputString As String
        outputString = JsonConvert.SerializeObject(userCustomConfig)

        ' Overwrites the whole configuration file with the serialized settings.
        File.WriteAllText(configPath, outputString)

        ' Thresholds are fetched only when the lines are turned on and have not been loaded yet.
        If _showAlarmLines AndAlso _alarmSettingsDS Is Nothing Then
            Me.Cursor = Cursors.WaitCursor
            FetchAlarmThresholds()
            Me.Cursor = Cursors.Default
        End If

        If _xData IsNot Nothing AndAlso _xData.Length > 0 Then
            ' PlotData defaults to autoScale = True, so toggling alarm lines replaces the user's
            ' current zoom.
            PlotData()
        End If
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        OpenSettingsDialog()
    End Sub

    Private Sub OpenSettingsDialog()
        Dim SettingsDialog = New FormHistorianConfig
        Dim res = SettingsDialog.ShowDialog
        SettingsDialog.Dispose()
        If res = DialogResult.OK Then
            Dim mfi = Directory.GetParent(System.Reflection.Assembly.GetExecutingAssembly().Location)
            Dim hconfig As String = Path.Combine(mfi.ToString(), "req", "HistorianConfiguration.txt")
            If File.Exists(hconfig) Then
                Dim strInput = ""
                strInput = System.IO.File.ReadAllText(hconfig)
                Dim loadedConfig = JsonConvert.DeserializeObject(Of clsCustomHistorian)(strInput)
                If loadedConfig IsNot Nothing Then userCustomConfig = loadedConfig
            Else
                ' If the file is missing, an empty one is created and userCustomConfig keeps its
                ' current values.
                File.Create(hconfig).Dispose()
            End If
            _lineColor = userCustomConfig.LineColor
            _cursorLineColor = userCustomConfig.CusorLineColor
            NormalizeRuntimeColors()
            ' A negative AggregateFunction leaves the current aggregate unchanged.
            If userCustomConfig.AggregateFunction >= 0 Then aggregateFunction = userCustomConfig.AggregateFunction

            ' Apply text scale to the chart
            Try
                ' A TextScale of zero or less falls back to 1.0.
                Dim scale = If(userCustomConfig.TextScale > 0, CType(userCustomConfig.TextScale, Double), 1.0R)
                ApplyTextScale(scale)
            Catch ex As Exception
                Debug.WriteLine("[TEXTSCALE] post-settings apply error: " & ex.Message)
            End Try

            If _xData IsNot Nothing AndAlso _xData.Length > 0 Then
                PlotData()
            End If
        End If
    End Sub

#End Region

#Region " ---------- Manage Chart Type -------- "

    Private Sub cboChartType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboChartType.SelectedIndexChanged
        ' Set while the selection is changed in code, so that the change does not trigger a
        ' replot.
        If _suppressChartTypeReplot Then Return
        If _xData IsNot Nothing AndAlso _xData.Length > 0 Then
            PlotData()
        End If
    End Sub

#End Region

End Class
End Namespace
