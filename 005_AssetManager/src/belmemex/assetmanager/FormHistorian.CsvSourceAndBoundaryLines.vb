Imports belmemex.util
Imports Newtonsoft.Json.Linq
Imports BelteDor
Imports System.Globalization
Imports ScottPlot
Imports ScottPlot.TickGenerators

Namespace belmemex.assetmanager
Partial Public Class FormHistorian
    Inherits Global.belmemex.util.BelmemexForm

#Region "Class Variables"

    ' Row-based aggregation fallback thresholds.
    ' When the estimated row count exceeds TICKS_FALLBACK_ROW_THRESHOLD, use aggregated history.

    ' Date boundary lines: vertical lines at STARTDATE and PRESENT.
    ' LATEST text label sits beside the boundary line at the top of the plot.

#End Region

#Region "CSV Historian Source"

    ''' <summary>
    ''' Returns False on a missing path, an empty file, a missing header, missing columns, zero
    ''' usable rows or any exception. _csvHistorianData is assigned only on success, so a failed
    ''' load keeps the previous data.
    ''' </summary>
    Private Function TryLoadHistorianCsvData(filePath As String) As Boolean
        Try
            If String.IsNullOrWhiteSpace(filePath) OrElse Not System.IO.File.Exists(filePath) Then
                Return False
            End If

            Dim parsedData As New SortedDictionary(Of Double, Tuple(Of String, Double))()
            Using parser As New FileIO.TextFieldParser(filePath)
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.SetDelimiters(",")
                parser.HasFieldsEnclosedInQuotes = True
                parser.TrimWhiteSpace = True

                ' An empty file fails without a message, unlike the missing-column and no-row
                ' cases.
                If parser.EndOfData Then
                    Return False
                End If

                Dim headers = parser.ReadFields()
                If headers Is Nothing OrElse headers.Length = 0 Then
                    Return False
                End If

                Dim datetimeIndex = GetCsvColumnIndex(headers, "gmt_event", "og_interval", "datetime", "timestamp")
                Dim valueIndex = GetCsvColumnIndex(headers, "data_value", "value")
                If datetimeIndex < 0 OrElse valueIndex < 0 Then
                    MessageBox.Show(
                        MultiLang.Translate("CSV must include gmt_event and data_value columns."),
                        MultiLang.Translate("Historian"),
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Warning
                    )
                    Return False
                End If

                While Not parser.EndOfData
                    Dim fields = parser.ReadFields()
                    If fields Is Nothing Then Continue While
                    ' Rows shorter than either required column are skipped rather than padded.
                    If datetimeIndex >= fields.Length OrElse valueIndex >= fields.Length Then Continue While

                    Dim dateText = (If(fields(datetimeIndex), "")).Trim()
                    Dim valueText = (If(fields(valueIndex), "")).Trim()
                    ' A blank date drops the row. A blank value does not; it becomes NaN further
                    ' down.
                    If String.IsNullOrWhiteSpace(dateText) Then Continue While

                    Dim parsedDate As DateTime
                    ' The invariant parse treats unzoned text as UTC. The fallback parse uses the
                    ' current culture and local time, so the two paths can place the same text at
                    ' different instants.
                    If Not DateTime.TryParse(dateText, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AdjustToUniversal Or Globalization.DateTimeStyles.AssumeUniversal, parsedDate) Then
                        If Not DateTime.TryParse(dateText, parsedDate) Then
                            Continue While
                        End If
                    End If

                    Dim numericValue As Double
                    If Not Double.TryParse(valueText, Globalization.NumberStyles.Any And Not Globalization.NumberStyles.AllowThousands, Globalization.CultureInfo.InvariantCulture, numericValue) Then
                        If Not Double.TryParse(valueText, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, numericValue) Then
                            ' A row with a date but an unreadable value is kept as NaN, not
                            ' dropped. BuildHistorianCsvDataSet writes it out as an empty string.
                            numericValue = Double.NaN
                        End If
                    End If

                    ' Rows are keyed by their OADate, so a later row with the same timestamp
                    ' overwrites an earlier one. The stored text keeps milliseconds so that it
                    ' matches the og_interval format the plot code reads.
                    parsedData(parsedDate.ToOADate()) = Tuple.Create(parsedDate.ToString("yyyy-MM-dd HH:mm:ss.fff"), numericValue)
                End While
            End Using

            If parsedData.Count = 0 Then
                MessageBox.Show(
                    MultiLang.Translate("No valid CSV rows were found for Historian."),
                    MultiLang.Translate("Historian"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning
                )
                Return False
            End If

            _csvHistorianData = parsedData
            ' SortedDictionary keeps its keys in ascending order, so First and Last are the
            ' earliest and latest readings.
            _absoluteMinOADate = _csvHistorianData.Keys.First()
            _absoluteMaxOADate = _csvHistorianData.Keys.Last()
            Return True
        Catch ex As Exception
            Debug.WriteLine("[Historian:CSV] TryLoadHistorianCsvData error: " & ex.ToString())
            MessageBox.Show(
                MultiLang.Translate("Failed to read Historian simulation CSV."),
                MultiLang.Translate("Historian"),
                MessageBoxButtons.OK,
                MessageBoxIcon.Error
            )
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns the column index of the first matching header case-insensitively, or -1 if not found.
    ''' </summary>
    Private Shared Function GetCsvColumnIndex(headers As String(), ParamArray candidates As String()) As Integer
        For i As Integer = 0 To headers.Length - 1
            Dim header = (If(headers(i), "")).Trim()
            For Each candidate In candidates
                ' Headers are scanned in column order, so the first matching column wins, not the
                ' first candidate. With headers "value,data_value" the result is index 0.
                If String.Equals(header, candidate, StringComparison.OrdinalIgnoreCase) Then
                    Return i
                End If
            Next
        Next
        Return -1
    End Function

    ''' <summary>Returns the TimeSpan for a given interval type and duration count.</summary>
    Private Function GetSpanForInterval(intervalKind As INTERVALTYPE, duration As Integer) As TimeSpan
        Select Case intervalKind
            ' The unit is one step coarser than the interval kind: Minute with duration 6 gives 6
            ' hours, Hour with duration 3 gives 3 days. A duration of zero or less counts as 1.
            Case INTERVALTYPE.Minute : Return TimeSpan.FromHours(Math.Max(1, duration))
            Case INTERVALTYPE.Hour   : Return TimeSpan.FromDays(Math.Max(1, duration))
            Case INTERVALTYPE.Day    : Return TimeSpan.FromDays(Math.Max(1, duration))
            Case INTERVALTYPE.Week   : Return TimeSpan.FromDays(Math.Max(1, duration) * 7)
            Case Else                : Return TimeSpan.FromDays(1)
        End Select
    End Function

    ''' <summary>
    ''' Builds a synthetic DataSet from the loaded CSV data for a given date window.
    ''' Columns: og_interval (String, "yyyy-MM-dd HH:mm:ss.fff"), Value (String, numeric text).
    ''' </summary>
    Private Function BuildHistorianCsvDataSet(windowStart As DateTime, windowEnd As DateTime) As DataSet
        Dim ds As New DataSet()
        Dim dt As New DataTable("q_belmemex_time_series_data")
        dt.Columns.Add("og_interval", GetType(String))
        dt.Columns.Add("Value", GetType(String))

        If _csvHistorianData IsNot Nothing Then
            For Each kvp In _csvHistorianData
                Dim rowDate = DateTime.FromOADate(kvp.Key)
                ' Every call scans the whole dictionary, and both window bounds are inclusive.
                If rowDate >= windowStart AndAlso rowDate <= windowEnd Then
                    Dim row = dt.NewRow()
                    row("og_interval") = kvp.Value.Item1
                    ' Writing with the invariant culture lets the reader parse the text back the
                    ' same way under any locale.
                    row("Value") = If(Double.IsNaN(kvp.Value.Item2), "", kvp.Value.Item2.ToString(Globalization.CultureInfo.InvariantCulture))
                    dt.Rows.Add(row)
                End If
            Next
        End If

        ds.Tables.Add(dt)
        Return ds
    End Function

    ''' <summary>Serves a "most recent" historian request from the CSV file.</summary>
    Private Function TryServeCsvRecent(intervalKind As INTERVALTYPE, duration As Integer) As Boolean
        ' False tells the caller that the CSV source is off or empty and the request must go
        ' elsewhere.
        If Not (_useCsvHistorianSource AndAlso _csvHistorianData IsNot Nothing AndAlso _csvHistorianData.Count > 0) Then
            Return False
        End If
        Dim span As TimeSpan = GetSpanForInterval(intervalKind, duration)
        ' The window ends at the last CSV row, not at the current clock, so an old file still
        ' shows its final readings.
        Dim lastOA As Double = _csvHistorianData.Keys.Last()
        Dim windowEnd As DateTime = DateTime.FromOADate(lastOA)
        Dim windowStart As DateTime = windowEnd.Subtract(span)
        Dim ds As DataSet = BuildHistorianCsvDataSet(windowStart, windowEnd)
        ParseAndPlotData(ds, DataMergeMode.Replace, True)
        Return True
    End Function

    ''' <summary>Serves a "centered on date" historian request from the CSV file.</summary>
    Private Function TryServeCsvCentered(intervalKind As INTERVALTYPE, duration As Integer, centerDate As DateTime) As Boolean
        If Not (_useCsvHistorianSource AndAlso _csvHistorianData IsNot Nothing AndAlso _csvHistorianData.Count > 0) Then
            Return False
        End If
        Dim span As TimeSpan = GetSpanForInterval(intervalKind, duration)
        ' Integer tick division halves the span. For a 7-day span centred at noon, the window runs
        ' from 3.5 days before to 3.5 days after.
        Dim windowStart As DateTime = centerDate.Subtract(TimeSpan.FromTicks(span.Ticks \ 2))
        Dim windowEnd As DateTime = windowStart.Add(span)
        Dim ds As DataSet = BuildHistorianCsvDataSet(windowStart, windowEnd)
        ' An empty window still returns True, so the caller does not fall back to the service and
        ' the current plot is left as it is.
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return True
        End If
        ParseAndPlotData(ds, DataMergeMode.Replace, True)
        Return True
    End Function

    ''' <summary>Serves a "previous interval" historian request from the CSV file.</summary>
    Private Function TryServeCsvPrevious(intervalKind As INTERVALTYPE, duration As Integer, anchorDate As DateTime) As Boolean
        If Not (_useCsvHistorianSource AndAlso _csvHistorianData IsNot Nothing AndAlso _csvHistorianData.Count > 0) Then
            Return False
        End If
        Dim span As TimeSpan = GetSpanForInterval(intervalKind, duration)
        Dim olderEnd As DateTime = anchorDate
        Dim olderStart As DateTime = olderEnd.Subtract(span)
        Dim ds As DataSet = BuildHistorianCsvDataSet(olderStart, olderEnd)
        ' Both window ends are inclusive, so a row exactly at anchorDate falls inside this window.
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return True
        ParseAndPlotData(ds, DataMergeMode.Prepend, False)
        Return True
    End Function

    ''' <summary>Serves a "next interval" historian request from the CSV file.</summary>
    Private Function TryServeCsvNewer(intervalKind As INTERVALTYPE, duration As Integer, anchorDate As DateTime) As Boolean
        If Not (_useCsvHistorianSource AndAlso _csvHistorianData IsNot Nothing AndAlso _csvHistorianData.Count > 0) Then
            Return False
        End If
        Dim span As TimeSpan = GetSpanForInterval(intervalKind, duration)
        Dim newerStart As DateTime = anchorDate
        Dim newerEnd As DateTime = newerStart.Add(span)
        Dim ds As DataSet = BuildHistorianCsvDataSet(newerStart, newerEnd)
        If ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then Return True
        ParseAndPlotData(ds, DataMergeMode.Append, False)
        Return True
    End Function

#End Region


#Region "Private"
    Private Sub FillComboAggregate(str As String)
        Dim tokens As String() = str.Split(New Char() {","c})
        Dim s As String
        Dim temp As String()
        For Each s In tokens
            temp = Split(s, "|")
            ' Each token must be "name|id". A token without "|", a non-numeric id or a repeated
            ' name throws, and nothing here catches it.
            aggregationDictionary.Add(temp(0), CInt(temp(1)))
        Next

    End Sub

    Private Sub FillComboKPI(jsonString As String)
        Dim selectedAssetTypeID As String = CStr(selectedBelmemexASTypeID)
        Try


            ' Parse the JSON string
            Dim jsonObject As JObject = JObject.Parse(jsonString)

            ' Create a dictionary to hold the AssetTypes data
            Dim assetTypesDictionary As New Dictionary(Of String, List(Of Integer))

            ' Convert the AssetTypes object to a dictionary
            Dim assetTypes As JObject = jsonObject("formHistorian_AssetTypes").ToObject(Of JObject)()
            For Each assetType As JProperty In assetTypes.Properties()
                Dim key As String = assetType.Name
                Dim values As List(Of Integer) = assetType.Value.ToObject(Of List(Of Integer))()
                assetTypesDictionary.Add(key, values)
            Next

            ' Get the AssetSectionMappings array
            Dim assetSectionMappings As JArray = jsonObject("formHistorian_AssetSectionIDMappings").ToObject(Of JArray)()

            ' Loop through the AssetSectionMappings to find the selected AssetTypeID
            For Each assetSectionMapping As JObject In assetSectionMappings
                ' The IDs are compared as text and the first match wins. If nothing matches,
                ' selectedSectionID keeps its previous value.
                If assetSectionMapping("BELMEMEX_AS_TYPE_ID").ToString() = selectedAssetTypeID Then
                    selectedSectionID = CInt(assetSectionMapping("BELMEMEX_AS_SECT_ID").ToString())
                    Exit For
                End If
            Next


            ' Get the KPIRelation array
            Dim kpiRelationsJson As JArray = jsonObject("formHistorian_KPIRelation").ToObject(Of JArray)()

            ' Loop through each KPI relation JSON object
            For Each kpiRelationJson As JObject In kpiRelationsJson
                ' Read the KPI relation fields
                Dim kpiDisplayName As String = kpiRelationJson("KPI_DISPLAY_NAME").ToString()
                Dim kpiId As String = kpiRelationJson("KPI_ID").ToString()
                Dim assetType As String = kpiRelationJson("ASSET_TYPE").ToString()

                If assetTypesDictionary.ContainsKey(assetType) AndAlso assetTypesDictionary(assetType).Contains(Convert.ToInt32(selectedAssetTypeID)) Then
                    ' A duplicate display name throws ArgumentException. The Catch below then
                    ' stops the loop, and the items added before it stay in the combo.
                    kpiRelationshipDictionary.Add(kpiDisplayName, CInt(kpiId))
                    cboKPI.Items.Add(kpiDisplayName)
                End If
            Next

        Catch ex As Exception
            ' A missing JSON key throws here too, leaving the dictionaries and the combo partly
            ' filled.
            MessageBox.Show("An error occurred: " & ex.Message)
        End Try

    End Sub

    ''' <summary>Returns True when the estimated row count for a window exceeds the tick threshold.</summary>
    Private Function ShouldUseAggregatedFallback(hoursSpan As Integer) As Boolean
        ' Spans under 2160 hours never aggregate, whatever the cadence. At 2160 hours with a
        ' 5-minute cadence the estimate is 25,920 rows, over 20,000, so the summarised data is
        ' used. With a 10-minute cadence the estimate is 12,960 rows, so raw data is used.
        If hoursSpan < TICKS_FALLBACK_HOURS_THRESHOLD Then
            Return False
        End If
        ' An unmeasured or zero cadence cannot give a row estimate, so the raw data is used.
        If _medianCadenceMinutes <= 0 Then
            Return False
        End If

        Dim estimatedRows As Double = hoursSpan * 60.0R / _medianCadenceMinutes
        Dim shouldAggregate As Boolean = estimatedRows > TICKS_FALLBACK_ROW_THRESHOLD
        If shouldAggregate Then
            Debug.WriteLine($"[FALLBACK] hoursSpan={hoursSpan} medianCadenceMin={_medianCadenceMinutes:F2} estRows={estimatedRows:F0} > {TICKS_FALLBACK_ROW_THRESHOLD} -> using aggregated fallback")
        End If
        Return shouldAggregate
    End Function

    ''' <summary>
    ''' If GetLimits throws, the ByRef arguments keep whatever the caller passed in.
    ''' </summary>
    Private Function TryGetAxisLimits(ByRef xMin As Double, ByRef xMax As Double, ByRef yMin As Double, ByRef yMax As Double) As Boolean
        Try
            Dim limits As ScottPlot.AxisLimits = formsPlot1.Plot.Axes.GetLimits()
            xMin = limits.Left
            xMax = limits.Right
            yMin = limits.Bottom
            yMax = limits.Top
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub SetAxisLimits(xMin As Double, xMax As Double, yMin As Double, yMax As Double)
        Try
            ' Suppresses the limits-changed event for this render, so setting limits from code
            ' does not run the handler a second time.
            formsPlot1.Plot.RenderManager.DisableAxisLimitsChangedEventOnNextRender = True
            formsPlot1.Plot.Axes.SetLimits(xMin, xMax, yMin, yMax)
            formsPlot1.Refresh()
        Catch ex As Exception
            Debug.WriteLine("SetAxisLimits error: " & ex.ToString())
        End Try
    End Sub

    Private Sub UpdateZoomIndicator(visibleSpanDays As Double)
        ' Zoom indicator label was removed from the UI; retained as a no-op stub
        ' so existing call sites compile without change.
    End Sub

    Private Shared Function FormatVisibleSpan(spanDays As Double) As String
        ' Months use 30.44 days and years 365.25. For example, 0.5 days reads "12.0 hours" and 90
        ' days reads "3.0 months".
        If spanDays < (1.0R / 24.0R) Then Return $"{spanDays * 24.0R * 60.0R:0.0} min"
        If spanDays < 1.0R Then Return $"{spanDays * 24.0R:0.0} hours"
        If spanDays < 60.0R Then Return $"{spanDays:0.0} days"
        If spanDays < 365.0R Then Return $"{spanDays / 30.44R:0.0} months"
        Return $"{spanDays / 365.25R:0.0} years"
    End Function

    Private Shared Function FormatTimeAgo(daysDelta As Double) As String
        ' Negative deltas, meaning future timestamps, and anything under one minute both read as
        ' "now".
        If daysDelta < 0.0R Then Return "now"
        If daysDelta < (1.0R / 1440.0R) Then Return "now"
        If daysDelta < (1.0R / 24.0R) Then Return $"{daysDelta * 1440.0R:0} min ago"
        If daysDelta < 1.0R Then Return $"{daysDelta * 24.0R:0.0} hr ago"
        If daysDelta < 30.0R Then Return $"{daysDelta:0.0} days ago"
        If daysDelta < 365.0R Then Return $"{daysDelta / 30.44R:0.0} mo ago"
        Return $"{daysDelta / 365.25R:0.0} yr ago"
    End Function

#End Region

#Region "Date Boundary Lines"

    ''' <summary>Hides the boundary lines when the corresponding date is outside the visible X range.</summary>
    Private Sub UpdateBoundaryLineVisibility(xMin As Double, xMax As Double)
        Try
            If _startBoundaryLine IsNot Nothing Then
                ' A NaN date always hides the line.
                _startBoundaryLine.IsVisible = (Not Double.IsNaN(_loadedMinOADate) AndAlso _loadedMinOADate >= xMin AndAlso _loadedMinOADate <= xMax)
            End If
            If _presentBoundaryLine IsNot Nothing Then
                _presentBoundaryLine.IsVisible = (Not Double.IsNaN(_loadedMaxOADate) AndAlso _loadedMaxOADate >= xMin AndAlso _loadedMaxOADate <= xMax)
            End If
        Catch ex As Exception
            Debug.WriteLine("UpdateBoundaryLineVisibility error: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>Creates the STARTDATE and PRESENT boundary lines on the plot.</summary>
    Private Sub CreateBoundaryLines(plt As ScottPlot.Plot)
        Try
            ' With either date unset, no lines are made. The update routines check for Nothing and
            ' skip.
            If Double.IsNaN(_loadedMinOADate) OrElse Double.IsNaN(_loadedMaxOADate) Then Return

            ' STARTDATE boundary: thin gray dashed line (no label — X axis tick serves this purpose)
            _startBoundaryLine = plt.Add.VerticalLine(_loadedMinOADate, 2)
            _startBoundaryLine.Color = ScottPlot.Color.FromColor(System.Drawing.Color.FromArgb(180, 100, 100, 100))
            _startBoundaryLine.LineWidth = 1
            _startBoundaryLine.LinePattern = ScottPlot.LinePattern.Dashed
            ' Created hidden; UpdateBoundaryLineVisibility shows it once its date is in view.
            _startBoundaryLine.IsVisible = False
            Try
                _startBoundaryLine.LegendText = ""
            Catch
            End Try

            ' PRESENT boundary: solid thicker line with "LATEST" text label near the top edge
            _presentBoundaryLine = plt.Add.VerticalLine(_loadedMaxOADate, 2)
            _presentBoundaryLine.Color = ScottPlot.Color.FromColor(System.Drawing.Color.FromArgb(255, 26, 115, 232))
            _presentBoundaryLine.LineWidth = 2
            _presentBoundaryLine.LinePattern = ScottPlot.LinePattern.Solid
            _presentBoundaryLine.Text = ""
            _presentBoundaryLine.LegendText = ""
            _presentBoundaryLine.IsVisible = False

            ' Add the "LATEST" label as a top label so it does not cover series data.
            Try
                ' The Y of 0 is only a starting point; UpdateLatestLabelY moves the label near the
                ' top of the view.
                _latestTextLabel = plt.Add.Text("LATEST", _loadedMaxOADate, 0)
                ' A text scale of zero or less falls back to 1. A scale of 1.5 gives 13.5 points.
                _latestTextLabel.LabelFontSize = CSng(9.0R * If(_textScale > 0.0R, _textScale, 1.0R))
                _latestTextLabel.LabelBold = True
                _latestTextLabel.LabelFontColor = ScottPlot.Color.FromColor(System.Drawing.Color.FromArgb(255, 26, 115, 232))
                _latestTextLabel.LabelAlignment = ScottPlot.Alignment.LowerCenter
                _latestTextLabel.IsVisible = False
                Try
                    _latestTextLabel.LabelBackgroundColor = ScottPlot.Color.FromColor(System.Drawing.Color.White)
                    _latestTextLabel.LabelBorderColor = ScottPlot.Color.FromColor(System.Drawing.Color.White)
                    _latestTextLabel.LabelPadding = 4
                Catch
                End Try
            Catch
                ' If the separate label cannot be made, the present line carries the LATEST text
                ' itself. The later label updates then skip, since the field is Nothing.
                _latestTextLabel = Nothing
                Try
                    _presentBoundaryLine.Text = "LATEST"
                Catch
                End Try
            End Try
        Catch ex As Exception
            Debug.WriteLine("CreateBoundaryLines error: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>Updates boundary line positions after a data reload.</summary>
    Private Sub UpdateBoundaryLinePositions()
        Try
            If _startBoundaryLine IsNot Nothing AndAlso Not Double.IsNaN(_loadedMinOADate) Then
                _startBoundaryLine.X = _loadedMinOADate
            End If
            If _presentBoundaryLine IsNot Nothing AndAlso Not Double.IsNaN(_loadedMaxOADate) Then
                _presentBoundaryLine.X = _loadedMaxOADate
            End If
            If _latestTextLabel IsNot Nothing AndAlso Not Double.IsNaN(_loadedMaxOADate) Then
                ' Only X follows the new date; Y keeps its last docked position.
                _latestTextLabel.Location = New ScottPlot.Coordinates(_loadedMaxOADate, _latestTextLabel.Location.Y)
            End If
        Catch ex As Exception
            Debug.WriteLine("UpdateBoundaryLinePositions error: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the "LATEST" text label docked near the top of the visible Y range when the
    ''' present boundary date is inside the X view. The label is toggled visible only when
    ''' the present date is within the current X range — mirroring the border-line visibility rule.
    ''' </summary>
    Private Sub UpdateLatestLabelY(xMin As Double, xMax As Double, yMin As Double, yMax As Double)
        Try
            If _latestTextLabel Is Nothing Then Return
            If Double.IsNaN(_loadedMaxOADate) Then
                _latestTextLabel.IsVisible = False
                Return
            End If
            ' Both ends are inclusive, the same rule UpdateBoundaryLineVisibility uses for the
            ' line.
            Dim presentVisible As Boolean = (_loadedMaxOADate >= xMin AndAlso _loadedMaxOADate <= xMax)
            _latestTextLabel.IsVisible = presentVisible
            If Not presentVisible Then Return

            ' The floor stops a flat Y range from putting the label on the edge. With Y from 0 to
            ' 200, the label sits at 190, which is 5% below the top.
            Dim pad As Double = Math.Max(0.000001, yMax - yMin)
            Dim labelY As Double = yMax - (pad * 0.05R)
            _latestTextLabel.Location = New ScottPlot.Coordinates(_loadedMaxOADate, labelY)
        Catch ex As Exception
            Debug.WriteLine("UpdateLatestLabelY error: " & ex.ToString())
        End Try
    End Sub

    Private Sub UpdateAlarmLegend(legendEntries As List(Of String))
        ' Alarm threshold legend indicator was removed from the UI; no-op stub.
    End Sub

    ''' <summary>
    ''' Expands the Y-axis limits to include the alarm threshold values if they exist,
    ''' ensuring the threshold label is visible even if data doesn't reach that level.
    ''' Only applies if the thresholds are within a reasonable range (within 1.5x the current data range).
    ''' </summary>
    Private Sub ExpandYAxisToIncludeAlarmThresholds(plt As ScottPlot.Plot)
        ' Both thresholds must be set; if only one is set, the axis is not expanded at all.
        If Double.IsNaN(_alarmThresholdMinY) OrElse Double.IsNaN(_alarmThresholdMaxY) Then Return

        Try
            Dim limits As ScottPlot.AxisLimits = plt.Axes.GetLimits()
            Dim currentYMin As Double = limits.Bottom
            Dim currentYMax As Double = limits.Top

            Dim newYMin As Double = currentYMin
            Dim newYMax As Double = currentYMax
            Dim needsExpansion As Boolean = False

            ' Check each threshold and only include it if it's within reasonable bounds
            If ShouldIncludeAlarmThresholdInYAxis(currentYMin, currentYMax, _alarmThresholdMinY) Then
                newYMin = Math.Min(newYMin, _alarmThresholdMinY)
                needsExpansion = True
            End If

            If ShouldIncludeAlarmThresholdInYAxis(currentYMin, currentYMax, _alarmThresholdMaxY) Then
                newYMax = Math.Max(newYMax, _alarmThresholdMaxY)
                needsExpansion = True
            End If

            Debug.WriteLine($"[Historian:Alarms] ExpandYAxis check: currentY=[{currentYMin:0.###}, {currentYMax:0.###}] thresholds=[{_alarmThresholdMinY:0.###}, {_alarmThresholdMaxY:0.###}]")

            If Not needsExpansion Then
                Debug.WriteLine($"[Historian:Alarms] ExpandYAxis skipped — thresholds are too far from data range")
                Return
            End If

            ' Nothing to do if the limits did not change
            If Math.Abs(newYMin - currentYMin) < 0.000001 AndAlso Math.Abs(newYMax - currentYMax) < 0.000001 Then Return

            ' Add a small padding around the threshold range (about 5% of expanded range)
            Dim pad As Double = Math.Max(0.001, newYMax - newYMin)
            Dim padding As Double = pad * 0.05
            plt.Axes.SetLimits(limits.Left, limits.Right, newYMin - padding, newYMax + padding)
            Debug.WriteLine($"[Historian:Alarms] ExpandYAxis applied: newY=[{(newYMin - padding):0.###}, {(newYMax + padding):0.###}]")
        Catch ex As Exception
            Debug.WriteLine("ExpandYAxisToIncludeAlarmThresholds error: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Determines if an alarm threshold value should be included in the Y-axis range.
    ''' Returns True if the threshold is within 1.5x of the current data range, to avoid
    ''' stretching the axes to accommodate thresholds that are far from the sensor data.
    ''' </summary>
    Private Function ShouldIncludeAlarmThresholdInYAxis(currentMin As Double, currentMax As Double, thresholdValue As Double) As Boolean
        If Double.IsNaN(thresholdValue) Then Return False

        ' If threshold is already within the current range, always include it
        If thresholdValue >= currentMin AndAlso thresholdValue <= currentMax Then
            Return True
        End If

        ' Otherwise, check if it's within reasonable distance (1.5x the current range)
        Dim currentRange As Double = Math.Max(0.001, currentMax - currentMin)
        Dim maxDistance As Double = currentRange * 1.5

        If thresholdValue < currentMin Then
            Return currentMin - thresholdValue <= maxDistance
        Else
            Return thresholdValue - currentMax <= maxDistance
        End If
    End Function


#End Region

End Class
End Namespace
