' Manages the cursor and alarm-grid side of the demodulated spectrum form. When the speed mode
' switches between Hz and RPM, RangeSwap_AdjustForSpeedMode rescales the X axis and the alarm
' grid, then SetAlarmGrid reloads the bands and peaks. The check boxes show or hide the vertical
' and horizontal marker series and turn their buttons on or off. MoveCursor and the snap button
' move a marker, then UpdateCursorGrid fills GridCursor and UpdateGridAlarms bolds the bands that
' contain the vertical cursor. changeBandAlarmBGColor rebuilds the BandAlarms table in LCOrderSeq
' order and highlights the selected column. All of these share _speedmultiplier, the marker series
' and atd.demod.
Imports System.Math
Imports System.Resources
Imports belmemex
Imports belmemex.util
Imports Emax.belmemex.emax.calculations

Partial Public Class FormDemodSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

#Region " Windows Form Designer generated code "

#End Region

#Region "chart manipulations"
    ''' <summary>
    ''' Acts only when RangeSwapCheckSpeedMode returns True. It resets the X axis to run from 0 to
    ''' the spectrum's MaxX and sets _speedmultiplier to 1 in Hz mode or 60 in RPM mode, the factor
    ''' used below to convert the stored band values.
    ''' </summary>
    Private Sub RangeSwap_AdjustForSpeedMode()
        Try
            If _demodCalculations.RangeSwapCheckSpeedMode(_chartLineChart_Spectrum, _chartLineChart_VLine) = True Then
                chart.ChartArea.AxisX.Min = 0
                chart.ChartArea.AxisX.Max = _chartLineChart_Spectrum.MaxX
                ' X(1) is the right end of the horizontal cursor, so after the axis changes the
                ' cursor still spans the whole new range.
                _chartLineChart_HLine.X(1) = _chartLineChart_Spectrum.MaxX
                If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                    chart.ChartArea.AxisX.Text = MultiLang.Translate("Frequency (Hz)")
                    _speedmultiplier = 1
                Else
                    chart.ChartArea.AxisX.Text = MultiLang.Translate("Speed (RPM)")
                    _speedmultiplier = 60
                End If
                ' Zoom is applied again at the scale chosen in CboScale before the view is centred
                ' on the vertical cursor, so the centring uses the new axis width. The scrollbar
                ' is then matched to the resulting view.
                _chartingObj.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), CboScale.SelectedIndex)

                _chartingObj.CenterAxisOnPoint(chart, _chartLineChart_VLine.X(0), atd.demod.Spec.chGroup_Prm, 0)
                _chartingObj.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), ScrollHChart) ' 4/2015

                ' MECH-272 Before this was set to false for width, we now want to adjust whether it shows two decimal places depending on the lower end digit
                _chartingObj.SetAxisAnnoFormat(chart.ChartArea.AxisY)

                With GridAlarms.ActiveSheet
                    Dim i As Short
                    Dim alist As String()
                    For i = 1 To .Columns.Count - 1
                        ' Each column's Tag holds a string array whose entries 0, 1 and 2 are
                        ' written to rows 1, 2 and 6. Scaling from the tag instead of the cell
                        ' text keeps repeated swaps from compounding: a tag of 12.5 shows 750 in
                        ' RPM mode and 12.5 again in Hz mode. Val yields 0 for non-numeric text.
                        alist = .Columns(i).Tag
                        .Cells(1, i).Text = Format(Val(alist(0)) * _speedmultiplier, "0.###")
                        .Cells(2, i).Text = Format(Val(alist(1)) * _speedmultiplier, "0.###")
                        .Cells(6, i).Text = Format(Val(alist(2)) * _speedmultiplier, "0.###")
                    Next
                    ' Reloads band alarms and peaks after the cells are rewritten in the new unit.
                    SetAlarmGrid()
                End With
            End If

        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region
#Region " form manipulation"
    ''' <summary>
    ''' Reloads band alarm labels and peaks into the chart and grid. Errors are displayed and then
    ''' rethrown, so a caller such as RangeSwap_AdjustForSpeedMode displays them a second time.
    ''' </summary>
    Private Sub SetAlarmGrid()

        Try
            _demodCalculations.LoadBandAlarms(chart, GridAlarms)

            _demodCharts.LoadPeaks(atd, chart, GridAlarms)

            ' Column 0 holds names, so with defaultBandAlarmCount 4, five columns or fewer means
            ' no user-added band exists. This method only disables the delete button and never
            ' enables it.
            If GridAlarms.ActiveSheet.ColumnCount <= atd.demod.defaultBandAlarmCount + 1 Then
                cmdDeleteBand.Enabled = False
            End If
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub
        ''' <summary>
        ''' Shows or hides the vertical marker series. The step, snap and tolerance controls are
        ''' enabled only while it is shown.
        ''' </summary>
        Private Sub SetVerticalCursor()

        Dim enable_cursor_controls As Boolean
        enable_cursor_controls = True
        If chkVertical.Checked = True Then
            _chartLineChart_VLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Showing
        Else
            _chartLineChart_VLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hiding
            enable_cursor_controls = False
        End If
        cmdRight.Enabled = enable_cursor_controls
        cmdLeft.Enabled = enable_cursor_controls
        cmdSnaper.Enabled = enable_cursor_controls
        cboTol.Enabled = enable_cursor_controls

    End Sub

    ''' <summary>
    ''' Shows or hides the horizontal marker series. The up, down and step-size controls are enabled
    ''' only while it is shown.
    ''' </summary>
    Private Sub SetHorizontalCursor()

        Dim enable_cursor_controls As Boolean
        enable_cursor_controls = True
        If chkHorizontal.Checked = True Then
            _chartLineChart_HLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Showing
        Else
            _chartLineChart_HLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hiding
            enable_cursor_controls = False
        End If
        cmdUp.Enabled = enable_cursor_controls
        cmdDown.Enabled = enable_cursor_controls
        cboYmove.Enabled = enable_cursor_controls

    End Sub

    ''' <summary>
    ''' "up" and "down" shift the horizontal marker on Y by the cboYmove amount, parsed as an
    ''' invariant-culture number. "left" and "right" shift the vertical marker by -1 or 1 on X. Any
    ''' other string, such as the "" sent by the snap button, moves nothing but still refreshes both
    ''' grids.
    ''' </summary>
    Private Sub MoveCursor(ByVal Direction As String)
        Try
            Select Case Direction
                Case "up"
                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_HLine, atd.demod.Spec.chGroup_Prm, "Y", MultiLang.ParseNumberToInvariantCulture(cboYmove.Text))
                Case "down"
                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_HLine, atd.demod.Spec.chGroup_Prm, "Y", (-1) * MultiLang.ParseNumberToInvariantCulture(cboYmove.Text))
                Case "left"
                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_VLine, atd.demod.Spec.chGroup_Prm, "X", -1)
                Case "right"
                    _chartingObj.MoveMarkerBy(chart, _chartLineChart_VLine, atd.demod.Spec.chGroup_Prm, "X", 1)
            End Select
            UpdateCursorGrid()
            UpdateGridAlarms()
        Catch ex As Exception
            Call Debug.DisplayError(ex)
        End Try
    End Sub

    Private Sub UpdatePercentFLA()
        Try
            With GridCursor.ActiveSheet
                ' The "#.00" format drops a leading zero, so 0.5 shows as ".50".
                .Cells(_grFLA, 1).Text = Format(atd.demod.PctFLA, "#.00")
            End With
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the cursor grid from the marker series. Cells for a hidden cursor are blanked.
    ''' </summary>
    Private Sub UpdateCursorGrid()
        ' get cursor amp and frequency
        Dim vFreq As Single
        With GridCursor.ActiveSheet
            If _chartLineChart_HLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Showing Then
                .Cells(_grHCursorAmp, 1).Text = Format(_chartLineChart_HLine.Y(0), "0.####")
            Else
                .Cells(_grHCursorAmp, 1).Text = ""
            End If
            If _chartLineChart_VLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Showing Then
                vFreq = _chartLineChart_VLine.X(0)
                ' Marker X values are in the current mode's unit, and the Hz/RPM factor is 60. For
                ' example, a marker at 1800 in RPM mode shows 30 Hz and 1800 RPM.
                If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                    .Cells(_grVCursorHZ, 1).Text = Format(vFreq, "0.####")
                    .Cells(_grVCursorRPM, 1).Text = Format(vFreq * 60, "0.####")
                Else
                    .Cells(_grVCursorHZ, 1).Text = Format(vFreq / 60, "0.####")
                    .Cells(_grVCursorRPM, 1).Text = Format(vFreq, "0.####")
                End If
                Dim i As Long
                For i = 0 To _chartLineChart_Spectrum.Length - 1
                    If _chartLineChart_VLine.X(0) < _chartLineChart_Spectrum.X(i) Then
                        i -= 1
                        Exit For
                    End If
                Next
                If i > _chartLineChart_Spectrum.Length - 1 Then i = _chartLineChart_Spectrum.Length - 1
                .Cells(_grAmpAtVCursor, 1).Text = Format(_chartLineChart_Spectrum.Y(i), "0.####")
                ' The speeds are computed only for a positive frequency; otherwise the earlier
                ' pole-pass, mechanical and reflected cells are left as they were. CalcSpeed
                ' always receives Hz, so the RPM value is divided by 60. The three cells are then
                ' read from the Spec fields passed to it.
                If vFreq > 0 Then
                    ' get frequency of vertical cursor
                    vFreq = _chartLineChart_VLine.X(0)

                    ' get speeds from given frequency
                    If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                        DemodCalculations.CalcSpeed(vFreq, atd.com.m_NPPoles, atd.demod.CarrierFreq, atd.demod.Spec.PolePassSpeed, atd.demod.Spec.MechanicalSpeed, atd.demod.Spec.ReflectedSpeed, atd.com.m_Mode)
                    Else
                        DemodCalculations.CalcSpeed(vFreq / 60, atd.com.m_NPPoles, atd.demod.CarrierFreq, atd.demod.Spec.PolePassSpeed, atd.demod.Spec.MechanicalSpeed, atd.demod.Spec.ReflectedSpeed, atd.com.m_Mode)
                    End If

                    ' Asset class 3 shows "-" for pole pass instead of a value.
                    If AssetClassCheck.GetAssetClassId(_refs.Pdo, atd.com.m_as_type_code) <> 3 Then
                        .Cells(_grPolePass, 1).Text = atd.demod.Spec.PolePassSpeed
                    Else
                        .Cells(_grPolePass, 1).Text = "-" ' electric generator doesn't have pole pass speed
                    End If

                    .Cells(_grMechanical, 1).Text = atd.demod.Spec.MechanicalSpeed
                    .Cells(_grReflected, 1).Text = atd.demod.Spec.ReflectedSpeed
                End If
            Else
                .Cells(_grVCursorHZ, 1).Text = ""
                .Cells(_grVCursorRPM, 1).Text = ""
                .Cells(_grAmpAtVCursor, 1).Text = ""
                .Cells(_grPolePass, 1).Text = ""
                .Cells(_grMechanical, 1).Text = ""
                .Cells(_grReflected, 1).Text = ""
            End If
        End With
        GridCursor.Refresh()
    End Sub

    ''' <summary>
    ''' Created once and reused for every band header, so UpdateGridAlarms makes no new Font on each
    ''' cursor move.
    ''' </summary>
    Private ReadOnly _alarmBandFontBold As New Font("Arial", 10, FontStyle.Bold)
    Private ReadOnly _alarmBandFontRegular As New Font("Arial", 10, FontStyle.Regular)

    ''' <summary>
    ''' Each band runs from its centre (row 1) minus its width (row 2) to the centre plus the width.
    ''' Both rows are already in the display unit, like the marker. A centre of 100 and a width of 5
    ''' gives 95..105, so a cursor at 100 bolds that header. While the spectrum is hidden, every
    ''' header is regular.
    ''' </summary>
    Private Sub UpdateGridAlarms()
        ' looks through all peaks and band alarms; if in range, highlights that band
        With GridAlarms.ActiveSheet
            Dim xValue As Double = _chartLineChart_VLine.X(0)
            Dim dblMin As Double
            Dim dblMax As Double
            Dim i As Integer
            For i = 1 To .ColumnCount - 1
                ' band alarm parameters
                dblMin = MultiLang.TVal(.Cells(1, i).Value) - MultiLang.TVal(.Cells(2, i).Value)
                dblMax = MultiLang.TVal(.Cells(1, i).Value) + MultiLang.TVal(.Cells(2, i).Value)

                ' compare band and alarm frequencies
                If dblMin <= xValue And xValue <= dblMax And _chartLineChart_Spectrum.Display = C1.Win.C1Chart.SeriesDisplayEnum.Showing Then
                    .Cells(0, i).Font = _alarmBandFontBold
                Else
                    .Cells(0, i).Font = _alarmBandFontRegular
                End If
            Next
            GridAlarms.Refresh()
        End With
    End Sub

    ' highlight existing alarm
    Private Sub HighLightAlarm()
        ' Label indexes are taken to match the alarm grid's column indexes. Column 0 and indexes
        ' past the label count return at once. The loop redraws the label at 30, 26, 22, 18 and 14
        ' points to make it flash, then restores 12-point regular blue.
        Dim i As Integer
        If _gridAlarmsSelectedCol = 0 Then Exit Sub ' first column reserved for naming
        If chart.ChartLabels.LabelsCollection.Count <= _gridAlarmsSelectedCol Then Exit Sub
        Dim alarmLabel As C1.Win.C1Chart.Label = chart.ChartLabels(_gridAlarmsSelectedCol)
        If alarmLabel IsNot Nothing Then
            With alarmLabel
                ' found Band Alarm label
                .Style.ForeColor = Color.Red

                ' change values here to control flash rate
                For i = 30 To 14 Step -4
                    .Style.Font = New Font("Arial", i, FontStyle.Bold)
                    chart.Refresh()
                Next

                .Style.Font = New Font("Arial", 12, FontStyle.Regular)
                .Style.ForeColor = Color.Blue
                chart.Refresh()
            End With
        End If
    End Sub

#End Region
#Region "bands alarms"
    ''' <summary>
    ''' A default of -1 means nothing is selected, and the delete button is disabled. Column 0 is
    ''' the name column, so an index of 0 is treated as the first band.
    ''' </summary>
    Private Sub changeBandAlarmBGColor(Optional ByVal selected_column_index As Integer = -1)
        If selected_column_index = -1 Then
            cmdDeleteBand.Enabled = False
        End If
        If selected_column_index = 0 Then selected_column_index = 1
        Dim r As Integer
        Dim c As Integer
        With GridAlarms.ActiveSheet
            'rebuild the band alarm table in order
            Try
                Dim bandAlarmTbl_copy As DataTable = atd.demod.dsBandAlarms.Tables("BandAlarms").Copy
                ' Rows whose centerFreq is above atd.demod.Range are left out, so clearing the
                ' original table drops them.
                Dim copyRows() As DataRow = bandAlarmTbl_copy.Select("centerFreq<=" & atd.demod.Range & "", "LCOrderSeq ASC")
                atd.demod.dsBandAlarms.Tables("BandAlarms").Clear()
                Dim index As Integer = 1
                For r = 0 To copyRows.Length - 1
                    Dim found_band_alarms As DataRow() = atd.demod.dsBandAlarms.Tables("actualTable").Select("Ordering_seq=" & copyRows(r)("Ordering_seq").ToString & "")
                    If found_band_alarms.Length > 0 Then
                        Dim theDataRow1 As DataRow
                        theDataRow1 = found_band_alarms(0)
                        theDataRow1.Item("LCOrderSeq") = index
                        atd.demod.dsBandAlarms.Tables("BandAlarms").ImportRow(theDataRow1)
                        index += 1
                    Else
                        Debug.DisplayError(New Exception("Missing a row"), "")
                    End If
                Next

            Catch ex As Exception
                Call Debug.DisplayError(ex, "")
            End Try

            Try

                For c = 1 To .ColumnCount - 1 'band alarms start from column index = 1
                    If atd.demod.dsBandAlarms.Tables("BandAlarms").Rows.Count = 0 Then Exit For

                    ' Grid column c maps to table row c-1, which assumes the rebuilt table has a
                    ' row for each band column. An empty table skips the highlighting entirely.
                    If atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(c - 1)("LCOrderSeq") = selected_column_index Then


                        .Columns(c).BackColor = Color.LightCyan

                        atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(c - 1).Item("BandSelected") = True
                        ' The default bands fill the first columns and cannot be deleted. In
                        ' manual defect-entry mode the delete button stays as it was.
                        If c <= atd.demod.defaultBandAlarmCount Then
                            cmdDeleteBand.Enabled = False
                        Else
                            If (UI.activeSelection.appMode <> AppMode.Cursor_Defect_ManualEntry) Then
                                cmdDeleteBand.Enabled = True
                            End If
                        End If
                    Else
                        .Columns(c).BackColor = Color.White
                        atd.demod.dsBandAlarms.Tables("BandAlarms").Rows(c - 1).Item("BandSelected") = False
                    End If
                Next
                GridAlarms.Refresh()
            Catch ex As Exception
                Call Debug.DisplayError(ex, "")
            End Try
        End With
    End Sub

#End Region

    ''' <summary>Snaps the vertical cursor to the spectrum's peak within the Tolerance box's lines of it, then shows its values.</summary>
    Private Sub cmdSnaper_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cmdSnaper.MouseDown
        ' The tolerance passed to GetPeakAtX is the cboTol index plus 3, so the first entry gives
        ' 3. After moving the marker to the peak, MoveCursor("") refreshes the grids without
        ' moving it again.
        Try
            Dim series As C1.Win.C1Chart.ChartDataSeries = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(0)
            Dim x As Double = _chartingObj.GetPeakAtX(series, _chartLineChart_VLine.X(0), cboTol.SelectedIndex + 3)
            _chartingObj.MoveVerticle(_chartLineChart_VLine, x)
            MoveCursor("")
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
End Class

