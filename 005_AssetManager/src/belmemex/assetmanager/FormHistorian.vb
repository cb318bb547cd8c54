' Holds one part of a WinForms chart form: its palette and threshold constants, its data and plot
' fields, its controls, and two helpers. VLog writes debug text only in builds that define
' HISTORIAN_VERBOSE. ApplyRoundedRegion clips a control to a rounded rectangle.
' UpdateLatestNonNaNCache stores the newest real value in _yData into _latestNonNaNValue.
Imports ScottPlot.WinForms
Imports System.IO
Imports belteDor
Imports belmemex.util
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports FarPoint.Win.Spread

Namespace belmemex.assetmanager

    Partial Public Class FormHistorian
        Inherits BelmemexForm

        ''' <summary>
        ''' Because of Conditional, calls to VLog and the evaluation of their arguments are removed
        ''' from builds without HISTORIAN_VERBOSE.
        ''' </summary>
        <Conditional("HISTORIAN_VERBOSE")>
        Private Shared Sub VLog(msg As String)
            System.Diagnostics.Debug.WriteLine(msg)
        End Sub

        ''' <summary>
        ''' The region is built from the control's size at call time, so it does not follow later
        ''' resizes. A width or height of 1 or less leaves the current region untouched.
        ''' </summary>
        Private Sub ApplyRoundedRegion(ctrl As Control, radius As Integer)
            If ctrl Is Nothing Then Return
            Try
                Dim w = ctrl.Width
                Dim h = ctrl.Height
                If w <= 1 OrElse h <= 1 Then Return
                ' The radius is clamped to half the shorter side, so opposite arcs can meet but
                ' never overlap. For a 100x40 control asked for radius 30, r is Min(30, 20) = 20
                ' and d = 40, which gives fully rounded ends.
                Dim r = Math.Min(radius, System.Math.Min(w, h) \ 2)
                Dim d = r * 2
                Using path As New Drawing2D.GraphicsPath()
                If r <= 0 Then
                    path.AddRectangle(New Rectangle(0, 0, w, h))
                Else
                    path.AddArc(0, 0, d, d, 180, 90)
                    ' The "- 1" keeps the right and bottom arcs inside the last pixel column and
                    ' row.
                    path.AddArc(w - d - 1, 0, d, d, 270, 90)
                    path.AddArc(w - d - 1, h - d - 1, d, d, 0, 90)
                    path.AddArc(0, h - d - 1, d, d, 90, 90)
                    path.CloseFigure()
                End If
                ' The old region is disposed only after the new one is assigned, so the control
                ' never holds a disposed region.
                Dim oldRegion = ctrl.Region
                ctrl.Region = New Region(path)
                If oldRegion IsNot Nothing Then oldRegion.Dispose()
                End Using
            Catch ex As Exception
                Debug.WriteLine("[CHROME] ApplyRoundedRegion error: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Resetting to NaN first means a missing, empty or all-NaN _yData leaves the cache at NaN.
        ''' For {1, 2, NaN} the backward scan stops at index 1 and caches 2.
        ''' </summary>
        Private Sub UpdateLatestNonNaNCache()
            _latestNonNaNValue = Double.NaN
            If _yData Is Nothing Then Return
            Dim lastIndex = _yData.Length - 1
            For i = lastIndex To 0 Step -1
                If Not Double.IsNaN(_yData(i)) Then
                    _latestNonNaNValue = _yData(i)
                    Exit For
                End If
            Next
        End Sub

        Public datelist As Dictionary(Of Integer, String)

        ''' <summary>
        ''' DEFAULT_LINE_COLOR and ACCENT_BLUE share a value, as do DEFAULT_CURSOR_LINE_COLOR and
        ''' TEXT_SECONDARY.
        ''' </summary>
        Private Const DEFAULT_LINE_COLOR As String = "#1A73E8"
        Private Const DEFAULT_CURSOR_LINE_COLOR As String = "#6B7280"
        Private Const ACCENT_BLUE As String = "#1A73E8"
        Private Const ACTIVE_BTN_BG As String = "#E8F0FE"
        Private Const TEXT_PRIMARY As String = "#1F2937"
        Private Const TEXT_SECONDARY As String = "#6B7280"
        Private Const SURFACE_BG As String = "#F3F4F6"
        Private Const BORDER_LINE As String = "#E5E7EB"
        Private Const HOVER_BG As String = "#EEF2FF"
        Private Const GAP_THRESHOLD_MINUTES_RAW As Double = 10.0R

        Private _eacOnSiteDS As DataSet
        Private _ref As ReferenceObjects
        Private _DGVDTSrc As DataTable
        Private _eamTimerRunningRoutine As Boolean
        Private _eacLastGMTCheckTimerRunningRoutine As Boolean
        Private _pl As Object
        Private _plObj2 As Object
        Dim _xData() As Double
        Dim _yData() As Double
        Private _dateStrings() As String

        ''' <summary>
        ''' SortedDictionary keeps entries in ascending key order and rejects duplicate keys.
        ''' </summary>
        Private _csvHistorianData As SortedDictionary(Of Double, Tuple(Of String, Double))

        Private _crosshair As ScottPlot.Plottables.Crosshair
        Private _highlightMarker As ScottPlot.Plottables.Marker
        Private _activeScatter As ScottPlot.Plottables.Scatter

        Private Const TICKS_FALLBACK_ROW_THRESHOLD As Integer = 20000
        ''' <summary>
        ''' 2160 hours is 90 days.
        ''' </summary>
        Private Const TICKS_FALLBACK_HOURS_THRESHOLD As Integer = 2160
        ''' <summary>
        ''' 33 ms allows about 30 updates per second.
        ''' </summary>
        Private Const MOUSE_MOVE_THROTTLE_MS As Integer = 33

        Private _startBoundaryLine As ScottPlot.Plottables.VerticalLine
        Private _presentBoundaryLine As ScottPlot.Plottables.VerticalLine
        Private _latestTextLabel As ScottPlot.Plottables.Text
        Private _alarmSettingsDS As DataSet
        Private _kpiRelationJson As JArray

        Const BASE_TICK_FONT As Single = 9.0F
        Const BASE_AXIS_LABEL_FONT As Single = 11.0F


        ''' <summary>
        ''' WithEvents lets handlers bind to these controls through Handles clauses.
        ''' </summary>
        Friend WithEvents btnYTD As Button
        Friend WithEvents btnAll As Button
        Friend WithEvents lblCursorTimestamp As Label
        Friend WithEvents lblCurrentSelection As Label
        Friend WithEvents lblSelectedEnable As Label
        Friend WithEvents btn1D As Button
        Friend WithEvents btn5D As Button
        Friend WithEvents btn1M As Button
        Friend WithEvents btn3M As Button
        Friend WithEvents btn6M As Button
        Friend WithEvents btn1Y As Button
        Friend WithEvents btn5Y As Button
        Friend WithEvents Panel1 As Panel
        Friend WithEvents ColorDialog1 As ColorDialog
        Friend WithEvents cboChartType As ComboBox
        Friend WithEvents lblValueLabel As Label
        Friend WithEvents lblValue As Label
        Friend WithEvents cboKPI As ComboBox
        Friend WithEvents lblSiteName As Label
        Friend WithEvents lblAssetSegmentInfo As Label
        Friend WithEvents lblSITE As Label
        Friend WithEvents lblPeak As Label
        Friend WithEvents labelPeak As Label
        Friend WithEvents lblSegName As Label
        Friend WithEvents lblAssetLabel As Label
    End Class
End Namespace
