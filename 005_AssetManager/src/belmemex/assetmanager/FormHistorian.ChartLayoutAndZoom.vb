Imports System.Data.SqlClient
Imports ZenroLin
Imports System.Text.RegularExpressions
Imports BelteDor
Imports ZenroLinVB
Imports AssetManager.belmemex.assetmanager
Imports belmemex.util
Imports System.Linq.Expressions
Imports eac

Namespace belmemex.assetmanager
Partial Public Class FormHistorian
    Inherits Global.belmemex.util.BelmemexForm

#Region "Setup"
    '#################################################################################
    '##                             SETUP
    '#################################################################################

    ' Idle chrome colors

    ' Store current chart data for hover functionality

    ' ScottPlot hover items

    ' Track the max OADate of data loaded for zoom-extent behavior
    ' Track the anchor date for PI-style range preservation on refetch
    ' Actual hours used in current API query (set after query executes, used for comparison)

    ' Set once the first axis-limit change has been seen

#End Region
#Region "Chart"
    Public Sub chartLoad()

        ApplyFormChromeV7()

        '++ Normalize colors Default in case user chooses Nonsensical color
        NormalizeRuntimeColors()

        Dim plt As ScottPlot.Plot = formsPlot1.Plot
        plt.FigureBackground.Color = ScottPlot.Color.FromHex("#FFFFFF")
        plt.DataBackground.Color = ScottPlot.Color.FromHex("#FFFFFF")

        '## Setup Axis to Display Date
        plt.Axes.DateTimeTicksBottom()

        ' The axis label copies lblValueLabel only at load time. Later changes to the label text
        ' are not copied here.
        plt.Axes.Left.Label.Text = lblValueLabel.Text

        ' Tick labels, the left axis label and the legend scale with the text scale.
        ApplyChartFontScale()

        ' Set major gridlines to be light gray
        plt.Grid.MajorLineColor = ScottPlot.Color.FromHex("#E6E6E6")

        ' Remove right-click context menu
        formsPlot1.Menu = Nothing

        ' Disable benchmark display (FPS, render time, etc.)
        Try
            ' Disabling the benchmark is isolated so that a failure does not abort the rest of
            ' chartLoad.
            formsPlot1.Plot.Benchmark.IsVisible = False
        Catch
            ' Benchmark property may not exist in current ScottPlot version
        End Try

        ' Configure legend for better visibility
        Try
            plt.Legend.IsVisible = True
            ' Each legend property has its own Try, so one failing setter does not skip the
            ' others.
            Try
                plt.Legend.Alignment = ScottPlot.Alignment.UpperRight
            Catch
            End Try

            Try
                plt.Legend.BackgroundColor = ScottPlot.Color.FromColor(Color.FromArgb(220, 255, 255, 255))
            Catch
            End Try
        Catch
        End Try

        ' --- ScottPlot hover items ---
        _crosshair = plt.Add.Crosshair(0, 0)
        ' An invalid configured colour falls back to the given hex. The text names the call site
        ' for logging.
        _crosshair.LineColor = GetSafePlotColor(_cursorLineColor, "#6B7280", "cursor (chartLoad)")
        _crosshair.LineWidth = 1
        _crosshair.IsVisible = False

        ' The marker is created hidden at (0,0), then restyled as an 8px open circle in the line
        ' colour. Hover code only has to move it and show it.
        _highlightMarker = plt.Add.Marker(0, 0, ScottPlot.MarkerShape.FilledCircle, 10, Nothing)
        _highlightMarker.Color = GetSafePlotColor(_lineColor, "#1A73E8", "line (chartLoad)")
        _highlightMarker.MarkerSize = 8
        _highlightMarker.MarkerShape = ScottPlot.MarkerShape.OpenCircle
        _highlightMarker.IsVisible = False

        ' --- Initialize dynamic data loading (zoom/resize) ---
        InitializeDynamicLoading()

        ' Apply the saved text scale.
        Try
            ' Without a config, or with a saved TextScale of 0 or less, the scale is 1.0. The Try
            ' keeps a failure here from stopping the final Refresh.
            Dim scale As Double = If(userCustomConfig IsNot Nothing AndAlso userCustomConfig.TextScale > 0, userCustomConfig.TextScale, 1.0)
            ApplyTextScale(scale)
        Catch ex As Exception
            Debug.WriteLine("[CHROME-V7] text-scale init error: " & ex.Message)
        End Try

        formsPlot1.Refresh()


    End Sub

    ' Idle chrome: paints the form and Panel1 white, hides the inner strip labels,
    ' styles the icon buttons and the dropdowns.
    Private Sub ApplyFormChromeV7()
        Try
            Me.BackColor = System.Drawing.Color.White
            If Panel1 IsNot Nothing Then Panel1.BackColor = System.Drawing.Color.White
            If lblCurrentSelection IsNot Nothing Then lblCurrentSelection.Visible = False
            If lblZoomIndicator IsNot Nothing Then lblZoomIndicator.Visible = False
            If lblAssetSegmentInfo IsNot Nothing Then lblAssetSegmentInfo.AutoSize = True
            ' style the gear + bell as borderless flat icon buttons.
            If btnSettings IsNot Nothing Then StyleIconButton(btnSettings)
            If btnAlarmLines IsNot Nothing Then StyleIconButton(btnAlarmLines)
            ' cboKPI: Segoe UI Semibold 10pt blue; cboChartType: Segoe UI 9.5pt gray.
            ' ReflowHeaderDropdowns grows/shrinks them with the text-scale slider.
            If cboKPI IsNot Nothing Then
                cboKPI.FlatStyle = FlatStyle.Flat
                cboKPI.ForeColor = System.Drawing.ColorTranslator.FromHtml("#1A73E8")
                cboKPI.Font = New System.Drawing.Font("Segoe UI Semibold", 10.0!, System.Drawing.FontStyle.Bold)
            End If
            If cboChartType IsNot Nothing Then
                cboChartType.Visible = True
                cboChartType.FlatStyle = FlatStyle.Flat
                cboChartType.ForeColor = System.Drawing.ColorTranslator.FromHtml("#6B7280")
                cboChartType.Font = New System.Drawing.Font("Segoe UI", 9.5!, System.Drawing.FontStyle.Regular)
            End If
        Catch ex As Exception
            Debug.WriteLine("[CHROME-V7] error: " & ex.Message)
        End Try
    End Sub

    Private Sub AddChartEdge(x As Integer, y As Integer, w As Integer, h As Integer, anchor As AnchorStyles)
        Dim edge As New Panel()
        ' The edge is added to Panel1 and brought to front so it draws over the controls already
        ' there. It is anchored by the caller's AnchorStyles.
        edge.BackColor = System.Drawing.ColorTranslator.FromHtml(BORDER_LINE)
        edge.Location = New System.Drawing.Point(x, y)
        edge.Size = New System.Drawing.Size(w, h)
        edge.Anchor = anchor
        Panel1.Controls.Add(edge)
        edge.BringToFront()
    End Sub

    ' icon buttons (btnSettings, btnAlarmLines) flat-borderless with hover styling.
    Private Sub StyleIconButton(b As Button)
        b.FlatStyle = FlatStyle.Flat
        b.FlatAppearance.BorderSize = 0
        b.FlatAppearance.MouseOverBackColor = System.Drawing.ColorTranslator.FromHtml(HOVER_BG)
        b.BackColor = System.Drawing.Color.White
        b.ForeColor = System.Drawing.ColorTranslator.FromHtml("#6B7280")
        b.Font = New System.Drawing.Font("Segoe UI", 14.0!, System.Drawing.FontStyle.Regular)
        b.Cursor = Cursors.Hand
    End Sub

    ' Text Scale apply.
    ' Multiplies every label/dropdown/button font size by `scale`, then re-runs the chart font
    ' sizing path (ApplyChartFontScale) so the ScottPlot tick labels, axis label, and legend
    ' scale with the slider. Base font sizes are stored on first call so repeated
    ' slider ticks don't compound the scale factor.

    ''' <summary>Legend font size baseline.</summary>
    Private Const BASE_LEGEND_FONT As Single = 10.0F

    ''' <summary>One-shot snapshot of each scalable control's original font size.</summary>
    Private Sub CaptureBaseFontSizes()
        ' The snapshot is taken once: any entry means it is done. A control that is Nothing on
        ' that first call never joins the dictionary and is never scaled afterwards.
        If _baseFontSizes.Count > 0 Then Return
        Dim controls As Control() = {lblSITE, lblSiteName, lblAssetLabel, lblSegName,
                                     lblAssetSegmentInfo, labelPeak, lblValueLabel, lblPeak, lblValue,
                                     lblCursorTimestamp, lblZoomIndicator, lblCurrentSelection,
                                     cboKPI, cboChartType,
                                     btn1D, btn5D, btn1M, btn3M, btn6M, btn1Y, btn5Y, btnYTD, btnAll,
                                     btnAlarmLines, btnSettings}
        For Each c As Control In controls
            If c IsNot Nothing AndAlso c.Font IsNot Nothing AndAlso Not _baseFontSizes.ContainsKey(c) Then
                _baseFontSizes(c) = c.Font.Size
            End If
        Next
    End Sub

    Public Sub ApplyTextScale(scale As Double)
        ' A zero or negative scale is treated as 1.0 and is what gets stored in _textScale.
        If scale <= 0 Then scale = 1.0
        _textScale = scale
        ' Capture baseline font sizes before any font is changed so every
        ' subsequent tick scales from the original size.
        CaptureBaseFontSizes()
        CaptureBaseControlBounds()
        Try
            For Each kv As KeyValuePair(Of Control, Single) In _baseFontSizes
                Dim c As Control = kv.Key
                Dim baseSize As Single = kv.Value
                If c IsNot Nothing AndAlso c.Font IsNot Nothing Then
                    ' Each font is rebuilt from the size captured on the first call times the
                    ' scale, never from the current size, so ticks do not compound. For example, a
                    ' 9pt base at 1.5 gives 13.5pt, and going back to 1.0 gives exactly 9pt again.
                    ' The current family and style are kept.
                    c.Font = New System.Drawing.Font(c.Font.FontFamily, CSng(baseSize * scale), c.Font.Style)
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("[TEXTSCALE] Control scaling error: " & ex.Message)
        End Try
        ' Chart: re-apply tick / legend / axis-label fonts scaled with the slider.
        ApplyChartFontScale()
        ' Relayout chrome (preset buttons + header chips) so their widths
        ' breathe with the larger text instead of clipping. Also insets the chart
        ' panel so it stays beneath the chrome.
        ReflowChromeForTextScale()
        ' Redraw so tick fonts land with the new scale.
        Try
            If formsPlot1 IsNot Nothing Then formsPlot1.Refresh()
        Catch ex As Exception
            Debug.WriteLine("[TEXTSCALE] Refresh error: " & ex.Message)
        End Try
        Debug.WriteLine(String.Format("[TEXTSCALE] Applied scale={0:0.00}", scale))
    End Sub

    ''' <summary>
    ''' Single entry-point that re-fits the form chrome AND the chart area
    ''' to the current text-scale factor. Called from ApplyTextScale after every
    ''' slider tick.
    '''
    ''' For each chrome cluster:
    '''   1. Preset buttons (9 pills): grow width with the rendered text so
    '''      labels do not clip; reflow positions so each starts to the right of
    '''      the previous and shows a 4px gap.
    '''   2. Header chips: re-pin lblValue / lblValueLabel / lblPeak / labelPeak to
    '''      lblValue's original right edge so they never slip off-screen when
    '''      their text gets longer at scale > 1.
    '''   3. KPI + Chart Type comboboxes: widen with their items, right edge anchored.
    '''   4. Site/segment block: place the name and info rows below the site row.
    '''   5. Chart panel: pin its top edge just under the deepest visible chrome
    '''      row so the plot can never sit *behind* a control like KPI/Chart Type.
    ''' </summary>
    Private Sub ReflowChromeForTextScale()
        Try
            CaptureBaseControlBounds()
            ' The layout scale is floored at 1.0. A text scale below 1.0 still shrinks the fonts,
            ' but widths, heights, gaps and the chart inset keep their 1.0 sizes.
            Dim scale As Double = Math.Max(1.0, If(_textScale > 0, _textScale, 1.0))

            ' 1. Preset buttons -------------------------------------------------
            ' Each button grows to fit its own text.
            ReflowPresetButtons(scale)

            ' 2. Header chips (Peak: + <num>  |  Value: + <num>) -----------------
            ReflowHeaderChips(scale)

            ' 3. KPI + Chart Type comboboxes ------------------------------------
            ReflowHeaderDropdowns(scale)

            ' 4. Site / segment block left connector ----------------------------
            ReflowSiteSegmentBlock(scale)

            ' 5. Chart panel inset so it never overlaps the chrome rows --------
            RelayoutChartArea(scale)
        Catch ex As Exception
            Debug.WriteLine("[TEXTSCALE] ReflowChromeForTextScale error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Re-pin formsPlot1.Top below the deepest visible chrome row.</summary>
    Private Sub RelayoutChartArea(scale As Double)
        If formsPlot1 Is Nothing Then Exit Sub
        Dim chromeBottom As Integer = 0
        Dim chrome As Control() = {lblAssetSegmentInfo, lblPeak, lblValue, labelPeak,
                                   lblValueLabel, cboKPI, cboChartType}
        For Each c As Control In chrome
            If c IsNot Nothing AndAlso c.Visible Then
                If c.Bottom > chromeBottom Then chromeBottom = c.Bottom
            End If
        Next
        ' The inset grows with scale. For example, a chrome bottom of 70 at scale 1.5 gives 70 +
        ' 36 + 12 = 118. The result is never less than 90. Only visible controls in the list
        ' count. Only Top is changed, not Height.
        Dim gap As Integer = CInt(Math.Round(24 * scale))
        Dim safety As Integer = CInt(Math.Round(8 * scale))
        Dim newChartTop As Integer = Math.Max(90, chromeBottom + gap + safety)
        If formsPlot1.Top <> newChartTop Then formsPlot1.Top = newChartTop
    End Sub

    ''' <summary>One-shot snapshot of each chrome control's design-time bounds.</summary>
    Private Sub CaptureBaseControlBounds()
        ' Bounds are captured once, by the first ApplyTextScale before it sets any scaled font, so
        ' an AutoSize label's size here reflects its unscaled font.
        If _baseControlBounds.Count > 0 Then Return
        Dim controls As Control() = {lblSITE, lblSiteName, lblSegName, lblAssetLabel,
                                     lblAssetSegmentInfo, labelPeak, lblPeak,
                                     lblValueLabel, lblValue,
                                     cboKPI, cboChartType}
        For Each c As Control In controls
            If c Is Nothing Then Continue For
            If Not _baseControlBounds.ContainsKey(c) Then
                _baseControlBounds(c) = New Rectangle(c.Location, c.Size)
            End If
        Next
    End Sub

    Private Function BaseBounds(c As Control) As Rectangle
        ' A missing control gives an empty rectangle, which the callers only read and never apply.
        If c Is Nothing Then Return New Rectangle(0, 0, 0, 0)
        If _baseControlBounds.ContainsKey(c) Then Return _baseControlBounds(c)
        ' A control outside the snapshot uses its current bounds, so it is laid out from wherever
        ' it sits now.
        Return New Rectangle(c.Location, c.Size)
    End Function

    ''' <summary>
    ''' Width-grow the preset pill buttons (1D..All) to fit their text,
    ''' then re-lay them out left-to-right with a 4px gap. Driven by the text-scale
    ''' factor so heavier text still fits.
    ''' </summary>
    Private Sub ReflowPresetButtons(scale As Double)
        Dim presets As Button() = {btn1D, btn5D, btn1M, btn3M, btn6M, btn1Y, btn5Y, btnYTD, btnAll}
        Dim h As Integer = CInt(Math.Round(28 * scale))
        Dim startX As Integer = 12
        For Each b As Button In presets
            If b Is Nothing Then Continue For
            Dim textWidth As Integer = TextRenderer.MeasureText(b.Text, b.Font).Width
            ' Width is the larger of the text width plus 14 and 34·scale. At 1.0, 20px of text
            ' gives 34 and 40px gives 54. Buttons are packed left to right from x=12 with a 4px
            ' gap, and each keeps its Top.
            Dim newWidth As Integer = Math.Max(textWidth + 14, CInt(Math.Round(34 * scale)))
            b.Size = New Drawing.Size(newWidth, h)
            b.Location = New Drawing.Point(startX, b.Top)
            startX = b.Right + 4
        Next
    End Sub

    ''' <summary>
    ''' lblValue/lblPeak (and their labels) sit flush-right within the chip cluster.
    ''' When the text gets wider at scale>1, the chip position has to follow so the
    ''' value digit stays visible. The two corresponding Labels ("Value:" / "Peak:")
    ''' keep their text-baseline aligned with their value labels.
    ''' </summary>
    Private Sub ReflowHeaderChips(scale As Double)
        Dim blValue As Rectangle = BaseBounds(lblValue)
        Dim blValueLabel As Rectangle = BaseBounds(lblValueLabel)
        Dim blPeak As Rectangle = BaseBounds(lblPeak)
        Dim blPeakLabel As Rectangle = BaseBounds(labelPeak)

        ' The right edge stays at the base right edge and the width grows leftward. For example,
        ' base Right 800 and Width 60 at scale 1.5 give Width 90 and Left 710. Top stays at the
        ' base Top.
        Dim valueAnchor As Integer = blValue.Right
        Dim valueWidth As Integer = CInt(Math.Round(blValue.Width * scale))
        Dim valueHeight As Integer = CInt(Math.Round(blValue.Height * scale))
        Dim valueX As Integer = valueAnchor - valueWidth
        If lblValue IsNot Nothing Then
            lblValue.Size = New Drawing.Size(valueWidth, valueHeight)
            lblValue.Location = New Drawing.Point(valueX, blValue.Top)
        End If

        If lblValueLabel IsNot Nothing Then
            Dim labelText As String = If(lblValueLabel.Text, "")
            Dim labelWidth As Integer = TextRenderer.MeasureText(labelText, lblValueLabel.Font).Width
            Dim labelX As Integer = valueX - labelWidth - 8
            ' The caption is centred vertically on the scaled value height using integer division.
            ' It sits 8px left of the value, measured from its current text and font.
            Dim labelY As Integer = blValue.Top + (valueHeight - lblValueLabel.Height) \ 2
            lblValueLabel.Location = New Drawing.Point(labelX, labelY)
        End If

        ' The Peak cluster is placed after the Value label so it can use that label's new Left.
        ' Its right edge sits 16px left of the label, so the whole chip row shifts left as the
        ' Value chip grows.
        Dim peakAnchor As Integer = If(lblValueLabel IsNot Nothing, lblValueLabel.Left - 16, valueX - 16)
        Dim peakWidth As Integer = CInt(Math.Round(blPeak.Width * scale))
        Dim peakHeight As Integer = CInt(Math.Round(blPeak.Height * scale))
        Dim peakX As Integer = peakAnchor - peakWidth
        If lblPeak IsNot Nothing Then
            lblPeak.Size = New Drawing.Size(peakWidth, peakHeight)
            lblPeak.Location = New Drawing.Point(peakX, blPeak.Top)
        End If
        If labelPeak IsNot Nothing Then
            Dim peakTextWidth As Integer = TextRenderer.MeasureText(labelPeak.Text, labelPeak.Font).Width
            Dim peakLabelX As Integer = peakX - peakTextWidth - 8
            Dim peakLabelY As Integer = blPeak.Top + (peakHeight - labelPeak.Height) \ 2
            labelPeak.Location = New Drawing.Point(peakLabelX, peakLabelY)
        End If
    End Sub

    ''' <summary>
    ''' cboKPI / cboChartType have autosize off; resize them so their width grows with
    ''' the item text and the rendered font. Keep the right edge anchored so the
    ''' cluster does not slip off-screen.
    ''' </summary>
    Private Sub ReflowHeaderDropdowns(scale As Double)
        Dim blKPI As Rectangle = BaseBounds(cboKPI)
        ' The KPI box keeps its base right edge. Its width is the widest of its current text and
        ' every item, plus 28·scale for the arrow. The dropdown list uses the same width.
        Dim anchorRight As Integer = blKPI.Right

        If cboKPI IsNot Nothing Then
            Dim maxKPI As Integer = TextRenderer.MeasureText(cboKPI.Text, cboKPI.Font).Width
            For Each item As Object In cboKPI.Items
                Dim w As Integer = TextRenderer.MeasureText(item.ToString(), cboKPI.Font).Width
                If w > maxKPI Then maxKPI = w
            Next
            Dim arrowSpace As Integer = CInt(Math.Round(28 * scale))
            Dim kpiW As Integer = maxKPI + arrowSpace
            Dim kpiH As Integer = CInt(Math.Round(blKPI.Height * scale))
            cboKPI.Size = New Drawing.Size(kpiW, kpiH)
            cboKPI.DropDownWidth = maxKPI + arrowSpace
            ' Anchor the right edge so widening does not shove KPI off-screen.
            cboKPI.Location = New Drawing.Point(anchorRight - kpiW, blKPI.Top)
        End If

        If cboChartType IsNot Nothing Then
            Dim maxChart As Integer = TextRenderer.MeasureText(cboChartType.Text, cboChartType.Font).Width
            For Each item As Object In cboChartType.Items
                Dim w As Integer = TextRenderer.MeasureText(item.ToString(), cboChartType.Font).Width
                If w > maxChart Then maxChart = w
            Next
            Dim arrowSpace As Integer = CInt(Math.Round(28 * scale))
            Dim chartW As Integer = maxChart + arrowSpace
            Dim chartH As Integer = CInt(Math.Round(BaseBounds(cboChartType).Height * scale))
            cboChartType.Size = New Drawing.Size(chartW, chartH)
            cboChartType.DropDownWidth = maxChart + arrowSpace
            ' Place chart type immediately to the LEFT of the (just reflowed) KPI cluster
            ' with an 8px gap so the two-box cluster does not overlap.
            Dim kpiLeft As Integer = If(cboKPI IsNot Nothing, cboKPI.Left, anchorRight)
            cboChartType.Location = New Drawing.Point(kpiLeft - chartW - 8, If(cboKPI IsNot Nothing, cboKPI.Top, BaseBounds(cboChartType).Top))
        End If
    End Sub

    ''' <summary>
    ''' lblSiteName / lblAssetLabel must live just right of their caption labels. With
    ''' a wider font the gap shrinks. Re-place the site block so it never collides.
    ''' </summary>
    Private Sub ReflowSiteSegmentBlock(scale As Double)
        Dim blSITE As Rectangle = BaseBounds(lblSITE)
        Dim blSiteName As Rectangle = BaseBounds(lblSiteName)
        If lblSITE IsNot Nothing AndAlso lblSiteName IsNot Nothing Then
            Dim captionWidth As Integer = TextRenderer.MeasureText(lblSITE.Text, lblSITE.Font).Width
            ' The site name starts just past the caption's measured text, with 8·scale of space,
            ' at the caption's base Left. It keeps its own base Top.
            Dim siteX As Integer = blSITE.Left + captionWidth + CInt(Math.Round(8 * scale))
            lblSiteName.Location = New Drawing.Point(siteX, blSiteName.Top)
        End If

        ' The current bottoms are used, so the rows below follow the site row after its fonts have
        ' grown. The base bounds are used only when a label is Nothing.
        Dim siteRowBottom As Integer = Math.Max(If(lblSITE IsNot Nothing, lblSITE.Bottom, blSITE.Bottom),
                                                If(lblSiteName IsNot Nothing, lblSiteName.Bottom, blSiteName.Bottom))
        Dim segRowGap As Integer = CInt(Math.Round(6 * scale))

        ' Only the label matching isSegment is moved; the other keeps its position. The info row
        ' follows whichever one was chosen, 2·scale below it.
        Dim nameLabel As Control = If(isSegment, CType(lblSegName, Control), CType(lblAssetLabel, Control))
        If nameLabel IsNot Nothing Then
            Dim blName As Rectangle = BaseBounds(nameLabel)
            nameLabel.Location = New Drawing.Point(blName.Left, siteRowBottom + segRowGap)
        End If
        If lblAssetSegmentInfo IsNot Nothing AndAlso nameLabel IsNot Nothing Then
            Dim blInfo As Rectangle = BaseBounds(lblAssetSegmentInfo)
            lblAssetSegmentInfo.Location = New Drawing.Point(blInfo.Left, nameLabel.Bottom + CInt(Math.Round(2 * scale)))
        End If
    End Sub

    ''' <summary>
    ''' Resize the ScottPlot bottom tick labels, left axis tick labels, the left
    ''' axis label and the legend as Text Scale changes.
    ''' </summary>
    Private Sub ApplyChartFontScale()
        Try
            If formsPlot1 Is Nothing Then Return
            Dim scale As Double = If(_textScale > 0, _textScale, 1.0)
            Dim plt As ScottPlot.Plot = formsPlot1.Plot

            ' The chart font bases are 9 for ticks, 11 for the axis label and 10 for the legend,
            ' all times the scale. An unset _textScale (0) counts as 1.0, which is the case when
            ' chartLoad calls this before ApplyTextScale.
            plt.Axes.Bottom.TickLabelStyle.FontSize = CSng(9 * scale)
            plt.Axes.Left.TickLabelStyle.FontSize = CSng(9 * scale)
            plt.Axes.Left.Label.FontSize = CSng(11 * scale)

            Try
                plt.Legend.FontSize = CSng(10 * scale)
            Catch
            End Try
        Catch ex As Exception
            Debug.WriteLine("[TEXTSCALE] ApplyChartFontScale error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>Translate a stored Line_Style string to a ScottPlot LinePattern.</summary>
    Private Shared Function ParseLinePattern(s As String, fallback As ScottPlot.LinePattern) As ScottPlot.LinePattern
        ' A null or blank style returns the fallback, as does any unknown name. Matching ignores
        ' case and surrounding spaces. Three spellings map to DenselyDashed.
        If String.IsNullOrWhiteSpace(s) Then Return fallback
        Dim t As String = s.Trim().ToLowerInvariant()
        Select Case t
            Case "solid" : Return ScottPlot.LinePattern.Solid
            Case "dashed" : Return ScottPlot.LinePattern.Dashed
            Case "dotted" : Return ScottPlot.LinePattern.Dotted
            Case "denselydashed", "dense dashed", "densedashed" : Return ScottPlot.LinePattern.DenselyDashed
            Case Else : Return fallback
        End Select
    End Function

#End Region

#Region "Dynamic Data Loading (Zoom / Pan / Resize)"

    Private Sub InitializeDynamicLoading()
        ' Wire zoom (mouse wheel), mouse leave and double-click handlers
        AddHandler formsPlot1.MouseWheel, AddressOf formsPlot1_NavigationMouseWheel
        AddHandler formsPlot1.MouseLeave, AddressOf formsPlot1_MouseLeave
        AddHandler formsPlot1.MouseDoubleClick, AddressOf formsPlot1_DoubleClick
        AttachAxisLimitsChangedHandler()

        ' Apply rounded corners to cursor timestamp label
        If lblCursorTimestamp IsNot Nothing Then
            ' A Region is a fixed shape, so it is rebuilt with radius 9 on every resize. The call
            ' below applies it once for the current size.
            AddHandler lblCursorTimestamp.Resize, Sub(s, ev) ApplyRoundedRegion(lblCursorTimestamp, 9)
            ApplyRoundedRegion(lblCursorTimestamp, 9)
        End If
    End Sub

    ''' <summary>
    ''' Double-click the left axis area (at most 60px) to AutoFit Y limits for the visible time window.
    ''' Double-click the chart area (beyond 60px) to reset X and Y to the active preset view.
    ''' </summary>
    Private Sub formsPlot1_DoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            ' X is measured in control pixels from the plot's left edge. The 60px band covers the
            ' left axis, and anything to the right counts as the data area.
            If e.X <= 60 Then
                ' Left axis area: AutoFit Y
                AutoFitYToVisible()
            Else
                ' Chart area: Reset X and Y to active preset view
                ResetToActivePresetView()
            End If
        Catch ex As Exception
            Debug.WriteLine("[DBLCLICK] Error: " & ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Scan the current X axis window for min/max Y values and apply a small margin.
    ''' </summary>
    Private Sub AutoFitYToVisible()
        If _xData Is Nothing OrElse _xData.Length = 0 Then Return

        Dim xMin As Double, xMax As Double, yMin As Double, yMax As Double
        If Not TryGetAxisLimits(xMin, xMax, yMin, yMax) Then Return

        ' Find Y range of data points inside the visible X range
        Dim dataMinY As Double = Double.PositiveInfinity
        Dim dataMaxY As Double = Double.NegativeInfinity

        For i = 0 To _xData.Length - 1
            ' Points are skipped when X or Y is NaN or when X falls outside the visible window. If
            ' none remain, the infinities stay and nothing is set.
            If Double.IsNaN(_xData(i)) OrElse Double.IsNaN(_yData(i)) Then Continue For
            If _xData(i) < xMin OrElse _xData(i) > xMax Then Continue For
            If _yData(i) < dataMinY Then dataMinY = _yData(i)
            If _yData(i) > dataMaxY Then dataMaxY = _yData(i)
        Next

        If Double.IsPositiveInfinity(dataMinY) OrElse Double.IsNegativeInfinity(dataMaxY) Then
            Debug.WriteLine("[DBLCLICK] AutoFitY: no visible points to fit")
            Return
        End If

        ' Apply small margin (8% of range) above and below
        Dim dataRange = dataMaxY - dataMinY
        If dataRange <= 0 Then
            ' All same value or single point: fixed small margin
            Dim center = dataMinY
            ' A flat range gets padding of 10% of the value, at least 1. For example, 50 gives
            ' 45..55 and 0 gives -1..1.
            Dim pad = Math.Max(Math.Abs(center) * 0.1, 1.0)
            dataMinY = center - pad
            dataMaxY = center + pad
        Else
            ' An 8% margin applies on each side. For example, data 10..20 has a range of 10 and
            ' becomes 9.2..20.8.
            Dim margin = dataRange * 0.08
            dataMinY -= margin
            dataMaxY += margin
        End If

        ' Respect LockYAxisToZero
        If userCustomConfig IsNot Nothing AndAlso userCustomConfig.LockYAxisToZero AndAlso dataMinY > 0 Then
            dataMinY = 0
        End If

        Debug.WriteLine($"[DBLCLICK] AutoFitY: {dataMinY:0.00} .. {dataMaxY:0.00}")
        SetAxisLimits(xMin, xMax, dataMinY, dataMaxY)
    End Sub

    ''' <summary>Clamps the Y axis to start at 0 when the Line Settings option is enabled.</summary>
    Private Sub ApplyYAxisZeroBaselineIfEnabled(plt As ScottPlot.Plot)
        Try
            If userCustomConfig Is Nothing OrElse Not userCustomConfig.LockYAxisToZero Then Return
            Dim limits = plt.Axes.GetLimits()
            ' As in AutoFitYToVisible, only a positive bottom is pulled down to 0. The X limits
            ' and the top are kept.
            If limits.Bottom > 0 Then
                plt.Axes.SetLimits(limits.Left, limits.Right, 0, limits.Top)
            End If
        Catch ex As Exception
            Debug.WriteLine("[Y-BASELINE] ApplyYAxisZeroBaselineIfEnabled error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reset the chart to the current active preset view (the time window
    ''' matching the selected dropdown value, e.g. Last 24 Hours).
    ''' Fetches fresh data from the API for the current preset window.
    ''' </summary>
    Private Sub ResetToActivePresetView()
        Debug.WriteLine("[DBLCLICK] Reset to active preset view, hours=" & _hoursToFetch)
        ' Reset refetches the recent window through FetchTicksRecent instead of changing limits
        ' locally.
        FetchTicksRecent()
    End Sub
    Private Sub AttachAxisLimitsChangedHandler()
        Try
            Dim rm = formsPlot1.Plot.RenderManager
            Dim handler As New EventHandler(Of ScottPlot.RenderDetails)(AddressOf RenderManager_AxisLimitsChanged)
            ' Delegate.Combine keeps any handler already on AxisLimitsChanged rather than
            ' replacing it. If the property is missing, the failure is only logged and zoom chrome
            ' is never updated from renders.
            rm.AxisLimitsChanged = CType([Delegate].Combine(rm.AxisLimitsChanged, handler), EventHandler(Of ScottPlot.RenderDetails))
        Catch ex As Exception
            Debug.WriteLine("AxisLimitsChanged handler not available: " & ex.ToString())
        End Try
    End Sub

    Private Sub RenderManager_AxisLimitsChanged(sender As Object, e As ScottPlot.RenderDetails)
        ' Mark first render as complete after chartLoad() finishes configuring axes
        _firstRenderDone = True
        UpdateZoomChrome()
    End Sub

    Private Sub UpdateZoomChrome()
        If _xData Is Nothing OrElse _xData.Length = 0 Then Return

        Dim xMin As Double, xMax As Double, yMin As Double, yMax As Double
        If Not TryGetAxisLimits(xMin, xMax, yMin, yMax) Then Return

        ' The width is floored at 0.000001, so the indicator never receives a zero or negative
        ' range.
        Dim xRange = Math.Max(0.000001, xMax - xMin)
        UpdateZoomIndicator(xRange)
        UpdateBoundaryLineVisibility(xMin, xMax)
        UpdateLatestLabelY(xMin, xMax, yMin, yMax)
    End Sub

#End Region

#Region "ScottPlot.Nav Handlers"

    ''' <summary>
    ''' Zoom: keep the right edge when the latest loaded point is visible and Ctrl is not held;
    ''' otherwise zoom around the cursor.
    ''' </summary>
    Private Sub formsPlot1_NavigationMouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim xMin As Double, xMax As Double, yMin As Double, yMax As Double
        Try
            If Not TryGetAxisLimits(xMin, xMax, yMin, yMax) Then Return

            ' Wheel up shrinks the window to 85% and wheel down grows it to 118%. These are not
            ' exact inverses: 0.85 × 1.18 = 1.003, so one step in and one out widens the view by
            ' about 0.3%.
            Dim factor As Double = If(e.Delta > 0, 0.85, 1.18)
            Dim newRange As Double = (xMax - xMin) * factor

            Dim newXMin As Double, newXMax As Double
            Dim newYMin As Double = yMin
            Dim newYMax As Double = yMax

            ' The modifier state is read when the wheel event is handled, not taken from the event
            ' args.
            Dim ctrlHeld As Boolean = (Control.ModifierKeys And System.Windows.Forms.Keys.Control) = System.Windows.Forms.Keys.Control

            ' When the newest loaded point is in view and Ctrl is not held, the right edge stays
            ' fixed. For example, a 10-day window becomes 8.5 days ending at the same xMax. A NaN
            ' _loadedMaxOADate always falls through to the cursor zoom.
            If Not Double.IsNaN(_loadedMaxOADate) AndAlso _loadedMaxOADate >= xMin AndAlso _loadedMaxOADate <= xMax AndAlso Not ctrlHeld Then
                newXMax = xMax
                newXMin = xMax - newRange
            Else
                Dim cursorCoord = formsPlot1.Plot.GetCoordinates(New ScottPlot.Pixel(e.X, e.Y))
                Dim cursorX = cursorCoord.X

                ' The point under the cursor keeps the same fraction of the window. For example, a
                ' cursor at 25% stays at 25% after zooming. A zero-width window zooms about its
                ' centre. The Y limits are never changed by the wheel.
                Dim cursorRatio As Double = If(xMax - xMin > 0, (cursorX - xMin) / (xMax - xMin), 0.5)
                newXMin = cursorX - (cursorRatio * newRange)
                newXMax = cursorX + ((1.0 - cursorRatio) * newRange)
            End If

            SetAxisLimits(newXMin, newXMax, newYMin, newYMax)
        Catch ex As Exception
            Debug.WriteLine("[WHEEL] Error: " & ex.ToString())
        End Try
    End Sub

    Private Sub formsPlot1_MouseLeave(sender As Object, e As System.EventArgs)
        ' Leaving the plot clears the anchor flag and hides the timestamp label. The crosshair and
        ' marker are left as they are.
        _hasAnchor = False

        ' Hide the semi-transparent timestamp label when mouse leaves chart area
        If lblCursorTimestamp IsNot Nothing Then
            lblCursorTimestamp.Visible = False
        End If
    End Sub

#End Region

End Class
End Namespace
