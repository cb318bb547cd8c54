' Keeps a spreadsheet readout in step with a vertical cursor line on a chart, and handles the
' form's context menu, keyboard and resize behaviour. The cursor X is turned into a data point
' index, which is used to read the Y values of nine line series into column 1 of the grid; peak
' search and the cursor checkbox both feed that path. Two checked context-menu items form a pair
' of exclusive states that hide or show three panels and shrink or grow the form by their sizes.
' Resize handling saves axis units when the window is maximized and restores them, with auto
' scaling on, when it returns to normal, using LastWindowState to remember the previous state
' between events.
Option Strict Off
Option Explicit On
Imports System.DateTime
Imports System.Math
Imports System.Convert
Imports C1.Win.C1Chart
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports belmemex.util
Imports ZenroLin
Partial Public Class FormVCFFT
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Finds the point index for the cursor's X in the FFT x-data and keeps it in selectedPoint. It
    ''' then writes the cursor X to row 1 and the Y value of each of the nine series at that index
    ''' to rows 2 through 10 of column 1. The format "#.00" gives two decimals with no leading zero,
    ''' so 0.5 shows as .50 and zero as .00.
    ''' </summary>
    Private Sub UpdateCursorGrid()

        Try
            Dim sv As FarPoint.Win.Spread.SheetView = GridCursor.ActiveSheet
            ' The one index found here is used for every series below, so each series is read at
            ' the position found in the x-data.
            selectedPoint = ChartDataPoints.FindPoint(atd.power.vc_FFT.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)

            sv.Cells(1, 1).Text = Format(cLineChart_VLine.X(0), "#.00")     'Time
            sv.Cells(2, 1).Text = Format(cLine_I1.Y(selectedPoint), "#.00")
            sv.Cells(3, 1).Text = Format(cLine_I2.Y(selectedPoint), "#.00")
            sv.Cells(4, 1).Text = Format(cLine_I3.Y(selectedPoint), "#.00")
            sv.Cells(5, 1).Text = Format(cLine_V1.Y(selectedPoint), "#.00")
            sv.Cells(6, 1).Text = Format(cLine_V2.Y(selectedPoint), "#.00")
            sv.Cells(7, 1).Text = Format(cLine_V3.Y(selectedPoint), "#.00")
            sv.Cells(8, 1).Text = Format(cLine_V12.Y(selectedPoint), "#.00")
            sv.Cells(9, 1).Text = Format(cLine_V23.Y(selectedPoint), "#.00")
            sv.Cells(10, 1).Text = Format(cLine_V13.Y(selectedPoint), "#.00")

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub cmdFindPeak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        Dim vline As Double

        ' The peak search runs on the first series of the group chosen by chGroup_Prm, starting
        ' from the current cursor X. The tolerance is the value shown, the combo index plus 3, so
        ' the first entry gives 3.
        vline = _chartingRef.GetPeakAtX(chart.ChartGroups(CType(atd.power.vc_FFT, ZenroLin.belmemex.emax.ResultsBaseClass).chGroup_Prm).ChartData.SeriesList(0), cLineChart_VLine.X(0), cboTol.SelectedIndex + 3)

        ' The cursor is moved to the found X first, so the grid refresh reads values at the new
        ' position.
        _chartingRef.MoveVerticle(cLineChart_VLine, vline)
        UpdateCursorGrid()

    End Sub

    ''' <summary>
    ''' Builds the form's context menu from the two translated items and starts in the show-all
    ''' state. That start matters because MenuShowAll exits at once while its item is checked, so
    ''' the panels are taken as already visible.
    ''' </summary>
    Public Sub AddContextMenus()

        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")  '2020-02-21  set the language translation
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")  '2020-02-21  set the language translation
            ctxtMenuShowAll.Checked = True
            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overrides Sub MenuShowAll()
        ' The checked state guards against growing the form twice; without it, a second call with
        ' a 200 pixel right panel would widen the form by another 200.
        If ctxtMenuShowAll.Checked = True Then Exit Sub
        PanelTop.Visible = True

        PanelBottom.Visible = True
        PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        ' Reverses the shrink in MenuShowGraphOnly. With width 900 and a 200 wide right panel,
        ' graph-only gives 700 and show-all gives 900 again, as long as the panel sizes do not
        ' change in between.
        Me.Width = Me.Width + PanelRight.Width
        Me.Height = Me.Height + (PanelTop.Height + PanelBottom.Height)

    End Sub
    Public Overrides Sub MenuShowGraphOnly()
        ' Same guard as in MenuShowAll, so the panel sizes are taken off only once.
        If ctxtMenuShowGraphOnly.Checked = True Then Exit Sub
        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width - PanelRight.Width
        Me.Height = Me.Height - (PanelTop.Height + PanelBottom.Height)

    End Sub
    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Gives the grid focus as soon as the mouse is over it, so it takes keys and clicks without a
    ''' first click.
    ''' </summary>
    Private Sub gridSpectrum_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridCursor.MouseEnter
        GridCursor.Select()
    End Sub

    Private Sub gridSpectrum_CellDoubleClick(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridCursor.CellDoubleClick

        Dim col As Short
        Dim sv As FarPoint.Win.Spread.SheetView

        Try

            ' Only a left double-click on a stored cursor column, from index 2 on, opens the cursor
            ' dialog. Row 0 of that column holds the cursor name.
            If e.Button = Windows.Forms.MouseButtons.Left And e.Column >= 2 Then
                col = e.Column


                sv = GridCursor.ActiveSheet
                ' CursorName is a form field. The dialog gets the form and this name, and on OK
                ' the grid shows whatever CursorName holds after the dialog closes, so a rename
                ' reaches the grid only through that field.
                CursorName = sv.Cells(0, col).Text
                Dim fc As New formCursorInterface
                fc.FormInitialize(Me, CursorName)
                fc.ShowDialog()
                If fc.DialogResult = DialogResult.OK Then
                    sv.Cells(0, col).Text = CursorName
                End If
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here.
                fc.Dispose()
                fc = Nothing



            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub gridSpectrum_CellClick(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridCursor.CellClick
        Try
            changeBandAlarmBGColor(e.Column)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Integer = -1)

    End Sub
    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        ' sender.Checked is resolved at run time because Option Strict is off.
        Dim isChecked As Boolean, vis As SeriesDisplayEnum

        isChecked = sender.Checked
        ' Showing or hiding the cursor line also enables or disables the six cursor buttons
        ' together, so none of them acts on a hidden cursor.
        vis = IIf(isChecked, SeriesDisplayEnum.Show, SeriesDisplayEnum.Hide)
        cLineChart_VLine.Display = vis
        cmdAddBoth.Enabled = isChecked
        cmdAddLabels.Enabled = isChecked
        cmdAddTables.Enabled = isChecked
        cmdLeft.Enabled = isChecked
        cmdRight.Enabled = isChecked
        cmdFindPeak.Enabled = isChecked
    End Sub

    Private Sub FormVCFFT_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The two keys come from MoveCursorLeftKey and MoveCursortRightKey, so this handler only
        ' reacts to whatever keys those hold.
        Dim keyCodeLeft As Keys = MoveCursorLeftKey
        Dim keyCodeRight As Keys = MoveCursortRightKey
        If (e.KeyCode = keyCodeRight) Or (e.KeyCode = keyCodeLeft) Then
            ' Handled is set only for the two cursor keys, and any other key is left to normal
            ' handling.
            e.Handled = True
            If e.KeyCode = keyCodeRight Then
                MoveCursor("right")
            ElseIf e.KeyCode = keyCodeLeft Then
                MoveCursor("left")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Wraps atd in SavePowerData and passes it to SaveTest. It returns True on every path that
    ''' does not throw.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function


    ' force the screen to autscale when the form is maximized from normal...I tried using
    ' Me.Update(), Me.Refresh(), and Me.Maximized, but none of them forced the chart to re-autoScale its axes
    Private Sub FormVCFFT_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Resize also fires while the user drags the border, so work is done only when the window
        ' state changes.
        If Me.WindowState <> LastWindowState Then
            ' go from normal to max
            If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized AndAlso _
            LastWindowState = System.Windows.Forms.FormWindowState.Normal Then
                If Not chart Is Nothing Then
                    ' The units in use at the moment of maximizing are saved so they can be put
                    ' back when the form returns to normal.
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If

            End If
            'go from max to normal
            If Me.WindowState = System.Windows.Forms.FormWindowState.Normal AndAlso _
              LastWindowState = System.Windows.Forms.FormWindowState.Maximized Then
                If Not chart Is Nothing Then

                    ' The saved units are put back before auto scaling is turned on again below,
                    ' so the axes restart from the values they had before maximizing.
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                    chart.ChartArea.AxisX.AutoMajor = True
                    chart.ChartArea.AxisX.AutoMinor = True
                    chart.ChartArea.AxisX.AutoOrigin = True
                    chart.ChartArea.AxisY.AutoMajor = True
                    chart.ChartArea.AxisY.AutoMinor = True
                    chart.ChartArea.AxisY.AutoOrigin = True
                    chart.ChartArea.AxisY2.AutoMajor = True
                    chart.ChartArea.AxisY2.AutoMinor = True
                    chart.ChartArea.AxisY2.AutoOrigin = True

                    ' Update and Refresh repaint the form after the axis settings change.
                    Me.Update()
                    Me.Refresh()
                End If
            End If

            ' The new state is kept for the next comparison. A change through Minimized updates it
            ' but matches neither branch, so maximized, then minimized, then normal does not
            ' restore the axes.
            LastWindowState = Me.WindowState
        End If
    End Sub


End Class
