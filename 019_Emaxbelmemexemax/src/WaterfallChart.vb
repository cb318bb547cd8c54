Imports System.Windows.Forms.DataVisualization.Charting
Imports ChartSeries = System.Windows.Forms.DataVisualization.Charting.Series

''' <summary>
''' The chart of the history (waterfall) windows: one series per test and channel, laid over each
''' other on one chart area. The windows switch series on and off (the active series) and step a
''' highlight through the active series; the highlighted one is drawn red and thick, the others grey.
''' </summary>
Public Class WaterfallChart
    Inherits UserControl

    Private WithEvents chart As Chart
    Private area As ChartArea

    Private ReadOnly HighlightColor As Drawing.Color = Drawing.Color.Red
    Private ReadOnly NormalColor As Drawing.Color = Drawing.Color.Gray

    Public Sub New()
        chart = New Chart()
        area = New ChartArea("Waterfall")
        chart.ChartAreas.Add(area)
        chart.Dock = DockStyle.Fill
        Me.Controls.Add(chart)
    End Sub

    ''' <summary>Every series added, in the order added.</summary>
    Public ReadOnly Property Series As New List(Of ChartSeries)

    ''' <summary>The series that are switched on; the highlight steps through these.</summary>
    Public ReadOnly Property ActiveSeries As New List(Of ChartSeries)

    ''' <summary>The Y offset each series was added with, in the order of Series.</summary>
    Public Property CurrentYPoints As New List(Of Double)

    ''' <summary>The range on view (RefreshViewingBoundaries takes it from the active series; NaN: not set).</summary>
    Public Property CurrentXMin As Double = 0
    Public Property CurrentXMax As Double = 1
    Public Property CurrentYMin As Double = Double.NaN
    Public Property CurrentYMax As Double = Double.NaN

    ''' <summary>Index in ActiveSeries of the highlighted series; -1 when none is.</summary>
    Public ReadOnly Property CurrentSeriesIndex As Integer
        Get
            Return ActiveSeries.IndexOf(CurrentlySelectedSeries)
        End Get
    End Property

    Public ReadOnly Property CurrentlySelectedSeries As ChartSeries

    Public ReadOnly Property AxisX As Axis
        Get
            Return area.AxisX
        End Get
    End Property

    Public ReadOnly Property AxisY As Axis
        Get
            Return area.AxisY
        End Get
    End Property

    Public Sub SetAxisXTitle(ByVal title As String)
        area.AxisX.Title = title
    End Sub

    Public Sub SetAxisYTitle(ByVal title As String)
        area.AxisY.Title = title
    End Sub

    ''' <summary>Adds a series to the chart (switched on as its Enabled says), raised by yOffset.</summary>
    Public Sub AddSeries(ByVal oneSeries As ChartSeries, ByVal yOffset As Double)
        If yOffset <> 0 Then
            For Each point As DataPoint In oneSeries.Points
                point.YValues(0) += yOffset
            Next
        End If
        oneSeries.ChartArea = area.Name
        oneSeries.Color = NormalColor
        Me.Series.Add(oneSeries)
        CurrentYPoints.Add(yOffset)
        chart.Series.Add(oneSeries)
        SyncActiveSeries()
    End Sub

    Public Sub EnableSeries(ByVal oneSeries As ChartSeries)
        If oneSeries Is Nothing Then Return
        oneSeries.Enabled = True
        SyncActiveSeries()
    End Sub

    Public Sub DisableSeries(ByVal oneSeries As ChartSeries)
        If oneSeries Is Nothing Then Return
        oneSeries.Enabled = False
        SyncActiveSeries()
    End Sub

    Public Sub DisableAllSeries()
        For Each oneSeries As ChartSeries In Me.Series
            oneSeries.Enabled = False
        Next
        SyncActiveSeries()
    End Sub

    ''' <summary>
    ''' Brings ActiveSeries in line with the series' Enabled flags (the windows also set them
    ''' directly). While the same series stay on, the list keeps its order (the windows reverse it).
    ''' </summary>
    Private Sub SyncActiveSeries()
        Dim enabled = Me.Series.Where(Function(s) s.Enabled).ToList()
        If enabled.Count = ActiveSeries.Count AndAlso enabled.All(Function(s) ActiveSeries.Contains(s)) Then Return
        ActiveSeries.Clear()
        ActiveSeries.AddRange(enabled)
    End Sub

    ''' <summary>Sets the range on view to the points of the active series.</summary>
    Public Sub RefreshViewingBoundaries()
        SyncActiveSeries()
        Dim points = ActiveSeries.SelectMany(Function(s) s.Points).ToList()
        If points.Count = 0 Then Return
        CurrentXMin = points.Min(Function(p) p.XValue)
        CurrentXMax = points.Max(Function(p) p.XValue)
        CurrentYMin = points.Min(Function(p) p.YValues(0))
        CurrentYMax = points.Max(Function(p) p.YValues(0))
        area.AxisX.Minimum = CurrentXMin
        area.AxisX.Maximum = CurrentXMax
        area.AxisY.Minimum = CurrentYMin
        area.AxisY.Maximum = CurrentYMax
        chart.Invalidate()
    End Sub

    ''' <summary>Highlights the active series at index (kept within the active series).</summary>
    Public Sub HighlightSeries(ByVal index As Integer)
        SyncActiveSeries()
        If ActiveSeries.Count = 0 Then
            SetHighlight(Nothing)
            Return
        End If
        SetHighlight(ActiveSeries(Math.Max(0, Math.Min(index, ActiveSeries.Count - 1))))
    End Sub

    Public Sub HighlightSeries(ByVal oneSeries As ChartSeries)
        SyncActiveSeries()
        SetHighlight(oneSeries)
    End Sub

    Public Sub HighlightNextSeries()
        HighlightSeries(CurrentSeriesIndex + 1)
    End Sub

    Public Sub HighlightPreviousSeries()
        HighlightSeries(If(CurrentSeriesIndex < 0, 0, CurrentSeriesIndex - 1))
    End Sub

    Public Sub UnHighlightCurrentSeries(ByVal oneSeries As ChartSeries)
        If oneSeries Is Nothing Then Return
        oneSeries.Color = NormalColor
        oneSeries.BorderWidth = 1
        If oneSeries Is CurrentlySelectedSeries Then _CurrentlySelectedSeries = Nothing
    End Sub

    Private Sub SetHighlight(ByVal oneSeries As ChartSeries)
        For Each s In Me.Series
            s.Color = NormalColor
            s.BorderWidth = 1
        Next
        _CurrentlySelectedSeries = oneSeries
        If oneSeries IsNot Nothing Then
            oneSeries.Color = HighlightColor
            oneSeries.BorderWidth = 3
            ' Drawn last, so it lies over the others.
            chart.Series.Remove(oneSeries)
            chart.Series.Add(oneSeries)
        End If
        chart.Invalidate()
    End Sub

    ''' <summary>Centres the X range on view on x, keeping its width.</summary>
    Public Sub FocusOnXPoint(ByVal x As Double)
        Dim halfWidth As Double = (CurrentXMax - CurrentXMin) / 2
        CurrentXMin = x - halfWidth
        CurrentXMax = x + halfWidth
        area.AxisX.Minimum = CurrentXMin
        area.AxisX.Maximum = CurrentXMax
        chart.Invalidate()
    End Sub

    Public Sub SaveImage(ByVal imageStream As IO.Stream, ByVal format As Drawing.Imaging.ImageFormat)
        Using image = DrawImage()
            image.Save(imageStream, format)
        End Using
    End Sub

    Public Sub SaveImage(ByVal imageFileName As String, ByVal format As Drawing.Imaging.ImageFormat)
        Using image = DrawImage()
            image.Save(imageFileName, format)
        End Using
    End Sub

    Private Function DrawImage() As Drawing.Bitmap
        Dim image As New Drawing.Bitmap(Math.Max(1, chart.Width), Math.Max(1, chart.Height))
        chart.DrawToBitmap(image, New Drawing.Rectangle(0, 0, image.Width, image.Height))
        Return image
    End Function
End Class
