''' <summary>
''' The animated progress control of the print status window (formPrintstatus): a bar that fills to
''' opt_Position of opt_IncrementTotal, or runs on its own while opt_AutoProgress is set.
''' </summary>
Public Class OSProgressBar
    Inherits Control

    Public Enum OSChartTypeConstants
        OS_PROGRESS_CHART_PULSE
        OS_PROGRESS_CHART_WAVE
    End Enum
    Public Enum OSProgressBoxStyleConstants
        OS_PROGRESS_BOX_STYLE_ATTACHED
        OS_PROGRESS_BOX_STYLE_NOTTACHED
    End Enum
    Public Enum OSProgressStyleConstants
        OS_PROGRESS_STYLE_SOLID
        OS_PROGRESS_STYLE_POINT
        OS_PROGRESS_STYLE_CHART
    End Enum
    Public Enum OSProgressTypeConstants
        OS_PROGRESS_TYPE_NONE
        OS_PROGRESS_TYPE_PERCENT
    End Enum

    ''' <summary>
    ''' Only the auto-progress mode uses this timer; each Tick moves the bar one step.
    ''' </summary>
    Private WithEvents _timer As New Timer()
    Private _position As Integer
    ''' <summary>
    ''' Starts at 100, and its setter keeps it at 1 or above, so OnPaint never divides by zero.
    ''' </summary>
    Private _total As Integer = 100
    Private _auto As Boolean

    Public Sub New()
        ' User painting with double buffering and redraw on resize lets OnPaint repaint the whole
        ' bar without flicker.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
    End Sub

    Public Property opt_AutoProgressSpeed As Byte = 50
    Public Property opt_ChartNumPoints As Integer
    Public Property opt_ChartPulseTailLength As Integer
    Public Property opt_ChartType As OSChartTypeConstants
    Public Property opt_ChartWaveLine1Cnt As Integer
    Public Property opt_ChartWaveLine2Cnt As Integer
    Public Property opt_Indicator2Color As Color = Color.LightSteelBlue
    Public Property opt_IndicatorColor As Color = Color.RoyalBlue
    Public Property opt_Line1Color As Color = Color.SteelBlue
    Public Property opt_Line2Color As Color = Color.Lavender
    Public Property opt_Line2ISShowing As Boolean
    Public Property opt_NormalImage As Image
    Public Property opt_PointImage As Image
    Public Property opt_ProgressBoxStyle As OSProgressBoxStyleConstants
    Public Property opt_ProgressStyle As OSProgressStyleConstants
    Public Property opt_ProgressType As OSProgressTypeConstants
    Public Property opt_ShowBorder As Boolean

    Public Property opt_AutoProgress As Boolean
        Get
            Return _auto
        End Get
        Set(value As Boolean)
            _auto = value
            ' The interval is taken from opt_AutoProgressSpeed only when this property is set, so
            ' a later speed change takes effect at the next set; a speed of 0 becomes 1 ms.
            _timer.Interval = Math.Max(1, CInt(opt_AutoProgressSpeed))
            ' The timer never runs in the designer, even when auto progress is set.
            _timer.Enabled = value AndAlso Not DesignMode
        End Set
    End Property

    Public Property opt_IncrementTotal As Integer
        Get
            Return _total
        End Get
        Set(value As Integer)
            ' Setting the total does not re-clamp a position that is already stored; the next
            ' opt_Position set does.
            _total = Math.Max(1, value)
            Invalidate()
        End Set
    End Property

    Public Property opt_Position As Integer
        Get
            Return _position
        End Get
        Set(value As Integer)
            ' Clamped to 0..total; with a total of 100, setting 150 stores 100 and setting -5
            ' stores 0.
            _position = Math.Max(0, Math.Min(value, _total))
            Invalidate()
        End Set
    End Property

    ''' <summary>Moves the bar on by the given steps.</summary>
    Public WriteOnly Property opt_Increment As Integer
        Set(value As Integer)
            ' Goes through opt_Position, so steps are clamped too; at 98 of 100, an increment of 5
            ' stops at 100, and a negative value moves back.
            opt_Position = _position + value
        End Set
    End Property

    Private Sub _timer_Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        ' Counts up to the total and wraps to 0 on the next tick, so with a total of 100 one cycle
        ' takes 101 ticks.
        If _position >= _total Then _position = 0 Else _position += 1
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The filled width is proportional: 40 of 100 on a 200-pixel control gives 80 pixels.
        Dim width As Integer = CInt(ClientSize.Width * _position / _total)
        Using back As New SolidBrush(opt_Indicator2Color), fore As New SolidBrush(opt_IndicatorColor)
            e.Graphics.FillRectangle(back, ClientRectangle)
            e.Graphics.FillRectangle(fore, 0, 0, width, ClientSize.Height)
        End Using
        If opt_ProgressType = OSProgressTypeConstants.OS_PROGRESS_TYPE_PERCENT Then
            ' The percentage is rounded by CInt; 1 of 3 shows 33%.
            TextRenderer.DrawText(e.Graphics, CInt(100 * _position / _total) & "%", Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End If
        If opt_ShowBorder Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, opt_Line1Color, ButtonBorderStyle.Solid)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' The timer is owned by this control and is disposed with it.
        If disposing Then _timer.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
