' Event handlers and setup helpers for a six-channel inrush form move an RMS chart cursor, zoom
' that chart, switch channels on and off, and fill the report tables in the spec's chart dataset.
' Cursor and zoom work goes through the _charting helper. Series are looked up by tag through
' _rmsHelper. The report builders add rows to the GraphInfo and ReportInfo tables of
' atd.inrush.Spec.dsChartXML, using label text read from _report.getReportLabelDef. Most methods
' send exceptions to Debug.DisplayError, but the nameplate setup passes them on to its caller.
Imports C1.Win.C1Chart
Imports System.Windows.Forms.DataVisualization.Charting
Imports belmemex.util
Imports Emax.belmemex.emax.inrush
Imports Emax.belmemex.emax.HelperClasses
Partial Public Class FormInRushSixChannel
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region "Events"
    Private Sub cmdFindPeak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        Try
            ' Tolerance is the selected index plus 2, so index 0 gives 2 and index 3 gives 5. With
            ' nothing selected, SelectedIndex is -1 and the tolerance becomes 1.
            Dim tolerance = CInt(cboTolerance.SelectedIndex) + 2
            ' The peak is searched in the series whose tag matches the selected channel item,
            ' starting from the cursor's first X value. If no channel is selected, SelectedItem is
            ' Nothing and the late-bound .tag call throws, which the Catch below handles.
            Dim peakPosition = _charting.GetPeakAtX(_rmsHelper.GetDataSeriesByTag(comboBoxSelectedChannel.SelectedItem.tag.ToString()), _verticalCursorRMS.X(0), tolerance)
            _charting.MoveVerticle(_verticalCursorRMS, peakPosition)
            ' Refreshes the cursor readout so it matches the new cursor position.
            UpdateRMSCursorPointData()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub cboScaleRMS_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScaleRMS.SelectedIndexChanged
        ' Runs only while isFormInitialize is True, so index changes raised when it is False do
        ' nothing.
        If isFormInitialize Then
            Me.Cursor = Cursors.WaitCursor
            ' The chosen scale is stored on the spec as well as applied to the chart.
            atd.inrush.Spec.ScaleIndex = CShort(sender.SelectedIndex)
            ' Scale index 0 hides the scroll bar, and every other index shows it before the zoom
            ' is applied.
            If (atd.inrush.Spec.ScaleIndex = 0) Then
                scrollBarRMS.Visible = False
            Else
                scrollBarRMS.Visible = True
            End If
            ChangeZoomLevel(atd.inrush.Spec.ScaleIndex, chartRMS, scrollBarRMS, _verticalCursorRMS.X(0))
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Zooms the X axis of the given chart through _charting.ChartZoom, using the spec's primary
    ''' chart group. It then recentres that axis on the cursor X so the cursor stays in the new
    ''' visible range.
    ''' </summary>
    Private Sub ChangeZoomLevel(ByVal zoomLevel As Integer, ByRef chartToZoom As C1Chart, ByRef scrollBar As HScrollBar, ByVal verticalCursorXValue As Double)
        If isFormInitialize Then
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim from = chartToZoom.ChartArea.AxisX.Max
                Dim [to] = chartToZoom.ChartArea.AxisX.Min
                _charting.ChartZoom(chartToZoom.ChartArea.AxisX, chartToZoom.ChartGroups(atd.inrush.Spec.chGroup_Prm), zoomLevel, scrollBar)
                Dim chGroup = atd.inrush.Spec.chGroup_Prm
                ' Centring must follow the zoom, because the zoom changes the visible range that
                ' the cursor has to be centred in.
                _charting.CenterAxisOnPoint(chartToZoom, verticalCursorXValue, chGroup, 0)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                InformUser.Exception(MultiLang.Translate("An error occurred while attempting to change the zoom level."), Nothing, "Error")
            Finally
                ' The Finally block restores the normal cursor even when the zoom fails.
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all the RMS channel checkboxes. It updates the RMS chart display and then
    ''' sets the matching series' Display to Show or Hide.
    ''' </summary>
    Private Sub cboxCurrent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbCurrent1.CheckedChanged, cbVoltage1.CheckedChanged, cbCurrent2.CheckedChanged, cboxCurrent1.CheckedChanged, cboxCurrent2.CheckedChanged, cboxCurrent3.CheckedChanged, cboxVoltage1.CheckedChanged, cboxVoltage2.CheckedChanged, cboxVoltage3.CheckedChanged, cbVoltage2.CheckedChanged, cbCurrent3.CheckedChanged, cbVoltage3.CheckedChanged
        ToggleChannelDisplayRMS(CBool(sender.checked), CStr(sender.tag), 0, chartRMS)
        ToggleChannel(sender)
    End Sub

    ''' <summary>
    ''' A checkbox with no Tag, or a Tag that matches no series, changes nothing.
    ''' </summary>
    Private Sub ToggleChannel(ByVal sender As CheckBox)
        Try
            If sender.Tag IsNot Nothing Then
                Dim series As ChartDataSeries = Nothing
                series = _rmsHelper.GetDataSeriesByTag(CStr(sender.Tag))
                If series IsNot Nothing Then
                    If sender.Checked Then
                        series.Display = SeriesDisplayEnum.Show
                    Else
                        series.Display = SeriesDisplayEnum.Hide
                    End If
                End If

            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub btnRawChannelCurrentToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxRawCurrent1.CheckedChanged, cboxRawCurrent2.CheckedChanged, cboxRawCurrent3.CheckedChanged, cboxRawVoltage1.CheckedChanged, cboxRawVoltage2.CheckedChanged, cboxRawVoltage3.CheckedChanged, cbRawCurrent1.CheckedChanged, cbRawCurrent2.CheckedChanged, cbRawCurrent3.CheckedChanged, cbRawVoltage1.CheckedChanged, cbRawVoltage1to2.CheckedChanged, cbRawVoltage2.CheckedChanged, cbRawVoltage2to3.CheckedChanged, cbRawVoltage3.CheckedChanged, cbRawVoltage3to1.CheckedChanged
        ' Raw-waveform checkboxes, including the line-to-line voltage ones, act on the raw chart
        ' rather than chartRMS.
        ToggleChannelDisplayVC(CBool(sender.checked), CStr(sender.tag), 0, chart)
    End Sub

    ''' <summary>
    ''' Adds one GraphInfo row whose scale display name comes from the first row of the
    ''' DataAnalysis_Report label table. A missing table or column is only logged, and no row is
    ''' added.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim dtbl As DataTable = atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
            Dim drow As DataRow
            Dim reportInfo As DataSet = _report.getReportLabelDef
            drow = dtbl.NewRow
            drow.Item("ShowGraph") = "True"
            drow.Item("Name") = "InRush/Startup"
            drow.Item("Type") = "XYPlot"
            drow.Item("Displayed_Data") = ""
            drow.Item("Scale_Display_Name") = reportInfo.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            drow.Item("Scale") = ""
            dtbl.Rows.Add(drow)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds seven ReportInfo rows, each holding a name, a translated label from DataAnalysis_Header
    ''' and a value. If an error occurs partway through, the rows already added stay in the table.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dtbl As DataTable = atd.inrush.Spec.dsChartXML.Tables("ReportInfo")
            Dim drow As DataRow
            Dim reportInfo As DataSet = _report.getReportLabelDef
            drow = dtbl.NewRow
            drow.Item("Name") = "Title"
            drow.Item("Display_Name") = reportInfo.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            ' The title value joins the short title, asset name and test date. For example, short
            ' title "S", asset "M1" and date text "D" give "S (M1 - D)".
            Dim shortReportTitle As String = ReportTitle.Generate(assemblyLocation, CInt(atd.inrush.Spec.FormID(atd.com.m_TestTypeId)), "ShortTitle")
            drow.Item("Value") = shortReportTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dtbl.Rows.Add(drow)
            drow = dtbl.NewRow
            drow.Item("Name") = "TestName"
            drow.Item("Display_Name") = reportInfo.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            drow.Item("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.inrush.Spec.FormID(atd.com.m_TestTypeId)), "FullTitle")
            dtbl.Rows.Add(drow)
            drow = dtbl.NewRow
            drow.Item("Name") = "Reporter"
            drow.Item("Display_Name") = reportInfo.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            drow.Item("Value") = atd.com.m_AgentName
            dtbl.Rows.Add(drow)
            drow = dtbl.NewRow
            drow.Item("Name") = "CreatedDate"
            drow.Item("Display_Name") = reportInfo.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' CreatedDate is the local time when the report rows are built, formatted as
            ' month/day/year, so it differs from the stored test date.
            drow.Item("Value") = Format(Now, "MM/dd/yyyy")
            dtbl.Rows.Add(drow)
            drow = dtbl.NewRow
            drow.Item("Name") = "TestDate"
            drow.Item("Display_Name") = reportInfo.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            drow.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            dtbl.Rows.Add(drow)
            drow = dtbl.NewRow
            drow.Item("Name") = "AssetName"
            drow.Item("Display_Name") = reportInfo.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            drow.Item("Value") = atd.com.m_AssetName
            dtbl.Rows.Add(drow)
            drow = dtbl.NewRow
            drow.Item("Name") = "AssetLocation"
            drow.Item("Display_Name") = reportInfo.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            drow.Item("Value") = atd.com.m_AssetLocation
            dtbl.Rows.Add(drow)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub AddChartInfo()
        Try
            ' The text of the probe setting labels is passed into the chart info rows.
            _charting.AddChartInfo(atd.inrush.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''gets the nameplate data and loads it into the nameplate panel
    Private Sub InitializeNamePlateData()
        Try

            ' Builds the nameplate panel from the asset summary held in atd.com.
            Dim pnl = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, Nothing)
            ' Expects the panel's first child control to be the spread grid. DirectCast throws if
            ' it is not.
            gridNamePlate = DirectCast(pnl.Controls(0), FarPoint.Win.Spread.FpSpread)

            pnlNameplate.Controls.Add(pnl)
            pnl.Dock = DockStyle.Fill
        Catch ex As Exception
            ' Passes the error on to the caller instead of logging it as the other helpers do.
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The left and right buttons each move the RMS cursor one step in their direction through
    ''' MoveRMSCursor.
    ''' </summary>
    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveRMSCursor(MoveDirection.Left)
    End Sub
    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveRMSCursor(MoveDirection.Right)
    End Sub
#End Region

End Class
