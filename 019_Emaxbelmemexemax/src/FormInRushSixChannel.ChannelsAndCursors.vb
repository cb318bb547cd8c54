' Holds the nameplate setup, channel visibility toggles, cursor handling, start/end duration
' logic, tab switching and redraw code for the six-channel inrush form. Mouse events on the RMS
' chart move `_verticalCursorRMS` and then fill column 3 of the spectrum grid.
' `SetStartUpDuration` turns the same cursor into start/end times in the duration grid and saves
' them. `ReDrawTimeDomainGraph` rebuilds both charts, then takes the two cursor fields again from
' `_timeDomainHelper` and `_rmsHelper`. The cursor and grid methods read those fields.
' `_selectedXPoint` is shared state: each cursor method overwrites it before indexing series data
' with it.
Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports System.Drawing
Imports ZenroLin
Imports belmemex.util
Imports Util.Chart.Files

Partial Public Class FormInRushSixChannel
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region " Controls "

#End Region

#Region " Methods "

    Private Sub InitializeNameplate()

        Try
            ' `DirectCast` requires the panel's first child control to be an `FpSpread`. Any other
            ' control raises `InvalidCastException`, which lands in the `Catch` and leaves
            ' `pnlNameplate` unchanged.
            Dim nameplatePanel As Panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary)
            MultiLang.TranslateSpreadSheet(DirectCast(nameplatePanel.Controls(0), FarPoint.Win.Spread.FpSpread))

            pnlNameplate.Controls.Add(nameplatePanel)
            ' The outer panel is sized to the nameplate plus a 5-pixel margin before the inner
            ' panel is docked to fill it.
            pnlNameplate.Height = nameplatePanel.Height + 5
            pnlNameplate.BackColor = Color.White  'first set background color to white then dock
            nameplatePanel.Dock = DockStyle.Fill
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the new display state: True when shown, False when hidden. If `isFormInitialize` is
    ''' False or an exception occurs, no `Return` runs and the function yields the Boolean default,
    ''' False.
    ''' </summary>
    Private Function ToggleChannelDisplayRMS(isEnabled As Boolean, channelTagValue As String, chartGroup As Integer, ByRef chart As C1Chart) As Boolean
        Try
            If isFormInitialize Then
                ' There is no `Nothing` check here. If the lookup yields `Nothing`, setting
                ' `Display` throws, and the `Catch` reports it to the user.
                Dim series As ChartDataSeries = _rmsHelper.GetDataSeriesByTag(channelTagValue)
                If isEnabled Then
                    series.Display = SeriesDisplayEnum.Show
                    Return True
                Else
                    series.Display = SeriesDisplayEnum.Hide
                    Return False
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            InformUser.Exception(MultiLang.Translate("An error occurred while attempting to toggle on/off that channel's data"), , "Error")
        End Try
    End Function

    Private Function ToggleChannelDisplayVC(isEnabled As Boolean, channelTagValue As String, chartGroup As Integer, ByRef chart As C1Chart) As Boolean
        Try
            If isFormInitialize Then
                Dim series As ChartDataSeries = _timeDomainHelper.GetDataSeriesByTag(channelTagValue)
                ' When no time-domain series matches the tag, nothing changes and the function
                ' falls through to return False.
                If series IsNot Nothing Then
                    If isEnabled Then
                        series.Display = SeriesDisplayEnum.Show
                        Return True
                    Else
                        series.Display = SeriesDisplayEnum.Hide
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            InformUser.Exception(MultiLang.Translate("An error occurred while attempting to toggle on/off that channel's data"), , "Error")
        End Try
    End Function

    Private Sub RefreshRMSGridSpectrumPeakData()
        Try
            Dim gridSheet As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet
            With atd.inrush
                ' The label is built from `Channel + 1`, so a zero-based `Channel` of 0 looks up
                ' the series labelled "ABSOLUTE_PEAKS-current-peak-1". Row 1 shows the X (time) of
                ' that series' first point.
                Dim retrievedVal = (New ChartSeriesRetriever).GetSeriesWithLabel(_rmsHelper.PrimaryGroupSeriesCollection, $"ABSOLUTE_PEAKS-current-peak-{atd.inrush.Channel + 1}")
                gridSheet.Cells(1, 2).Text = Format(retrievedVal.X(0), "F2") & " " & MultiLang.Translate("s")

                ' Rows 2–4 take peaks 1, 3 and 5; rows 5–7 take peaks 0, 2 and 4.
                ' `RefreshTimeDomainChannelAmplitudes` uses the same row order, and
                ' `UpdateRMSCursorPointData` fills column 3 in the matching order (channels 1, 3,
                ' 5, then 2, 4, 6). Keep all three in step.
                gridSheet.Cells(2, 2).Text = Format(.AdjustedChannelPeaks(1).Value, "F2") 'Channel 1 
                gridSheet.Cells(3, 2).Text = Format(.AdjustedChannelPeaks(3).Value, "F2")
                gridSheet.Cells(4, 2).Text = Format(.AdjustedChannelPeaks(5).Value, "F2") 'Channel 3
                gridSheet.Cells(5, 2).Text = Format(.AdjustedChannelPeaks(0).Value, "F2")
                gridSheet.Cells(6, 2).Text = Format(.AdjustedChannelPeaks(2).Value, "F2")
                gridSheet.Cells(7, 2).Text = Format(.AdjustedChannelPeaks(4).Value, "F2")

            End With

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' During a left-button drag without Ctrl, the cursor follows the mouse. Drag-drop starts when
    ''' Ctrl is held or the pointer is in the plot area. Both can happen in one event: a plain drag
    ''' inside the plot area moves the cursor and also starts drag-drop.
    ''' </summary>
    Private Sub chartRMS_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chartRMS.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' This is an exact comparison, so Ctrl+Shift does not count as Ctrl and the cursor
            ' still moves.
            If Control.ModifierKeys <> Keys.Control Then
                chkVerticle.Checked = True
                _charting.MoveMarker(chartRMS, e.X, e.Y, 0, _verticalCursorRMS)
                UpdateRMSCursorPointData()
            End If

            If (Control.ModifierKeys = Keys.Control) Or chartRMS.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chartRMS, atd.inrush.Spec.FormID(atd.com.m_TestTypeId), atd.inrush.Spec.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click without Ctrl places the RMS cursor and refreshes column 3, even before any drag.
    ''' </summary>
    Private Sub chartRMS_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chartRMS.MouseDown
        If Control.ModifierKeys <> Keys.Control Then
            chkVerticle.Checked = True
            _charting.MoveMarker(chartRMS, e.X, e.Y, 0, _verticalCursorRMS)
            UpdateRMSCursorPointData()
        End If
    End Sub

    ''' <summary>
    ''' Maps `SelectedChannel` 0, 1 and 2 to the `Channel1`, `Channel3` and `Channel5` amplitude
    ''' series. Any other value leaves the Integer at its default of 0, which is returned as is.
    ''' </summary>
    Private Function GetCorrectCurrentSelectedChannel() As Integer
        Dim correctedChannelSelect As Integer
        Select Case atd.inrush.SelectedChannel
            Case 0
                correctedChannelSelect = SixChannelData.Channel1Amplitude
            Case 1
                correctedChannelSelect = SixChannelData.Channel3Amplitude
            Case 2
                correctedChannelSelect = SixChannelData.Channel5Amplitude
        End Select
        Return correctedChannelSelect
    End Function

    ''' <summary>
    ''' `isStart` True records the cursor as the start time and amplitude; False records it as the
    ''' end. The grid keeps end ≥ start by moving the other bound. Example: start 1.20 and end 3.50
    ''' gives a duration of 2.3. Setting the start to 4.00 then moves the end to 4.00, and the
    ''' duration becomes 0.
    ''' </summary>
    Private Sub SetStartUpDuration(isStart As Boolean)
        Try
            ' The index comes from the selected RMS series X array and is used against its Y array.
            _selectedXPoint = ChartDataPoints.FindPoint(_rmsHelper.GetDataSeries(GetCorrectCurrentSelectedChannel).X, _verticalCursorRMS.X(0), atd.com.m_Mode)
            Dim gridSheet As FarPoint.Win.Spread.SheetView = gridDuration.ActiveSheet
            If isStart Then
                atd.inrush.StartTime = _verticalCursorRMS.X(0)
                ' The "#.00" format drops a leading zero, so 0.5 is shown as ".50". Later
                ' comparisons parse this text, so they work on values rounded to two decimals.
                gridSheet.Cells(0, 1).Text = Format(atd.inrush.StartTime, "#.00")
                atd.inrush.StartAmp = _rmsHelper.GetDataSeries(GetCorrectCurrentSelectedChannel).Y(_selectedXPoint)
                gridSheet.Cells(1, 1).Text = Format(atd.inrush.StartAmp, "F2")
                ' An empty end cell is given the start value, so the duration starts at 0.
                If gridSheet.Cells(2, 1).Text = "" Then ' Since in-rush always starts with an xSTART=0, then that means nothing SET on the end yet.
                    gridSheet.Cells(2, 1).Text = gridSheet.Cells(0, 1).Text ' Means that xEND will become the xSTART in the grid
                Else
                    If MultiLang.ParseNumberToInvariantCulture(gridSheet.Cells(2, 1).Text) < MultiLang.ParseNumberToInvariantCulture(gridSheet.Cells(0, 1).Text) Then gridSheet.Cells(2, 1).Text = gridSheet.Cells(0, 1).Text
                End If
            Else
                gridSheet.Cells(2, 1).Text = Format(_verticalCursorRMS.X(0), "#.00")
                ' When the end is moved before the start, only the grid's start cell is changed.
                ' `atd.inrush.StartTime` and `StartAmp` keep their earlier values.
                If MultiLang.ParseNumberToInvariantCulture(gridSheet.Cells(2, 1).Text) < MultiLang.ParseNumberToInvariantCulture(gridSheet.Cells(0, 1).Text) Then gridSheet.Cells(0, 1).Text = gridSheet.Cells(2, 1).Text
            End If

            ' The duration is computed from the grid text, not from `atd` fields, so it reflects
            ' both the two-decimal rounding and any bound moved above.
            atd.inrush.Duration = CSng(MultiLang.ParseNumberToInvariantCulture(gridSheet.Cells(2, 1).Text) - MultiLang.ParseNumberToInvariantCulture(gridSheet.Cells(0, 1).Text))
            gridSheet.Cells(3, 1).Text = Format(atd.inrush.Duration, "0.##")

            ' The new start/duration are stored through `SaveInRushData`, and the form is then
            ' flagged as having unsaved data.
            Dim savedata As New SaveInRushData(atd)
            savedata.Update_InRush_StartUp_Duration()
            FormControlSharedMethods.setDataSaved(atd, False)

        Catch ex As Exception
            Debug.DisplayError(ex)
            MessageBox.Show(MultiLang.Translate("An error occurred: ") & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Sub

    Private Sub RefreshTimeDomainChannelAmplitudes()
        Try
            Dim gridSheet As FarPoint.Win.Spread.SheetView = spreadTimeDomain.Sheets(0)
            With atd.inrush

                gridSheet.Cells(1, 2).Text = Format(.AdjustedChannelPeaks(1).Value, "#.00") 'Channel 1 
                gridSheet.Cells(2, 2).Text = Format(.AdjustedChannelPeaks(3).Value, "#.00")
                gridSheet.Cells(3, 2).Text = Format(.AdjustedChannelPeaks(5).Value, "#.00") 'Channel 3
                gridSheet.Cells(4, 2).Text = Format(.AdjustedChannelPeaks(0).Value, "#.00")
                gridSheet.Cells(5, 2).Text = Format(.AdjustedChannelPeaks(2).Value, "#.00")
                gridSheet.Cells(6, 2).Text = Format(.AdjustedChannelPeaks(4).Value, "#.00")

                ' Rows 7–9 take peaks 6–8 in plain order, after the six interleaved channel rows.
                gridSheet.Cells(7, 2).Text = Format(.AdjustedChannelPeaks(6).Value, "#.00")
                gridSheet.Cells(8, 2).Text = Format(.AdjustedChannelPeaks(7).Value, "#.00")
                gridSheet.Cells(9, 2).Text = Format(.AdjustedChannelPeaks(8).Value, "#.00")

            End With

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    Private Sub UpdateTimeDomainCursorPointData()
        ' Here `_selectedXPoint` is searched in `m_xPointData` (time-domain data). The RMS methods
        ' search RMS series instead.
        _selectedXPoint = ChartDataPoints.FindPoint(atd.inrush.m_xPointData, _verticalCursor.X(0), atd.com.m_Mode)
        lblTime.Text = Format(_verticalCursor.X(0), "#.00") & MultiLang.Translate("s")
    End Sub

    Private Sub UpdateRMSCursorPointData()
        Try

            Dim gridSheet As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet
            ' This first search is only a fallback. If the secondary group's first series exists,
            ' the next search replaces the result; if that search throws, this value is kept.
            _selectedXPoint = ChartDataPoints.FindPoint(atd.inrush.m_xPointData, _verticalCursorRMS.X(0), atd.com.m_Mode)

            Try
                _selectedXPoint = ChartDataPoints.FindPoint(_rmsHelper.SecondaryGroupSeriesCollection(0).X, _verticalCursorRMS.X(0), atd.com.m_Mode)
            Catch ex As Exception
                'do nothing
            End Try

            gridSheet.Cells(1, 3).Text = Format(_verticalCursorRMS.X(0), "F2") & " " & MultiLang.Translate("s")
            ' Every RMS channel is indexed with the same `_selectedXPoint`, so all six series must
            ' share the X indexing of the series searched above. An index out of range for any of
            ' them ends in the outer `Catch`.
            gridSheet.Cells(2, 3).Text = Format(_rmsHelper.GetDataSeries(SixChannelData.Channel1Amplitude).Y(_selectedXPoint), "F2") 'Channel 1 
            gridSheet.Cells(3, 3).Text = Format(_rmsHelper.GetDataSeries(SixChannelData.Channel3Amplitude).Y(_selectedXPoint), "F2")
            gridSheet.Cells(4, 3).Text = Format(_rmsHelper.GetDataSeries(SixChannelData.Channel5Amplitude).Y(_selectedXPoint), "F2") 'Channel 3
            gridSheet.Cells(5, 3).Text = Format(_rmsHelper.GetDataSeries(SixChannelData.Channel2Amplitude).Y(_selectedXPoint), "F2")
            gridSheet.Cells(6, 3).Text = Format(_rmsHelper.GetDataSeries(SixChannelData.Channel4Amplitude).Y(_selectedXPoint), "F2")
            gridSheet.Cells(7, 3).Text = Format(_rmsHelper.GetDataSeries(SixChannelData.Channel6Amplitude).Y(_selectedXPoint), "F2")

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    Private Sub TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor
            ' `Tag` 0 marks the RMS tab. Switching to any other tab shows the time-domain chart
            ' and refreshes its amplitudes and time label.
            If TabControl.SelectedTab.Tag = 0 Then  'rms
                chartRMS.Visible = True
                chartLegendRMS.Visible = True
                chart.Visible = False
                ChartLegend.Visible = False
            Else
                chartRMS.Visible = False
                chartLegendRMS.Visible = False
                chart.Visible = True
                ChartLegend.Visible = True
                RefreshTimeDomainChannelAmplitudes()
                UpdateTimeDomainCursorPointData()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
            InformUser.Exception(ex.Message, , "Error")
        Finally
            ' The wait cursor is reset in `Finally`, so an exception cannot leave it showing.
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub TabControl_TabIndexChanged(sender As Object, e As EventArgs)
        ' Only the charts are switched here; unlike `SelectedIndexChanged`, the legends are not
        ' touched.
        If TabControl.SelectedTab.Tag = 0 Then  'rms
            chartRMS.Visible = True
            chart.Visible = False
        Else
            chartRMS.Visible = False
            chart.Visible = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ' When `CalcSpectrum` returns False, the charts are not redrawn.
            If Not inrushCalcs.CalcSpectrum(False, 1, False, Nothing, False) Then
                Return
            End If

            ' Non-numeric text makes `Integer.Parse` throw, which skips the redraw and only
            ' reaches `Debug.DisplayError`.
            Dim resolution = Integer.Parse(tboxResolution.Text)

            ReDrawTimeDomainGraph(resolution)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    Private Sub ReDrawTimeDomainGraph(Optional resolution As Integer = 1)
        Try
            ' The resolution is stored on `chartRMS.Tag` before `SixChannelInRush` is called with
            ' that chart.
            chartRMS.Tag = resolution
            If Not _inrushGraphs.SixChannelInRush(chart,
                                                  ChartLegend,
                                                  chartRMS,
                                                  chartLegendRMS,
                                                  atd) Then
                InformUser.ProgramError("Failed to redo with the different resolution", "FAILED")
            End If


            ' Both cursor fields are taken from the helpers again after the redraw, and made
            ' visible. The cursor and duration methods read these fields. This runs even if the
            ' redraw reported failure.
            _verticalCursor = _timeDomainHelper.GetVerticalCursor()
            _verticalCursor.Display = SeriesDisplayEnum.Show


            _verticalCursorRMS = _rmsHelper.GetVerticalCursor()
            _verticalCursorRMS.Display = SeriesDisplayEnum.Show

            RefreshRMSGridSpectrumPeakData()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs from both the button and a change of save length, but only once `isFormInitialize` is
    ''' set. The box starts at the time-domain cursor's X, and its length is read late-bound from
    ''' the selected item's `tag`.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click, cboSaveLength.SelectedIndexChanged
        Try
            If isFormInitialize Then

                Dim start As Single = _verticalCursor.X(0)
                Dim duration As Single = cboSaveLength.SelectedItem.tag

                DrawSaveBoxOnChart(start, duration)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

#End Region

End Class
