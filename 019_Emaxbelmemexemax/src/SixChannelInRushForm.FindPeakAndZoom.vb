' Provides the RMS and raw-waveform chart controls of the six-channel inrush form: finding a peak
' near the vertical cursor, zooming, showing or hiding channel series, and registering the chart
' in the graph description table. Handlers read a combo box or checkbox, resolve the data series
' from the control's Tag string through _rmsHelper, and pass the chart work to _charting. Zoom
' changes run only after isFormInitialize is set, so selection events raised while the form loads
' do nothing. Peak finding moves the cursor first and then refreshes the cursor readout.
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.Win.C1Chart.Axis
Imports Emax.belmemex.emax.ChannelNumber
Imports Emax.belmemex.emax.MinMax
Imports Emax.belmemex.emax.RmsHelper
Imports ZenroLin.Simplified
Imports belmemexSqlExtensions = ZenroLin.SqlExtensions

Partial Public Class SixChannelInRushForm
    Inherits ClsFormControlUtil
    Implements IFormStackable
    Implements ISaveTestData

    Private Sub Button3_Click(sender As Object, e As EventArgs)
        RefreshRMSGridSpectrumPeakData()
    End Sub

    Private Sub cmdFindPeak_Click(sender As Object, e As EventArgs) Handles cmdFindPeak.Click
        Try
            ' The selected tolerance index is offset by two before being passed as the third
            ' argument of GetPeakAtX: index 0 gives 2 and index 3 gives 5. With no selection, -1
            ' gives 1.
            Dim numHarmonics As Integer = cboTolerance.SelectedIndex + 2
            ' The series comes from the Tag of the selected channel item, and the search starts at
            ' the cursor's current X position.
            Dim y As Double = _charting.GetPeakAtX(_rmsHelper.GetDataSeriesByTag(CType(comboBoxSelectedChannel.SelectedItem.tag, String)), _verticalCursorRMS.X(0), numHarmonics)
            _charting.MoveVerticle(_verticalCursorRMS, y)
            ' Runs after the move so the readout shows values at the found peak rather than the
            ' old position.
            UpdateRMSCursorPointData()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub cboScaleRMS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScaleRMS.SelectedIndexChanged
        If isFormInitialize Then
            Me.Cursor = Cursors.WaitCursor
            ' Stored in the test spec, so the chosen scale is kept with the test data. Index 0
            ' hides the scroll bar and any other index shows it.
            atd.inrush.Spec.ScaleIndex = CType(sender.SelectedIndex, Short)
            If atd.inrush.Spec.ScaleIndex = 0 Then
                scrollBarRMS.Visible = False
            Else
                scrollBarRMS.Visible = True
            End If
            ' Zooms around the RMS cursor's current X so the cursor stays in view.
            ChangeZoomLevel(atd.inrush.Spec.ScaleIndex, chartRMS, scrollBarRMS, CType(_verticalCursorRMS.X(0), Double))
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub ChangeZoomLevel(zoomLevel As Integer, ByRef chartToZoom As C1.Win.C1Chart.C1Chart, ByRef scrollBar As HScrollBar, verticalCursorXValue As Double)
        If isFormInitialize Then
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim prevMax As Double = chartToZoom.ChartArea.AxisX.Max
                Dim prevMin As Double = chartToZoom.ChartArea.AxisX.Min
                ' The zoom applies to the X axis of the primary channel group and may adjust the
                ' scroll bar.
                _charting.ChartZoom(chartToZoom.ChartArea.AxisX, chartToZoom.ChartGroups(atd.inrush.Spec.chGroup_Prm), zoomLevel, scrollBar)
                Dim chGroup As Byte = atd.inrush.Spec.chGroup_Prm
                ' Centering runs after the zoom because it depends on the new axis span.
                _charting.CenterAxisOnPoint(chartToZoom, verticalCursorXValue, chGroup, 0)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                InformUser.Exception(Global.belmemex.util.MultiLang.Translate("An error occurred while attempting to change the zoom level."), Nothing, "Error")
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub cboxCurrent_CheckedChanged(sender As Object, e As EventArgs) Handles cbVoltage3.CheckedChanged, cbCurrent3.CheckedChanged, cbVoltage2.CheckedChanged, cbCurrent2.CheckedChanged, cbVoltage1.CheckedChanged, cbCurrent1.CheckedChanged
        ' Both the shared display helper and ToggleChannel run for the same checkbox, so the RMS
        ' chart and the helper's series stay in step.
        ToggleChannelDisplayRMS(sender.Checked, CType(sender.tag, String), 0, chartRMS)
        ToggleChannel(CType(sender, CheckBox))
    End Sub

    Private Sub ToggleChannel(sender As CheckBox)
        Try
            ' A checkbox with no Tag, or a Tag with no matching series, leaves the chart
            ' unchanged.
            If sender.Tag IsNot Nothing Then
                Dim series As C1.Win.C1Chart.ChartDataSeries = Nothing
                series = _rmsHelper.GetDataSeriesByTag(CType(sender.Tag, String))
                If series IsNot Nothing Then
                    If sender.Checked Then
                        series.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                    Else
                        series.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnRawChannelCurrentToggle_Click(sender As Object, e As EventArgs) Handles cboxRawVoltage3.CheckedChanged, cboxRawCurrent3.CheckedChanged, cboxRawVoltage2.CheckedChanged, cboxRawCurrent2.CheckedChanged, cboxRawVoltage1.CheckedChanged, cboxRawCurrent1.CheckedChanged, cbRawVoltage1.CheckedChanged, cbRawCurrent1.CheckedChanged, cbRawVoltage1to2.CheckedChanged, cbRawVoltage2to3.CheckedChanged, cbRawVoltage2.CheckedChanged, cbRawCurrent2.CheckedChanged, cbRawVoltage3to1.CheckedChanged, cbRawVoltage3.CheckedChanged, cbRawCurrent3.CheckedChanged
        ' Raw voltage, current and line-to-line checkboxes all share this handler. It reads
        ' Checked and Tag through late binding on the waveform chart.
        ToggleChannelDisplayVC(sender.checked, CStr(sender.tag), 0, chart)
    End Sub

    Private Sub AddGraphInfo()
        Try
            Dim DTGrafInfo As DataTable = atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
            Dim dr As DataRow

            Dim ds As DataSet = _report.getReportLabelDef

            ' Adds one row per call to the GraphInfo table of the chart XML dataset. The scale
            ' label is read from the first row of DataAnalysis_Report, so an empty table raises an
            ' error that is caught and shown.
            dr = DTGrafInfo.NewRow()
            dr.Item("ShowGraph") = "True"
            dr.Item("Name") = "InRush/Startup"
            dr.Item("Type") = "XYPlot"
            dr.Item("Displayed_Data") = ""
            dr.Item("Scale_Display_Name") = ds.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            dr.Item("Scale") = ""
            DTGrafInfo.Rows.Add(dr)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

End Class
