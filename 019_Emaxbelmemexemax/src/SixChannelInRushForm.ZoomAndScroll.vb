' Drives the display controls of the raw and RMS inrush charts: showing or hiding point markers on
' the primary and secondary channel groups, setting the raw chart's zoom level from the scale
' combo box, and scrolling either chart with its horizontal scroll bar. The zoom and scroll
' handlers act only once isFormInitialize is set, so events raised while the form is loading are
' ignored.
Imports System.Math

Imports C1.Win.C1Chart
Imports Emax.belmemex.util
Imports Newtonsoft.Json
Imports ZenroLin.Simplified
Imports ZenroLin.Simplified.belmemex
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class SixChannelInRushForm
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable
    Implements ISaveTestData

    Private Sub ShowMarkersMenu_Click(sender As Object, e As EventArgs)
        changeMenuButtonCheck(_showMarkersMenu)
        ' The menu's new checked state is applied to both the primary and the secondary channel
        ' groups before the chart is redrawn.
        _charting.SetMarkerUse(chart, atd.inrush.Spec.chGroup_Prm, 0, 3, _showMarkersMenu.Checked)
        _charting.SetMarkerUse(chart, atd.inrush.Spec.chGroup_Sec, 0, 3, _showMarkersMenu.Checked)

        chart.Refresh()
    End Sub

    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged
        If Me.isFormInitialize Then
            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            Me.atd.inrush.Spec.ScaleIndexRaw = sender.SelectedIndex

            ' Scale index 0 hides and disables the raw scroll bar, and any other index shows it.
            If atd.inrush.Spec.ScaleIndexRaw <> 0 Then
                Me.scrollBarRaw.Enabled = True
                Me.scrollBarRaw.Visible = True
            Else
                Me.scrollBarRaw.Enabled = False
                Me.scrollBarRaw.Visible = False
            End If

            Dim tag As Integer = 1
            If atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.ROffline Then
                tag = sender.SelectedItem.tag
            End If

            ChangeZoomLevel(atd.inrush.Spec.ScaleIndexRaw, Me.chart, Me.scrollBarRaw, _verticalCursor.X(0))

            Me.Cursor = Windows.Forms.Cursors.Default
        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles scrollBarRaw.ValueChanged
        ScrollBarValueChanged(Me.chart, Me.scrollBarRaw)
    End Sub

    Private Sub ScrollHChartRMS_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles scrollBarRMS.ValueChanged
        ScrollBarValueChanged(Me.chartRMS, Me.scrollBarRMS)
    End Sub

    Private Sub ScrollBarValueChanged(ByRef chart As C1.Win.C1Chart.C1Chart, ByRef scrollBar As HScrollBar)
        If Me.isFormInitialize Then
            ' Both charts scroll through the chart group at the primary channel group's index, so
            ' scrollBarRMS also moves chartRMS through that same group.
            _charting.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)), scrollBar)
        End If
    End Sub
End Class
