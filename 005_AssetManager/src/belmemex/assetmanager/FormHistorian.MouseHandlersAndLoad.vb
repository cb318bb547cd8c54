' Drives the historian chart's mouse interaction and the form's startup. MouseMove throttles
' input, snaps the cursor to the nearest sample in _xData/_yData, and moves the cached crosshair
' and highlight marker instead of rebuilding the plot. It also updates the value label and a
' floating pill label above the chart. A right click builds a fresh context menu with load, export
' and zoom actions. Load gathers colours and aggregation from app settings, then from a JSON file
' in the Req folder, and may switch to a CSV simulation source. It then builds the chart and
' clicks btn1M to fetch the default data.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports belmemex.util
Imports ScottPlot
Imports ScottPlot.Colormaps
Imports ScottPlot.Plottables
Imports ScottPlot.TickGenerators
Imports ScottPlot.TickGenerators.TimeUnits
Imports ScottPlot.WinForms
Imports belmemex.util.util

Namespace belmemex.assetmanager
Partial Public Class FormHistorian
    Inherits Global.belmemex.util.BelmemexForm

    ' --------------------------------------------------------
    ' Variables
    ' --------------------------------------------------------

    ' X (datetime) and Y (value) data used for chart and nearest-point cursor

    'Debug CSV simulation state

    ' Cached plot items to avoid per-MouseMove Plot.Clear()/Add.* — the main
    ' cause of flicker and slow response. The scatter plot persists; we only
    ' move the crosshair + highlight marker positions and update the readout.

    ' Absolute min/max boundaries (OADate) loaded ONCE per equipment selection.
    ' Never updated after initial load -- these define the full data range for
    ' a given equipment/test type.

    '_anchorX / _anchorY: last known cursor data point (set on every MouseMove)

    ' Throttles cursor refreshes to one per 33 ms and ignores moves under 2 px.

    ' Tracks whether the very first full chart render has completed.

    ' Controls whether red/green alarm threshold overlays are shown on the chart.
    ' When True (check on), threshold lines are drawn. When False (Auto-Scale),
    ' thresholds are hidden so FitDataWithThresholds is active without regression.

#Region "Handlers"
    Private Sub EnsureAbsoluteBoundariesLoaded()
        ' NaN marks a boundary as not loaded. If either parse failed, the next call queries both
        ' boundaries again.
        If Not Double.IsNaN(_absoluteMinOADate) AndAlso Not Double.IsNaN(_absoluteMaxOADate) Then Exit Sub

        Dim swFn = Stopwatch.StartNew()
        Debug.WriteLine($"[Historian:Timing] EnsureAbsoluteBoundariesLoaded() ENTER — UUID={historianUUID} isSegment={isSegment}")
        Try
            Dim pl = _pl.TimeSeries_interface()

            Dim swA = Stopwatch.StartNew()
            ' A Nothing result reaches TryParse as Nothing and fails, so that boundary stays NaN.
            Dim firstStr = CStr(pl.getFirstGMTEvent(historianUUID, isSegment))
            swA.Stop()
            Debug.WriteLine($"[Historian:Timing]   Boundaries > getFirstGMTEvent() took {swA.ElapsedMilliseconds}ms — result='{If(firstStr, "Nothing")}'")

            Dim swB = Stopwatch.StartNew()
            Dim lastStr = CStr(pl.getLastGMTEvent(historianUUID, isSegment))
            swB.Stop()
            Debug.WriteLine($"[Historian:Timing]   Boundaries > getLastGMTEvent() took {swB.ElapsedMilliseconds}ms — result='{If(lastStr, "Nothing")}'")

            Dim minDt As DateTime
            Dim maxDt As DateTime

            ' The boundaries are stored as OADate doubles (whole days plus a day fraction, so
            ' 45000.5 is noon of day 45000), the same unit as the chart's X axis.
            If DateTime.TryParse(firstStr, minDt) Then _absoluteMinOADate = minDt.ToOADate()
            If DateTime.TryParse(lastStr, maxDt) Then _absoluteMaxOADate = maxDt.ToOADate()

            Debug.WriteLine($"[Historian:Boundaries] Parsed: minOA={_absoluteMinOADate} maxOA={_absoluteMaxOADate}")

        Catch ex As Exception
            ' Failures are only logged. The fields keep whatever was assigned before the
            ' exception, so a later call can retry.
            Debug.WriteLine($"[Historian:Boundaries] *** EXCEPTION: {ex.Message}")
        Finally
            swFn.Stop()
            Debug.WriteLine($"[Historian:Timing] EnsureAbsoluteBoundariesLoaded() TOTAL took {swFn.ElapsedMilliseconds}ms")
        End Try
    End Sub

    Private Sub EnsureBoundaryRules()
        ' No-op. Kept so existing callers remain valid.
    End Sub

    ''' <summary>
    ''' Handles mouse move events over the forms plot to update the selected data point based on the mouse's
    ''' horizontal position.
    ''' </summary>
    ''' <param name="sender">The source of the event (typically the FormsPlot control).</param>
    ''' <param name="e">The mouse event arguments containing the current mouse position.</param>
    Private Sub formsPlot1_MouseMoved(sender As Object, e As MouseEventArgs) Handles formsPlot1.MouseMove
        Try
            ' With no data loaded there is nothing to snap to, and the cursor visuals are left
            ' unchanged.
            If _xData Is Nothing OrElse _xData.Length = 0 Then Return

            Dim now = DateTime.UtcNow
            ' This caps refreshes at about 30 per second. A move 20 ms after the last refresh is
            ' dropped, and the timestamp is not updated, so the next move is measured from the
            ' last real refresh.
            If (now - _lastMouseMoveRefresh).TotalMilliseconds < 33 Then Return
            ' Only horizontal movement counts because snapping is by X. A move from pixel 100 to
            ' 101 is ignored even if Y changed a lot.
            If Math.Abs(e.X - _lastMousePixelX) < 2 Then Return
            _lastMousePixelX = e.X
            _lastMouseMoveRefresh = now

            ' This converts the mouse pixel into data units, so X is an OADate comparable with
            ' _xData.
            Dim mouseCoords As ScottPlot.Coordinates = formsPlot1.Plot.GetCoordinates(New ScottPlot.Pixel(e.X, e.Y))

            Dim nearestIndex As Integer = -1
            Dim nearestX As Double = Double.NaN
            Dim nearestY As Double = Double.NaN


            ' GetNearestX needs LastRender from a completed render, so before the first render the
            ' binary search is used instead.
            If _activeScatter IsNot Nothing AndAlso _firstRenderDone Then
                Try
                    ' The 15-pixel limit means a mouse far from every point yields a non-real
                    ' result, leaving nearestIndex at -1 and hiding the cursor. The binary-search
                    ' path has no such limit.
                    Dim dp As DataPoint = _activeScatter.GetNearestX(mouseCoords, formsPlot1.Plot.LastRender, 15)
                    If dp.IsReal Then
                        nearestIndex = dp.Index
                        nearestX = dp.Coordinates.X
                        nearestY = dp.Coordinates.Y
                    End If
                Catch ex As NullReferenceException
                    ' ScottPlot may throw if LastRender is not yet initialised during
                    ' a race between the auto-refresh timer and mouse events.
                    nearestIndex = FindNearestIndexBinarySearch(mouseCoords.X)
                End Try
            Else
                nearestIndex = FindNearestIndexBinarySearch(mouseCoords.X)
            End If

            ' The binary search returns only an index, so the coordinates are read from the
            ' arrays. This relies on _yData being index-aligned with _xData.
            If nearestIndex >= 0 AndAlso Double.IsNaN(nearestX) Then
                nearestX = _xData(nearestIndex)
                nearestY = _yData(nearestIndex)
            End If

            ' Clearing _hasAnchor and hiding the crosshair, marker and pill together keeps them
            ' consistent. The refresh is needed so the hidden state is actually drawn.
            If nearestIndex < 0 Then
                _crosshair.IsVisible = False
                _highlightMarker.IsVisible = False
                _hasAnchor = False
                If lblCursorTimestamp IsNot Nothing Then lblCursorTimestamp.Visible = False
                formsPlot1.Refresh()
                Return
            End If

            ' The anchor records the last snapped data point, not the raw mouse position.
            _anchorX = nearestX
            _anchorY = nearestY
            _hasAnchor = True

            _crosshair.X = nearestX
            _crosshair.Y = nearestY
            _crosshair.IsVisible = True

            ' A NaN Y (a gap in the series) still shows the crosshair, but the marker is hidden
            ' since it has no height to sit at.
            If Not Double.IsNaN(nearestY) Then
                _highlightMarker.X = nearestX
                _highlightMarker.Y = nearestY
                _highlightMarker.IsVisible = True
            Else
                _highlightMarker.IsVisible = False
            End If

            selectedDateIndexFromCursor = nearestIndex

            ' "#.00" drops the leading zero, so 0.5 shows as ".50" here, while the pill's "#0.00"
            ' shows "0.50".
            Dim valueText As String = If(Double.IsNaN(nearestY), "N/A", Format(nearestY, "#.00"))
            ' Assigning only on change avoids repainting the label on every cursor move.
            If lblValue.Text <> valueText Then
                lblValue.Text = valueText
            End If

            UpdateCursorPill(nearestX, nearestY)
            formsPlot1.Refresh()

        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Places lblCursorTimestamp just above the plot, on whichever side of the cursor has more
    ''' room, showing time, value and unit label.
    ''' </summary>
    Private Sub UpdateCursorPill(nearestX As Double, nearestY As Double)

        If lblCursorTimestamp Is Nothing OrElse Double.IsNaN(nearestX) Then Return

        Dim cursorPixel As Pixel
        Try
            ' Only the X pixel is used, so the Y coordinate passed is arbitrary. If the conversion
            ' throws, the pill keeps its previous text and position.
            cursorPixel = formsPlot1.Plot.GetPixel(New Coordinates(nearestX, 0))
        Catch
            Return
        End Try

        Dim dt As DateTime = DateTime.FromOADate(nearestX)
        Dim newText As String = dt.ToString("MMM d, h:mm tt")
        Dim yText As String = If(Double.IsNaN(nearestY), "N/A", Format(nearestY, "#0.00"))
        Dim labelSuffix As String = If(String.IsNullOrEmpty(lblValueLabel.Text), "", " " & lblValueLabel.Text)
        ' For a value of 12.345 and a unit label of "°C", the text ends "  ·  12.35 °C". An empty
        ' unit label adds no trailing space.
        Dim combinedText As String = newText & "  ·  " & yText & labelSuffix
        If lblCursorTimestamp.Text <> combinedText Then lblCursorTimestamp.Text = combinedText

        Dim plotWidthPx As Integer = formsPlot1.Width
        Dim pillW As Integer = lblCursorTimestamp.Width
        Dim pillH As Integer = lblCursorTimestamp.Height

        Dim cursorPxX As Integer = CInt(cursorPixel.X)
        Dim pillX As Integer

        ' In the left half the pill goes 16 px to the right of the cursor, otherwise 16 px to its
        ' left, with a 4 px margin clamp. For example, plot width 800, cursor at 500 and pill
        ' width 120 give pillX = 500 - 120 - 16 = 364.
        If cursorPxX < plotWidthPx \ 2 Then
            pillX = cursorPxX + 16
            If pillX + pillW > plotWidthPx - 4 Then pillX = plotWidthPx - pillW - 4
        Else
            pillX = cursorPxX - pillW - 16
            If pillX < 4 Then pillX = 4
        End If

        ' The Y position is in the parent's coordinates, 4 px above the plot's top edge, and is
        ' clamped to 0 when the plot sits near the top.
        Dim pillY As Integer = formsPlot1.Top - pillH - 4
        If pillY < 0 Then pillY = 0

        ' Adding formsPlot1.Left turns the plot-relative X into the same parent coordinate space
        ' as pillY.
        Dim newLoc As New Point(pillX + formsPlot1.Left, pillY)
        If lblCursorTimestamp.Location <> newLoc Then lblCursorTimestamp.Location = newLoc

        If Not lblCursorTimestamp.Visible Then lblCursorTimestamp.Visible = True

        ' The flag makes BringToFront run only once rather than on every move.
        If Not _cursorPillBroughtToFront Then
            lblCursorTimestamp.BringToFront()
            _cursorPillBroughtToFront = True
        End If
    End Sub

    ''' <summary>
    ''' Handles the RightClicked event of the formsPlot1 control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
    Private Sub formsPlot1_RightClicked(sender As Object, e As EventArgs)
        ' Each right click builds a new menu. The previous one is kept in _lastChartContextMenu
        ' only until this point, then disposed.
        If _lastChartContextMenu IsNot Nothing Then _lastChartContextMenu.Dispose()
        Dim ctxMenu As New ContextMenuStrip()
        _lastChartContextMenu = ctxMenu

        ' — date point actions —————————————————————————————
        Dim itemGetTests As New ToolStripMenuItem(MultiLang.Translate("Get Tests"))
        AddHandler itemGetTests.Click, AddressOf GetTests_Click

        Dim itemRefresh As New ToolStripMenuItem(MultiLang.Translate("Refresh"))
        AddHandler itemRefresh.Click, AddressOf Refresh_Click

        Dim separator1 As New ToolStripSeparator()

        ' — chart export actions ————————————————————————————
        Dim itemSavePng As New ToolStripMenuItem(MultiLang.Translate("Save as PNG"))
        AddHandler itemSavePng.Click, AddressOf SaveAsPng_Click

        Dim itemCopyClipboard As New ToolStripMenuItem(MultiLang.Translate("Copy to Clipboard"))
        AddHandler itemCopyClipboard.Click, AddressOf CopyToClipboard_Click

        Dim separator2 As New ToolStripSeparator()

        ' — chart view actions ——————————————————————————————
        Dim itemZoomToFit As New ToolStripMenuItem(MultiLang.Translate("Zoom to Fit"))
        ' AutoScale fits the axes to every plottable on the plot, and the refresh draws the new
        ' limits.
        AddHandler itemZoomToFit.Click, Sub(s As Object, ev As EventArgs)
                                            formsPlot1.Plot.Axes.AutoScale()
                                            formsPlot1.Refresh()
                                        End Sub

        ' — assemble menu ———————————————————————————————————
        ctxMenu.Items.Add(itemGetTests)
        ctxMenu.Items.Add(itemRefresh)
        ctxMenu.Items.Add(separator1)
        ctxMenu.Items.Add(itemSavePng)
        ctxMenu.Items.Add(itemCopyClipboard)
        ctxMenu.Items.Add(separator2)
        ctxMenu.Items.Add(itemZoomToFit)

        ' Cursor.Position is in screen coordinates, which is what Show expects for an unanchored
        ' menu.
        ctxMenu.Show(Cursor.Position)
    End Sub

    ' Menu from the previous right click, disposed when the next one is built.
    Private _lastChartContextMenu As ContextMenuStrip

    ''' <summary>
    ''' Handles the MouseDown event of the formsPlot1 control.
    ''' </summary>
    ''' <param name="sender">The Source of the event.</param>
    ''' <param name="e">The <see cref="MouseEventArgs"/> instance containing the event data.</param>
    Private Sub formsPlot1_MouseDown(sender As Object, e As MouseEventArgs) Handles formsPlot1.MouseDown
        Try
            ' Right clicks are handled on MouseDown. Other buttons do nothing here.
            If e.Button = MouseButtons.Right Then
                formsPlot1_RightClicked(sender, e)
                Return
            End If

        Catch ex As Exception
            Debug.WriteLine(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns the index of the sample whose X is closest to mouseX, or -1 when there is no data.
    ''' Array.BinarySearch requires _xData sorted ascending.
    ''' </summary>
    Private Function FindNearestIndexBinarySearch(mouseX As Double) As Integer
        If _xData Is Nothing OrElse _xData.Length = 0 Then Return -1

        Dim idx As Integer = Array.BinarySearch(_xData, mouseX)

        If idx >= 0 Then Return idx

        ' A negative result is the bitwise complement of the insertion point. For _xData {10, 20,
        ' 30} and mouseX 24, the search returns -3, and Not -3 = 2.
        Dim insertionPoint As Integer = Not idx

        ' A mouse past either end clamps to the last or first sample.
        If insertionPoint >= _xData.Length Then Return _xData.Length - 1
        If insertionPoint = 0 Then Return 0

        Dim prevDist As Double = Math.Abs(_xData(insertionPoint - 1) - mouseX)
        Dim nextDist As Double = Math.Abs(_xData(insertionPoint) - mouseX)

        ' Continuing the example, distances are 4 to index 1 and 6 to index 2, so index 1 wins.
        ' Ties go to the earlier sample.
        Return If(prevDist <= nextDist, insertionPoint - 1, insertionPoint)
    End Function

    Private Sub SaveAsPng_Click(sender As Object, e As EventArgs)
        Try
            Using sfd As New SaveFileDialog()
            sfd.Filter = "PNG Image|*.png|JPEG Image|*.jpg|Bitmap|*.bmp"
            sfd.Title = MultiLang.Translate("Save Chart Image")
            ' The default file name carries a local-time stamp, so repeated saves do not collide.
            sfd.FileName = "Historian_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")

            If sfd.ShowDialog() = DialogResult.OK Then
                ' FilterIndex is 1-based and follows the order in Filter. Index 1 and any
                ' unexpected value fall to PNG. Every format is rendered at the control's current
                ' pixel size.
                Select Case sfd.FilterIndex
                    Case 2
                        formsPlot1.Plot.SaveJpeg(sfd.FileName, formsPlot1.Width, formsPlot1.Height)
                    Case 3
                        formsPlot1.Plot.SaveBmp(sfd.FileName, formsPlot1.Width, formsPlot1.Height)
                    Case Else
                        formsPlot1.Plot.SavePng(sfd.FileName, formsPlot1.Width, formsPlot1.Height)
                End Select
            End If
            End Using
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Failed to save image"), MultiLang.Translate("Historian"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CopyToClipboard_Click(sender As Object, e As EventArgs)
        Try
            ' The chart is rendered off-screen at the control's size, encoded as BMP bytes, and
            ' decoded into a System.Drawing bitmap for the clipboard.
            Dim image As ScottPlot.Image = formsPlot1.Plot.GetImage(formsPlot1.Width, formsPlot1.Height)

            Using ms As New System.IO.MemoryStream(image.GetImageBytes(ScottPlot.ImageFormat.Bmp, 100))
                Using bmp As New Bitmap(ms)
                    Clipboard.SetImage(bmp)
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Failed to copy to clipboard"), MultiLang.Translate("Historian"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Adjusts the width of the KPI combobox based on the width of the longest item.
    ''' </summary>
    Private Sub DropDownWidthCBOKPI()

        ' Despite the summary, this sets the combo's own Width to fit its widest item. The cast in
        ' the loop requires every item to be a String.
        Dim longestWidth As Integer = 0
        Dim currentTextWidth As Integer = 0

        For Each prod As String In cboKPI.Items
            currentTextWidth = TextRenderer.MeasureText(prod.ToString, cboKPI.Font).Width

            If currentTextWidth > longestWidth Then
                longestWidth = currentTextWidth
            End If
        Next

        ' padding so the vertical scrollbar (if present) doesn't obscure text
        cboKPI.Width = longestWidth + 15
    End Sub

#End Region

    ''' <summary>
    ''' The order matters here. Config and colours are settled before the data source is chosen,
    ''' thresholds are fetched before chartLoad, and chartLoad runs before btn1M's handler loads the
    ''' data.
    ''' </summary>
    Private Sub FormHistorianDemo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ===== TIMING INSTRUMENTATION =====
        Dim swFormLoad = Stopwatch.StartNew()
        Debug.WriteLine($"[Historian:Timing] === FORM_LOAD START === {DateTime.Now:HH:mm:ss.fff}")
        ' ===================================
        Try

            ' === wait cursor so user sees "busy" state immediately ===
            Me.Cursor = Cursors.WaitCursor
            ' === end wait cursor ===
            ' Calculate tzOffset inline
            tzOffset = _ref.Pdo.TimeZone.BaseUtcOffset.TotalMinutes
            ' A flat 60 minutes is added when daylight time is in effect at load time. For
            ' example, a base offset of -300 becomes -240, and the value stays fixed for the
            ' form's lifetime.
            If _ref.Pdo.TimeZone.IsDaylightSavingTime(Date.UtcNow) Then
                tzOffset += 60
            End If

            ' App settings supply the defaults, and the user file read below overrides them.
            _lineColor = System.Configuration.ConfigurationManager.AppSettings("formHistorian_LineColor")
            _cursorLineColor = System.Configuration.ConfigurationManager.AppSettings("formHistorian_CursorLineColor")
            Dim aggregateFuncConfig As String = System.Configuration.ConfigurationManager.AppSettings("formHistorian_Aggregation")
            Dim kpiListConfig As String = System.Configuration.ConfigurationManager.AppSettings("formHistorian_KPIRelationJSON")

            '' read from app.config, fill Kpi combo from resource file
            Dim swComboFill = Stopwatch.StartNew()
            FillComboKPI(kpiListConfig)
            FillComboAggregate(aggregateFuncConfig)
            ' Index 0 is selected only after FillComboKPI has populated the list.
            cboKPI.SelectedIndex = 0
            swComboFill.Stop()
            Debug.WriteLine($"[Historian:Timing] FillComboKPI + FillComboAggregate took {swComboFill.ElapsedMilliseconds}ms")


            Dim swCustomConfig = Stopwatch.StartNew()
            Dim configFilePath As String
            '' read from user's configuration file in the Required folder
            configFilePath = System.IO.Directory.GetParent(
            System.Reflection.Assembly.GetExecutingAssembly().Location).ToString
            ' The user file lives in a Req folder beside the executing assembly, not in the
            ' working directory.
            configFilePath = Path.Combine(configFilePath, "Req", "HistorianConfiguration.txt")

            If File.Exists(configFilePath) Then
                Dim fileContents As String = ""
                fileContents = File.ReadAllText(configFilePath)
                ' An empty file deserialises to Nothing, which leaves the app-setting colours and
                ' aggregation in place; the settings then start from their defaults.
                userCustomConfig = JsonConvert.DeserializeObject(Of clsCustomHistorian)(fileContents)
                If userCustomConfig IsNot Nothing Then
                    _lineColor = userCustomConfig.LineColor
                    _cursorLineColor = userCustomConfig.CusorLineColor
                End If
                ' A negative AggregateFunction in the file means the app-setting aggregation is
                ' kept.
                If userCustomConfig IsNot Nothing AndAlso Not userCustomConfig.AggregateFunction < 0 Then
                    aggregateFunction = userCustomConfig.AggregateFunction
                End If
                If userCustomConfig IsNot Nothing Then
                    _showAlarmLines = userCustomConfig.ShowAlarmLines
                End If
                ' From here on userCustomConfig is never Nothing on this branch, so later code can
                ' write to it.
                If userCustomConfig Is Nothing Then userCustomConfig = New clsCustomHistorian
            Else
                'not existing, create new file
                Dim configFileStream1 As FileStream = File.Create(configFilePath)
                configFileStream1.Dispose()
                userCustomConfig.LineColor = _lineColor
                userCustomConfig.CusorLineColor = _cursorLineColor


                Dim configContents As String = ""
                configContents = JsonConvert.SerializeObject(userCustomConfig)
                'write new content
                File.WriteAllText(configFilePath, configContents)
            End If
            ' This runs after both branches, so it sees whichever colours won.
            NormalizeRuntimeColors()
            swCustomConfig.Stop()
            Debug.WriteLine($"[Historian:Timing] Config file load/parse took {swCustomConfig.ElapsedMilliseconds}ms")


            ' This may switch the form to a CSV source before any data is fetched. It must run
            ' before chartLoad and the btn1M click below.
            InitializeHistorianDataSource()


            If Not _valid Then
                Me.DialogResult = DialogResult.Cancel
                ' BeginInvoke queues Close to run after Load returns. The rest of Load still
                ' executes in the meantime.
                BeginInvoke(New MethodInvoker(AddressOf Me.Close))
            End If

            ' ===== TIMING INSTRUMENTATION =====
            Debug.WriteLine($"[Historian:Timing] === FORM LOAD — data phase START === elapsed so far {swFormLoad.ElapsedMilliseconds}ms")
            Debug.WriteLine($"[Historian:Load] historianUUID={historianUUID}")
            Debug.WriteLine($"[Historian:Load] isSegment={isSegment} selectedKPI={selectedKPI} selectedSectionID={selectedSectionID}")
            Debug.WriteLine($"[Historian:Load] historianTestTypeID={historianTestTypeID} tzOffset={tzOffset}")
            Debug.WriteLine($"[Historian:Load] aggregateFunction={aggregateFunction}")
            ' ===================================
            ' Fetch alarm thresholds on form open.
            ' Only fetch when the alarm-lines checkbox is checked (default: False).
            ' When False, FitDataWithThresholds is active and no regression runs.
            Dim swThresholds = Stopwatch.StartNew()
            ' Thresholds are fetched only when alarm lines are shown. Otherwise
            ' FitDataWithThresholds handles scaling, as the comment above says.
            If _showAlarmLines Then FetchAlarmThresholds()
            swThresholds.Stop()
            Debug.WriteLine($"[Historian:Timing] FetchAlarmThresholds() took {swThresholds.ElapsedMilliseconds}ms (fetched={_showAlarmLines})")
            ''chart load
            Dim swChartLoad = Stopwatch.StartNew()
            chartLoad()
            swChartLoad.Stop()
            Debug.WriteLine($"[Historian:Timing] chartLoad() took {swChartLoad.ElapsedMilliseconds}ms")
            ' load most recent data (default view)
            Dim swButtonClick = Stopwatch.StartNew()
            Debug.WriteLine($"[Historian:Timing] btn1M.PerformClick() START — elapsed so far {swFormLoad.ElapsedMilliseconds}ms")
            ' PerformClick runs btn1M's Click handler synchronously, so _xData is already filled
            ' when the next line logs its length.
            btn1M.PerformClick()
            swButtonClick.Stop()
            Debug.WriteLine($"[Historian:Timing] btn1M.PerformClick() took {swButtonClick.ElapsedMilliseconds}ms — _xData length={If(_xData IsNot Nothing, _xData.Length.ToString(), "Nothing")}")

            ' This is cleared only after the default data load, so handlers run during Load still
            ' see first-load state.
            firstLoading = False  ' flag to indicate first loading is done
            swFormLoad.Stop()
            Debug.WriteLine($"[Historian:Timing] === FORM_LOAD END === total {swFormLoad.ElapsedMilliseconds}ms")
            ' === end wait cursor ===
            Me.Cursor = Cursors.Default
            ' === end wait cursor ===
        Catch ex As Exception
            Debug.WriteLine($"[Historian:Timing] === FORM_LOAD EXCEPTION after {swFormLoad.ElapsedMilliseconds}ms === {ex.Message}")
            Me.Cursor = Cursors.Default
            ' Any failure during Load restores the cursor and closes the form once Load has
            ' returned.
            BeginInvoke(New MethodInvoker(AddressOf Me.Close))
        End Try
    End Sub

    Private Sub InitializeHistorianDataSource()
        Try
            ' CSV state is reset first, so every exit path below leaves the database as the source
            ' unless a CSV loads successfully.
            _useCsvHistorianSource = False
            _csvHistorianFilePath = ""
            _csvHistorianData = Nothing

            If _ref Is Nothing OrElse _ref.UI Is Nothing Then Exit Sub
            ' The CSV prompt appears only in diagnostic mode. Otherwise the method returns with
            ' the database source.
            If Not _ref.UI.isDiagnosticMode Then Exit Sub

            Dim answer As DialogResult = MessageBox.Show(
                MultiLang.Translate("Use a simulation CSV file for Historian?"),
                MultiLang.Translate("Historian"),
                MessageBoxButtons.YesNo,
                MessageBoxIcon.Question)

            ' Answering No also clears the remembered CSV path.
            If answer <> DialogResult.Yes Then
                _ref.UI.DiagnosticDataFileLocation = ""
                Debug.WriteLine("[Historian:CSV] User selected No. Using DB source.")
                Exit Sub
            End If

            Dim selectedPath As String = ""

            Using ofd As New OpenFileDialog()
                ofd.Title = "Select Historian simulation CSV"
                ofd.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*"
                ofd.FilterIndex = 0
                ofd.RestoreDirectory = True

                ' The dialog is pre-filled with the last used CSV only if that file still exists.
                If Not String.IsNullOrWhiteSpace(_ref.UI.DiagnosticDataFileLocation) AndAlso
                   File.Exists(_ref.UI.DiagnosticDataFileLocation) Then
                    ofd.FileName = _ref.UI.DiagnosticDataFileLocation
                End If

                If ofd.ShowDialog() = DialogResult.OK Then
                    selectedPath = ofd.FileName
                    _ref.UI.DiagnosticDataFileLocation = selectedPath
                End If
            End Using

            ' A cancelled dialog or a vanished file clears the remembered path and falls back to
            ' the database.
            If String.IsNullOrWhiteSpace(selectedPath) OrElse Not File.Exists(selectedPath) Then
                _ref.UI.DiagnosticDataFileLocation = ""
                Debug.WriteLine("[Historian:CSV] User did not select a CSV. Using DB source.")
                Exit Sub
            End If

            ' The source flag and path are set only when the CSV parses. On failure the remembered
            ' path is kept but the database is used.
            If TryLoadHistorianCsvData(selectedPath) Then
                _useCsvHistorianSource = True
                _csvHistorianFilePath = selectedPath
                Debug.WriteLine("[Historian:CSV] CSV source enabled: " & selectedPath)
            Else
                Debug.WriteLine("[Historian:CSV] CSV source load failed. Defaulting to DB source.")
            End If
        Catch ex As Exception
            Debug.WriteLine("[Historian:CSV] InitializeHistorianDataSource error: " & ex.ToString())
        End Try
    End Sub

End Class
End Namespace
