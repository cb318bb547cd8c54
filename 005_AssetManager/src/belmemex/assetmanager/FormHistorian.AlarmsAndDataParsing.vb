Imports System.Globalization
Imports C1.Win.C1Chart
Imports belmemex.util
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports belmemex.db
Imports System.Data.SqlClient
Imports ScottPlot.WinForms
Imports belmemex.definitions
Imports ScottPlot
Imports ScottPlot.Colormaps
Imports Newtonsoft.Json
Imports AssetManager.belmemex.assetmanager

Namespace belmemex.assetmanager
Partial Public Class FormHistorian
    Inherits BelmemexForm
    ' X-axis labels — parallel to _xData/_yData.  Keeps the exact PDL string for
    ' each data point so that gap-detection markers inserted between points carry a
    ' recognisable empty string that the custom tick generator can skip.
    ' ── Shared Scatter ──
    ' Typed as ScottPlot.Plottables.Scatter so that its data and Color
    ' are type-safe for all calls that update it.
    ' ── Track the exact date boundaries loaded in the current dataset ──
    ' Lets us fetch only data outside these ranges when zooming or panning
    ' ── Absolute date boundaries (queried from database) ──
    ' ── Alarm threshold bounds (Y-axis extents, not time)

    ''' <summary>
    ''' Fetches alarm threshold configuration for the current selected KPI/mloc.
    ''' Stores results in _alarmSettingsDS for quick client-side filtering.
    ''' </summary>
    Private Sub FetchAlarmThresholds()
        Dim swAlarms As Stopwatch = Stopwatch.StartNew()
        Debug.WriteLine("[Historian:Timing] FetchAlarmThresholds() ENTER")

        Try
            Dim assetUUID As String = _ref.UI.activeSelection.historian.AssetUUID

            ' TC-372 & TC-393: Resolve segment asset for alarm fetching
            If isSegment Then
                Dim anchorUUID As String = _ref.UI.activeSelection.historian.SegmentUUID
                ' If the selection has no segment UUID, the form-level historianUUID is used as
                ' the segment anchor.
                If String.IsNullOrWhiteSpace(anchorUUID) Then anchorUUID = historianUUID
                If Not String.IsNullOrWhiteSpace(anchorUUID) Then
                    Try
                        Dim swSeg As Stopwatch = Stopwatch.StartNew()
                        Dim dsSeg As DataSet = PdO.getAssetOnSegmentTableList("", anchorUUID)
                        swSeg.Stop()
                        Debug.WriteLine("[Historian:Timing]   FetchAlarms > getAssetOnSegmentTableList (segment resolve) took " & swSeg.ElapsedMilliseconds & "ms")
                        If dsSeg IsNot Nothing AndAlso dsSeg.Tables.Count > 0 AndAlso dsSeg.Tables(0).Rows.Count > 0 Then
                            ' Only the first asset returned for the segment is used for alarm
                            ' limits.
                            Dim segAssetUUID As String = dsSeg.Tables(0).Rows(0)("asset_UUID").ToString()
                            If Not String.IsNullOrWhiteSpace(segAssetUUID) Then
                                assetUUID = segAssetUUID
                            End If
                        End If
                    Catch segEx As Exception
                        ' A failed segment lookup is logged and the original asset UUID is kept,
                        ' so alarms still load for that asset.
                        Debug.WriteLine("[Historian:Alarms] Segment asset lookup failed for segmentUUID=" & anchorUUID & " error=" & segEx.Message)
                    End Try
                End If
            End If

            Debug.WriteLine("[Historian:Alarms] FetchAlarmThresholds using assetUUID=" & assetUUID & " isSegment=" & isSegment)
            ' With no asset, the alarm data is cleared, so CreateAlarmThresholdLines draws nothing
            ' and clears the legend.
            If String.IsNullOrEmpty(assetUUID) Then
                _alarmSettingsDS = Nothing
                Exit Sub
            End If

            Dim swAL As Stopwatch = Stopwatch.StartNew()
            Dim dsAL As DataSet = PdO.getAssetsList("", assetUUID)
            swAL.Stop()
            Debug.WriteLine("[Historian:Timing]   FetchAlarms > getAssetsList() took " & swAL.ElapsedMilliseconds & "ms")
            If dsAL Is Nothing OrElse dsAL.Tables.Count = 0 OrElse dsAL.Tables(0).Rows.Count = 0 Then
                Debug.WriteLine("[Historian:Alarms] No asset record found for UUID=" & assetUUID)
                _alarmSettingsDS = Nothing
                Exit Sub
            End If

            Dim alarmAssets As DataSet = BelmemexDataset.GetMultiAssetDataset()
            Dim alarmRow As DataRow = alarmAssets.Tables("MultiAssetDataset").NewRow
            alarmRow("asset_org_site") = _siteCode
            alarmRow("asset_UUID") = assetUUID
            alarmAssets.Tables("MultiAssetDataset").Rows.Add(alarmRow)

            Dim swAA As Stopwatch = Stopwatch.StartNew()
            Dim ds As DataSet = PdO.getAssetAA(alarmAssets)
            swAA.Stop()
            Debug.WriteLine("[Historian:Timing]   FetchAlarms > getAssetAA() took " & swAA.ElapsedMilliseconds & "ms")

            Dim dsInner As DataSet = General.GetInnerDataSet(ds, "data_value")
            ' The tables collection matches names without regard to case when there is no
            ' exact-case match. After this rename, the check below for "Asset_AA_Mlocs" finds the
            ' table.
            If dsInner.Tables.Contains("user_aa_mlocs") Then dsInner.Tables("user_aa_mlocs").TableName = "asset_aa_mlocs"

            ' If no Asset_AA_Mlocs data found, try the tmp_id fallback
            If dsInner.Tables("Asset_AA_Mlocs") Is Nothing Then

                Dim alarmLevels As String = dsAL.Tables(0).Rows(0).Item("lc_aa_local_as").ToString()
                ' When the asset uses local levels, the fallback is skipped. The dataset is then
                ' stored even if it lacks the mloc table.
                If alarmLevels = "0" Then   ' 0 = use GLOBAL, 1 = use LOCAL
                    Dim dsTmp As DataSet = New DataSet()
                    dsTmp.Tables.Add(New DataTable("q_belmemex_aa_user_by_tmp_id"))
                    dsTmp.Tables("q_belmemex_aa_user_by_tmp_id").Columns.Add("user_g_aa_id", GetType(System.String))
                    Dim rowTmp As DataRow = dsTmp.Tables(0).NewRow()
                    rowTmp.Item("user_g_aa_id") = dsAL.Tables(0).Rows(0).Item("lc_aa_tmp_id").ToString
                    dsTmp.Tables(0).Rows.Add(rowTmp)
                    Dim swTmp As Stopwatch = Stopwatch.StartNew()
                    ds = PdO.getUserAAByTmpID(dsTmp)
                    swTmp.Stop()
                    Debug.WriteLine("[Historian:Timing]   FetchAlarms > getUserAAByTmpID() (fallback) took " & swTmp.ElapsedMilliseconds & "ms")
                    dsInner = General.GetInnerDataSet(ds, "data_value")
                    If dsInner.Tables.Contains("user_aa_mlocs") Then dsInner.Tables("user_aa_mlocs").TableName = "asset_aa_mlocs"
                End If
            End If
            ' CreateAlarmThresholdLines filters Tables(0) of this set, whichever table comes
            ' first.
            _alarmSettingsDS = dsInner

            If _alarmSettingsDS IsNot Nothing AndAlso _alarmSettingsDS.Tables.Count > 0 Then
                Debug.WriteLine("[Historian:Alarms] Fetched alarm settings: " & _alarmSettingsDS.Tables(0).Rows.Count & " rows")
            Else
                Debug.WriteLine("[Historian:Alarms] No alarm settings data returned")
            End If

        Catch ex As Exception
            Debug.WriteLine("[Historian:Alarms] FetchAlarmThresholds error: " & ex.ToString)
            ' Any failure leaves no alarm data, and the chart is then drawn without threshold
            ' lines.
            _alarmSettingsDS = Nothing
        Finally
            swAlarms.Stop()
            Debug.WriteLine("[Historian:Timing] FetchAlarmThresholds() TOTAL took " & swAlarms.ElapsedMilliseconds & "ms")
        End Try
    End Sub

    ''' <summary>
    ''' Draws horizontal threshold lines on the plot for the current KPI's alarm settings.
    ''' Uses ScottPlot plt.Add.HorizontalLine() with proper ScottPlot 5 syntax.
    ''' </summary>
    Private Sub CreateAlarmThresholdLines(plt As ScottPlot.Plot)
        Try

            ' State is reset on every call, so a NaN Y bound afterwards means no threshold line
            ' was drawn. Each early exit also clears the legend so old labels do not linger.
            _alarmThresholdLines.Clear()
            _alarmThresholdMinY = Double.NaN
            _alarmThresholdMaxY = Double.NaN

            ' If the toggle is off, make sure the legend is cleared and exit early.
            If Not _showAlarmLines Then
                UpdateAlarmLegend(Nothing)
                Exit Sub
            End If

            If _alarmSettingsDS Is Nothing Then
                UpdateAlarmLegend(Nothing)
                Exit Sub
            End If

            If _alarmSettingsDS.Tables.Count = 0 Then
                UpdateAlarmLegend(Nothing)
                Exit Sub
            End If

            If _alarmSettingsDS.Tables(0).Rows.Count = 0 Then
                UpdateAlarmLegend(Nothing)
                Exit Sub
            End If

            ' An mloc id of -1 draws no lines, since the filter needs a concrete belmemex_mloc_id.
            If selectedMlocID = -1 Then
                UpdateAlarmLegend(Nothing)
                Exit Sub
            End If

            ' Filter to caution (1, 2) and severe (5, 6) thresholds only.
            Dim filterExpr As String = String.Format("(belmemex_mloc_id = {0}) AND (calc_type_id = 1 OR calc_type_id = 2 OR calc_type_id = 5 OR calc_type_id = 6)", selectedMlocID)

            Dim rows() As DataRow = _alarmSettingsDS.Tables(0).Select(filterExpr)

            Debug.WriteLine("[Historian:Alarms] CreateAlarmThresholdLines: selectedKPI=" & selectedKPI & " selectedMlocID=" & selectedMlocID & " filter=" & filterExpr & " matched=" & rows.Length)
            If rows.Length = 0 Then
                UpdateAlarmLegend(Nothing)
                Exit Sub
            End If

            ' ── Resolve per-KPI style config with built-in fallback defaults ──
            ' Defaults: Caution = #DEC000 (Yellow/Orange), Severe = #DC143C (Crimson)
            Dim defaultCautionColor As System.Drawing.Color = SafeParseColor(userCustomConfig.WarningLineColor, System.Drawing.Color.FromArgb(222, 192, 0))  ' #DEC000
            Dim defaultSevereColor As System.Drawing.Color = SafeParseColor(userCustomConfig.AlertLineColor, System.Drawing.Color.FromArgb(220, 20, 60))    ' #DC143C
            ' A thickness of zero or less means the user has not set one, so the built-in width
            ' applies.
            Dim defaultCautionThickness As Single = If(userCustomConfig.WarningLineThickness > 0, userCustomConfig.WarningLineThickness, 2.0F)
            Dim defaultSevereThickness As Single = If(userCustomConfig.AlertLineThickness > 0, userCustomConfig.AlertLineThickness, 2.2F)
            Dim defaultCautionPattern As ScottPlot.LinePattern = ParseLinePattern(userCustomConfig.WarningLineStyle, ScottPlot.LinePattern.DenselyDashed)
            Dim defaultSeverePattern As ScottPlot.LinePattern = ParseLinePattern(userCustomConfig.AlertLineStyle, ScottPlot.LinePattern.Solid)

            Dim addedTexts As New List(Of String)

            For Each r As DataRow In rows
                Dim valueString As String = r("value").ToString()
                Dim threshold As Double

                ' Thresholds are parsed with the invariant culture, so only '.' works as the
                ' decimal separator. Readings are parsed with the current culture. A value that
                ' fails to parse drops only that one line.
                If Not Double.TryParse(valueString, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture, threshold) Then
                    Debug.WriteLine("[Historian:Alarms]   Skipping row — cannot parse value: " & valueString)
                    Continue For
                End If

                Dim calcTypeId As Integer = Convert.ToInt32(r("calc_type_id"))
                Dim isSevere As Boolean = (calcTypeId = 5 OrElse calcTypeId = 6)
                Dim isCaution As Boolean = (calcTypeId = 1 OrElse calcTypeId = 2)
                ' Only codes 1 and 5 count as "above". Every other code that passes the filter (2
                ' and 6) is treated as "below".
                Dim isAbove As Boolean = (calcTypeId = 1 OrElse calcTypeId = 5)

                ' Only render caution and severe thresholds
                If Not isCaution AndAlso Not isSevere Then
                    Continue For
                End If

                ' ── Gather per-threshold rendering style from resolved defaults ──
                Dim lineThickness As Single = If(isSevere, defaultSevereThickness, defaultCautionThickness)
                Dim linePattern As ScottPlot.LinePattern = If(isSevere, defaultSeverePattern, defaultCautionPattern)
                Dim lineColor As System.Drawing.Color = If(isSevere, defaultSevereColor, defaultCautionColor)

                ' ── Visibility Toggles: Skip line if disabled by user ──
                Dim isVisible As Boolean = True
                If isCaution AndAlso isAbove Then
                    isVisible = userCustomConfig.ShowWarningAbove
                ElseIf isCaution AndAlso Not isAbove Then
                    isVisible = userCustomConfig.ShowWarningBelow
                ElseIf isSevere AndAlso isAbove Then
                    isVisible = userCustomConfig.ShowAlertAbove
                ElseIf isSevere AndAlso Not isAbove Then
                    isVisible = userCustomConfig.ShowAlertBelow
                End If

                If Not isVisible Then
                    Continue For
                End If

                Dim aboveBelow As String = If(isAbove, "Above", "Below")
                Dim cautionSevere As String = If(isSevere, "Severe", "Caution")
                ' The threshold is shown to one decimal place. For example, a code 5 row with
                ' value 80.25 reads "Severe Above: 80.3".
                Dim text As String = String.Format("{0} {1}: {2:F1}", cautionSevere, aboveBelow, threshold)

                ' ScottPlot 5 HorizontalLine API:
                '   plt.Add.HorizontalLine(y, width, color, linePattern)
                '   Set LegendText directly to distinctly show Caution vs Severe distinctions
                Dim hl As ScottPlot.Plottables.HorizontalLine = plt.Add.HorizontalLine(threshold, 2.0F, Nothing, Nothing)
                CType(hl, ScottPlot.Plottables.AxisLine).Color = ScottPlot.Color.FromColor(lineColor)
                CType(hl, ScottPlot.Plottables.AxisLine).LineWidth = lineThickness
                CType(hl, ScottPlot.Plottables.AxisLine).LinePattern = linePattern
                ' An empty Text keeps the label off the axis. The threshold name appears only
                ' through LegendText and the alarm legend.
                CType(hl, ScottPlot.Plottables.AxisLine).Text = ""
                CType(hl, ScottPlot.Plottables.AxisLine).LegendText = text
                _alarmThresholdLines.Add(hl)
                addedTexts.Add(text)

                ' The Y bounds cover only lines actually added. Hidden or unparseable rows do not
                ' widen them, and they stay NaN when no line is drawn.
                If Double.IsNaN(_alarmThresholdMinY) OrElse threshold < _alarmThresholdMinY Then _alarmThresholdMinY = threshold
                If Double.IsNaN(_alarmThresholdMaxY) OrElse threshold > _alarmThresholdMaxY Then _alarmThresholdMaxY = threshold

                Debug.WriteLine(String.Format("[Historian:Alarms]   Added line: {0} at Y={1} color={2}", text, threshold, lineColor.Name))
            Next

            ' Update the threshold legend with the configured labels on the Plot object
            UpdateAlarmLegend(addedTexts)

        Catch ex As Exception
            Debug.WriteLine("[Historian:Alarms] CreateAlarmThresholdLines error: " & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Safely parses a hex color string (e.g. "#DC143C") to System.Drawing.Color.
    ''' Returns fallback on null/invalid input.
    ''' </summary>
    Private Shared Function SafeParseColor(hex As String, fallback As System.Drawing.Color) As System.Drawing.Color
        If String.IsNullOrWhiteSpace(hex) Then
            Return fallback
        End If

        Try
            ' FromHtml accepts "#RRGGBB" as well as colour names. Anything it rejects falls back
            ' to the default colour.
            Return System.Drawing.ColorTranslator.FromHtml(hex.Trim())
        Catch
            Return fallback
        End Try
    End Function

    ''' <summary>
    ''' Converts a DateTime to PDL format using General.convertTestDateTime.
    ''' </summary>
    Private Function ToPdlDateString(inputDate As DateTime) As String
        ' Seconds are dropped before conversion, so the result has minute resolution only.
        Dim sDate = inputDate.ToString("yyyy-MM-dd HH:mm tt")
        Return General.convertTestDateTime(sDate, 0)
    End Function

    ''' <summary>
    ''' Checks if a DataSet contains at least one row with a real measurement
    ''' (i.e., the "Value" column is not the -99999 sentinel indicating "no data").
    ''' Returns False when the dataset is empty or contains only -99999 placeholder rows.
    ''' </summary>
    Private Function DataSetHasRealValues(dsPL As DataSet) As Boolean
        ' Null, table-less and row-less datasets all count as having no real values.
        If dsPL Is Nothing OrElse dsPL.Tables.Count = 0 OrElse dsPL.Tables(0).Rows.Count = 0 Then
            Return False
        End If
        For Each row As DataRow In dsPL.Tables(0).Rows
            Dim v As Double
            If Double.TryParse(row("Value").ToString(), v) Then
                ' This is an exact comparison with the sentinel. A value that fails to parse is
                ' skipped, not counted as real.
                If v <> -99999 Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Replace rebuilds the arrays and the plot. Append and Prepend merge into the loaded range
    ''' when one exists. When autoScale is False, a Replace keeps the prior axis limits.
    ''' </summary>
    Private Sub ParseAndPlotData(dsPL As DataSet, Optional mergeMode As DataMergeMode = DataMergeMode.Replace, Optional autoScale As Boolean = True)

        ' ── Handle the "no data" edge case ──
        ' When the dataset is empty, Replace mode callers (tab switch etc.) get a
        ' clean empty chart.  Append and Prepend modes are a no-op in this
        ' situation (no new data to add).
        If dsPL Is Nothing OrElse dsPL.Tables.Count = 0 OrElse dsPL.Tables(0).Rows.Count = 0 Then
            ' Only Replace clears the chart and resets the loaded bounds to NaN. An empty page
            ' from a pan must not wipe what is already shown.
            If mergeMode = DataMergeMode.Replace Then
                _xData = Nothing
                _yData = Nothing
                _dateStrings = Nothing
                datelist = Nothing
                _loadedMinOADate = Double.NaN
                _loadedMaxOADate = Double.NaN
                UpdateLatestNonNaNCache()
                ShowEmptyState()
            End If
            Return
        End If

        ' ── Route to DataMerge handler for Append/Prepend modes ──
        ' For Append/Prepend, delegate to specialized handlers that merge new data with existing
        ' When data exists, use merge mode regardless of autoScale flag
        If mergeMode = DataMergeMode.Append AndAlso _xData IsNot Nothing AndAlso _xData.Length > 0 Then
            ParseAndPlotDataAppend(dsPL, autoScale)
            Return
        ElseIf mergeMode = DataMergeMode.Prepend AndAlso _xData IsNot Nothing AndAlso _xData.Length > 0 Then
            ParseAndPlotDataPrepend(dsPL, autoScale)
            Return
        End If
        ' Otherwise (Replace mode or no existing data) — fall through to existing logic below

        ' Get references to certain columns we use to get date/Value pairs in the DS
        Dim pdlDataTbl As DataTable = dsPL.Tables(0)
        Dim pdlDateOrd As Integer = pdlDataTbl.Columns("og_interval").Ordinal
        Dim pdlValueOrd As Integer = pdlDataTbl.Columns("Value").Ordinal

        ' Gather data rows and sort by time data; lets us filter out broken values more easily
        Dim sortedPairs As New SortedDictionary(Of Double, Tuple(Of String, Double))
        For Each row As DataRow In pdlDataTbl.Rows
            Dim iVal As String = row.Item(pdlDateOrd).ToString
            Dim pdlDate As Date
            If Not Date.TryParse(iVal, pdlDate) Then
                Continue For
            End If

            ' ToOADate gives days since 30 Dec 1899 with the time as a day fraction, so noon adds
            ' 0.5 and one minute is 1/1440, about 0.000694. Every X comparison and boundary in
            ' this form uses this unit.
            Dim pdlOADate As Double = pdlDate.ToOADate()
            Dim iData As Double
            ' Parse the value; handle the -99999 sentinel as NaN
            ' but still add it to keep the time positions contiguous.
            If Not Double.TryParse(row.Item(pdlValueOrd).ToString, iData) Then
                iData = Double.NaN
            End If
            If iData = -99999 Then
                iData = Double.NaN
            End If
            ' ── Timeline Interpolation (TC-489): no longer skip -99999 rows ──
            sortedPairs(pdlOADate) = Tuple.Create(iVal, iData)
        Next
        ' This is reached when no row has a parseable date. It returns without touching the
        ' existing arrays or plot, even in Replace mode, unlike the empty-dataset branch above.
        If sortedPairs.Count = 0 Then
            Return
        End If

        ' ── Capture existing axis limits BEFORE we overwrite _xData/_yData ──
        ' Must read them while the arrays still hold the *previous* time range —
        ' otherwise we lose the zoom extent.
        Dim prevMinX As Double = 0
        Dim prevMaxX As Double = 0
        Dim prevMinY As Double = 0
        Dim prevMaxY As Double = 0
        ' Limits must be read while the arrays still describe the previous range. They are
        ' reapplied at the end only when autoScale is False.
        Dim hasPrevLimits As Boolean = TryGetAxisLimits(prevMinX, prevMaxX, prevMinY, prevMaxY)

        ' ── Rebuild anchor arrays from the sorted dictionary ──
        ' Size the arrays to exactly the dictionary's element count.
        Dim count As Integer = sortedPairs.Count

        ' VB array bounds are inclusive, so count - 1 gives exactly count slots.
        _dateStrings = New String(count - 1) {}
        _xData = New Double(count - 1) {}
        _yData = New Double(count - 1) {}

        ' Build a lookup table so PlotData's custom tick generator can format labels
        datelist = New Dictionary(Of Integer, String)(count)

        Dim idx As Integer = 0
        ' Peak starts at 0, so all-negative data shows a peak of 0. With the "#.00" format, 7.5
        ' shows as "7.50" and 0 shows as ".00", because # drops the leading zero.
        Dim peak As Double = 0
        For Each kvp In sortedPairs
            datelist(idx) = kvp.Value.Item1
            _dateStrings(idx) = kvp.Value.Item1
            _xData(idx) = kvp.Key
            _yData(idx) = kvp.Value.Item2
            If Not Double.IsNaN(kvp.Value.Item2) AndAlso kvp.Value.Item2 > peak Then
                peak = kvp.Value.Item2
            End If
            idx += 1
        Next
        ' ── Update loaded date boundaries ──
        _loadedMinOADate = _xData(0)
        _loadedMaxOADate = _xData(_xData.Length - 1)

        ' Insert nil-date / NaN-value break points at gaps larger than the sampling
        ' interval so that the line drawn by PlotData does NOT connect across lunch
        ' breaks, shift boundaries, or other data-collection gaps.
        Call InsertGapBreaks()

        ' ── Guard: if every value is NaN / -99999, do not show a regular plot ──
        ' When there is no real data in the loaded range, either let PlotData widen
        ' the view toward the absolute database boundaries, or show the empty state.
        ' TC-388: Enhanced to search toward absolute boundaries
        Dim hasValidData As Boolean = False
        For vIdx As Integer = 0 To _yData.Length - 1
            If Not Double.IsNaN(_yData(vIdx)) Then
                hasValidData = True
                Exit For
            End If
        Next

        If hasValidData = False Then
            ' Ensure absolute database boundaries are known before widening the view
            EnsureAbsoluteBoundariesLoaded()

            ' Widening is only attempted when both database bounds are known, something was
            ' loaded, and the loaded end is not before the earliest stored reading. Any NaN here
            ' falls through to the empty state.
            Dim canSearchForData As Boolean = (Not Double.IsNaN(_absoluteMinOADate)) AndAlso (Not Double.IsNaN(_absoluteMaxOADate)) AndAlso (Not Double.IsNaN(_loadedMaxOADate)) AndAlso (_loadedMaxOADate >= _absoluteMinOADate)
            If canSearchForData Then
                ' We have absolute boundaries and the currently loaded range intersects them.
                PlotData(False)
                UpdateLatestNonNaNCache()
            Else
                ' No data found in currently loaded range, AND we have no available data range chronologically ahead of us.
                ' Completely safe to clear plots and show empty.
                ShowEmptyState()
                UpdateLatestNonNaNCache()
            End If
            Return
        End If

        ' Update peak value and refresh the latest valid value cache
        lblPeak.Text = Format(peak, "#.00")

        ' Replace always rebuilds the plot. Other modes reach here only when there was no prior
        ' data, so they update the existing scatter in place when it exists.
        If mergeMode = DataMergeMode.Replace OrElse _activeScatter Is Nothing Then
            PlotData(autoScale)
        Else
            UpdateScatterData()
        End If

        UpdateLatestNonNaNCache()

        ' Apply historical zoom if replacing data but keeping manual scale
        If Not autoScale AndAlso hasPrevLimits Then
            SetAxisLimits(prevMinX, prevMaxX, prevMinY, prevMaxY)
        End If
    End Sub

    ''' <summary>
    ''' Appends new data to the end of existing data (when user pans forward past loaded end).
    ''' Filters out any new data before current loaded max to prevent duplicates,
    ''' then concatenates arrays to preserve plot state without full re-render.
    ''' Gap break insertion automatically handles spacing regardless of append amount.
    ''' </summary>
    Private Sub ParseAndPlotDataAppend(dsPL As DataSet, autoScale As Boolean)
        Dim pdlDataTbl As DataTable = dsPL.Tables(0)
        Dim pdlDateOrd As Integer = pdlDataTbl.Columns("og_interval").Ordinal
        Dim pdlValueOrd As Integer = pdlDataTbl.Columns("Value").Ordinal

        ' ── Timeline Interpolation (TC-489): no hardcoded intervals here.
        '    Filter by max date (strictly after the loaded end) and use actual
        '    timestamps delivered by the database.
        Dim lastDateBoundary As Double = _loadedMaxOADate

        ' ── Parse new data, filter to after current max, build arrays ──
        Dim newDateStrings As New List(Of String)(pdlDataTbl.Rows.Count)
        Dim newXValues As New List(Of Double)(pdlDataTbl.Rows.Count)
        Dim newYValues As New List(Of Double)(pdlDataTbl.Rows.Count)

        For Each row As DataRow In pdlDataTbl.Rows
            Dim dateStr As String = row.Item(pdlDateOrd).ToString
            Dim pdlDate As Date

            If Not Date.TryParse(dateStr, pdlDate) Then
                Continue For
            End If

            Dim pdlOADate As Double = pdlDate.ToOADate()
            ' CRITICAL: Only include new data beyond current max to prevent duplicates
            If pdlOADate <= lastDateBoundary Then Continue For

            Dim pdlValue As Double

            If Not Double.TryParse(row.Item(pdlValueOrd).ToString, pdlValue) Then
                pdlValue = Double.NaN
            End If
            If pdlValue = -99999 Then
                pdlValue = Double.NaN
            End If

            ' ── Timeline Interpolation (TC-489): no longer skip -99999 rows ──
            newDateStrings.Add(dateStr)
            newXValues.Add(pdlOADate)
            newYValues.Add(pdlValue)
        Next

        ' If no new data after max, nothing to do
        If newXValues.Count = 0 Then
            Return
        End If

        ' ── Remove stale nil-date / NaN-value gap break markers from the existing
        '    coordinate arrays before concatenating.  The gap breaks were inserted for
        '    the *previous* tail end of the data.
        '    InsertGapBreaks will re-add fresh, correctly-positioned markers below.
        Call StripGapBreakPoints()

        ' ── Build new arrays by concatenating: old + new ──
        ' New data is always after max, so just concatenate instead of sorting
        Dim oldCount As Integer = _xData.Length
        Dim newCount As Integer = newXValues.Count
        Dim totalCount As Integer = oldCount + newCount

        ' Fast path: just concatenate without sorting (new data is always chronologically after)
        ReDim Preserve _xData(0 To totalCount - 1)
        ReDim Preserve _yData(0 To totalCount - 1)
        ReDim Preserve _dateStrings(0 To totalCount - 1)

        ' Append new data into the preserved array slots
        For i As Integer = 0 To newCount - 1
            Dim idx As Integer = oldCount + i
            _xData(idx) = newXValues(i)
            _yData(idx) = newYValues(i)
            _dateStrings(idx) = newDateStrings(i)
        Next

        ' Lightweight datelist rebuild
        datelist = New Dictionary(Of Integer, String)(totalCount)
        For i As Integer = 0 To totalCount - 1
            datelist(i) = _dateStrings(i)
        Next

        ' Update end date boundary
        _loadedMaxOADate = _xData(_xData.Length - 1)

        ' Re-insert nil-date / NaN-value break markers at any new gaps introduced by the
        ' appended data.
        Call InsertGapBreaks()

        ' Update peak value from all data
        Dim newPeak As Double = 0
        For i As Integer = 0 To _yData.Length - 1
            If Not Double.IsNaN(_yData(i)) AndAlso _yData(i) > newPeak Then
                newPeak = _yData(i)
            End If
        Next
        lblPeak.Text = Format(newPeak, "#.00")

        ' Refresh cached latest valid value
        UpdateLatestNonNaNCache()

        ' Update boundary line positions before plotting
        UpdateBoundaryLinePositions()

        ' Use in-place scatter data update instead of PlotData (avoids full re-render)
        If _activeScatter IsNot Nothing Then
            UpdateScatterData()
        Else
            ' Fallback if scatter not yet initialized
            PlotData(autoScale)
        End If
    End Sub

    ''' <summary>
    ''' Prepends new data to the beginning of existing data (when user pans backward past loaded start).
    ''' Filters out any new data after current loaded min to prevent duplicates,
    ''' then concatenates arrays with new data first, followed by old data.
    ''' Gap break insertion automatically handles spacing regardless of prepend amount.
    ''' </summary>
    Private Sub ParseAndPlotDataPrepend(dsPL As DataSet, autoScale As Boolean)
        Dim pdlDataTbl As DataTable = dsPL.Tables(0)
        Dim pdlDateOrd As Integer = pdlDataTbl.Columns("og_interval").Ordinal
        Dim pdlValueOrd As Integer = pdlDataTbl.Columns("Value").Ordinal

        ' ── Timeline Interpolation (TC-489): use actual boundaries, no hardcoded intervals.
        Dim firstDateBoundary As Double = _loadedMinOADate

        ' ── Parse new data, filter to before current min, build arrays ──
        Dim newDateStrings As New List(Of String)(pdlDataTbl.Rows.Count)
        Dim newXValues As New List(Of Double)(pdlDataTbl.Rows.Count)
        Dim newYValues As New List(Of Double)(pdlDataTbl.Rows.Count)

        For Each row As DataRow In pdlDataTbl.Rows
            Dim dateStr As String = row.Item(pdlDateOrd).ToString
            Dim pdlDate As Date

            If Not Date.TryParse(dateStr, pdlDate) Then
                Continue For
            End If

            Dim pdlOADate As Double = pdlDate.ToOADate()
            ' CRITICAL: Only include new data before current min to prevent duplicates
            If pdlOADate >= firstDateBoundary Then Continue For

            Dim pdlValue As Double

            If Not Double.TryParse(row.Item(pdlValueOrd).ToString, pdlValue) Then
                pdlValue = Double.NaN
            End If
            If pdlValue = -99999 Then
                pdlValue = Double.NaN
            End If

            ' ── Timeline Interpolation (TC-489): no longer skip -99999 rows ──
            newDateStrings.Add(dateStr)
            newXValues.Add(pdlOADate)
            newYValues.Add(pdlValue)
        Next

        ' If no new data before min, nothing to do
        If newXValues.Count = 0 Then
            Return
        End If

        ' ── Sort new data chronologically to ensure monotonically increasing x values ──
        If newXValues.Count > 1 Then
            Dim newIndices As Integer() = New Integer(newXValues.Count - 1) {}
            For i As Integer = 0 To newIndices.Length - 1
                newIndices(i) = i
            Next

            Dim newXArray() As Double = newXValues.ToArray()
            Array.Sort(newIndices, Comparer(Of Integer).Create(Function(a, b) newXArray(a).CompareTo(newXArray(b))))

            Dim sorted_newDateStrings As New List(Of String)(newXValues.Count)
            Dim sorted_newXValues As New List(Of Double)(newXValues.Count)
            Dim sorted_newYValues As New List(Of Double)(newXValues.Count)

            For Each idx As Integer In newIndices
                sorted_newDateStrings.Add(newDateStrings(idx))
                sorted_newXValues.Add(newXValues(idx))
                sorted_newYValues.Add(newYValues(idx))
            Next

            newDateStrings = sorted_newDateStrings
            newXValues = sorted_newXValues
            newYValues = sorted_newYValues
        End If

        ' ── Remove stale nil-date / NaN-value gap break markers from the existing
        '    coordinate arrays before concatenating.  The gap breaks were inserted for
        '    the *previous* head of the data.
        '    InsertGapBreaks will re-add fresh, correctly-positioned markers below.
        Call StripGapBreakPoints()

        ' ── Build new arrays by concatenating: new + old ──
        Dim oldCount As Integer = _xData.Length
        Dim newCount As Integer = newXValues.Count
        Dim totalCount As Integer = oldCount + newCount

        Dim combinedX(0 To totalCount - 1) As Double
        Dim combinedY(0 To totalCount - 1) As Double
        Dim combinedDateStrings(0 To totalCount - 1) As String
        ' Copy new data first
        For i As Integer = 0 To newCount - 1
            combinedX(i) = newXValues(i)
            combinedY(i) = newYValues(i)
            combinedDateStrings(i) = newDateStrings(i)
        Next

        ' Copy old data after
        Array.Copy(_xData, 0, combinedX, newCount, oldCount)
        Array.Copy(_yData, 0, combinedY, newCount, oldCount)
        ' If _dateStrings is missing, the old slots keep null labels.
        If _dateStrings IsNot Nothing Then
            Array.Copy(_dateStrings, 0, combinedDateStrings, newCount, Math.Min(oldCount, _dateStrings.Length))
        End If

        ' Replace arrays
        _xData = combinedX
        _yData = combinedY
        _dateStrings = combinedDateStrings

        ' Update datelist dictionary
        datelist = New Dictionary(Of Integer, String)(totalCount)
        For i As Integer = 0 To totalCount - 1
            datelist(i) = _dateStrings(i)
        Next

        ' Update start date boundary
        _loadedMinOADate = _xData(0)

        ' Re-insert nil-date / NaN-value break markers at any new gaps introduced by the
        ' prepended data.
        Call InsertGapBreaks()

        ' Update peak value from all data
        Dim newPeak As Double = 0
        For i As Integer = 0 To _yData.Length - 1
            If Not Double.IsNaN(_yData(i)) AndAlso _yData(i) > newPeak Then
                newPeak = _yData(i)
            End If
        Next
        lblPeak.Text = Format(newPeak, "#.00")

        ' Refresh cached latest valid value
        UpdateLatestNonNaNCache()

        ' Update boundary line positions before plotting
        UpdateBoundaryLinePositions()

        ' Use in-place scatter data update instead of PlotData (avoids full re-render)
        If _activeScatter IsNot Nothing Then
            UpdateScatterData()
        Else
            ' Fallback if scatter not yet initialized
            PlotData(autoScale)
        End If
    End Sub

    ' ── Gap-break helper ──
    ' Removes nil-date / NaN-value sentinel markers inserted by InsertGapBreaks so that
    ' the core coordinate arrays (_xData/_yData/_dateStrings) hold ONLY real data.
    Private Sub StripGapBreakPoints()
        ' This returns when nothing is loaded. A missing date array would also make marker
        ' detection impossible.
        If _xData Is Nothing OrElse _dateStrings Is Nothing Then Return

        Dim keptCount As Integer = 0
        For s As Integer = 0 To _dateStrings.Length - 1
            If Not String.IsNullOrEmpty(_dateStrings(s)) Then keptCount += 1
        Next
        ' Real entries always carry a non-empty date string, because a row whose date fails to
        ' parse is never added. An empty or null string therefore marks a gap point only, and
        ' equal counts mean there is nothing to strip.
        If keptCount = _xData.Length Then Return  ' No gap markers present

        Dim cleanX(0 To keptCount - 1) As Double
        Dim cleanY(0 To keptCount - 1) As Double
        Dim cleanL(0 To keptCount - 1) As String
        Dim ki As Integer = 0
        For k As Integer = 0 To _xData.Length - 1
            If String.IsNullOrEmpty(_dateStrings(k)) Then Continue For   ' skip NaN gap markers
            cleanX(ki) = _xData(k)
            cleanY(ki) = _yData(k)
            cleanL(ki) = _dateStrings(k)
            ki += 1
        Next
        _xData = cleanX
        _yData = cleanY
        _dateStrings = cleanL
    End Sub

End Class
End Namespace
