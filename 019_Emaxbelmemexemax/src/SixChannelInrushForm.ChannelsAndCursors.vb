' Handles channel visibility, cursor tracking, grid refresh and start-up duration for a
' six-channel inrush form with two charts, an RMS chart (chartRMS) and a time-domain chart
' (chart). Mouse events on the RMS chart move _verticalCursorRMS and fill the cursor column of the
' spectrum grid, while a Ctrl-drag in the plot area starts a drag-drop instead. Tab changes swap
' which chart and legend is visible and refresh the time-domain grid. ReDrawTimeDomainGraph
' rebuilds both charts and then re-reads the two cursor fields that the other methods use.
' SetStartUpDuration copies the RMS cursor time into the duration grid and atd.inrush, saves it
' and marks the test data as unsaved.
Imports Emax.belmemex.emax.ChartDataPoints
Imports BelmemexTypes.Inrush
Imports Emax.belmemex.modular.Charting
Imports C1.Win.C1Chart
Imports ZenroLin
Imports ZenroLin.Simplified
Imports ZenroLin.belmemex
Imports ZenroLin.belmemex.emax
Imports ZenroLin.belmemex.emax.ActiveTestData
Imports ZenroLin.belmemex.emax.ChartDataPoints
Imports ZenroLin.belmemex.modular
Imports belmemex.util
Imports Util

Partial Public Class SixChannelInRushForm
    Inherits ClsFormControlUtil
    Implements ZenroLin.Simplified.IFormStackable
    Implements ISaveTestData

    ''' <summary>
    ''' Finds the RMS series by its tag and shows or hides it, returning True when shown. When the
    ''' form is not initialized, or when an exception is reported to the user, the function falls
    ''' through and returns False, the Boolean default.
    ''' </summary>
    Private Function ToggleChannelDisplayRMS(ByVal isEnabled As Boolean, ByVal channelTagValue As String, ByVal chartGroup As Integer, ByRef chart As C1Chart) As Boolean

        Try

            If isFormInitialize Then
                Dim dataSeries As C1.Win.C1Chart.ChartDataSeries = _rmsHelper.GetDataSeriesByTag(channelTagValue)
                If isEnabled Then
                    dataSeries.Display = SeriesDisplayEnum.Show
                    Return True
                Else
                    dataSeries.Display = SeriesDisplayEnum.Hide
                    Return False
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("An error occurred while attempting to toggle on/off that channel's data"), Nothing, "Error")
        End Try


    End Function

    ''' <summary>
    ''' Same as ToggleChannelDisplayRMS, but looks the series up through _timeDomainHelper, so it
    ''' acts on the time-domain chart.
    ''' </summary>
    Private Function ToggleChannelDisplayVC(ByVal isEnabled As Boolean, ByVal channelTagValue As String, ByVal chartGroup As Integer, ByRef chart As C1Chart) As Boolean

        Try

            If isFormInitialize Then
                Dim dataSeries As C1.Win.C1Chart.ChartDataSeries = _timeDomainHelper.GetDataSeriesByTag(channelTagValue)
                If isEnabled Then
                    dataSeries.Display = SeriesDisplayEnum.Show
                    Return True
                Else
                    dataSeries.Display = SeriesDisplayEnum.Hide
                    Return False
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            InformUser.Exception(MultiLang.Translate("An error occurred while attempting to toggle on/off that channel's data"), Nothing, "Error")
        End Try

    End Function

    ''' <summary>
    ''' Fills column 2 of the spectrum grid with peak data. The time comes from the series labelled
    ''' with the one-based channel number: for example, Channel 0 gives
    ''' "ABSOLUTE_PEAKS-current-peak-1". Errors are only logged.
    ''' </summary>
    Private Sub RefreshRMSGridSpectrumPeakData()
        Try
            Dim sheetView = gridSpectrum.ActiveSheet
            Dim seriesHelper As New ChartSeriesRetriever
            Dim series = seriesHelper.GetSeriesWithLabel(_rmsHelper.PrimaryGroupSeriesCollection, $"ABSOLUTE_PEAKS-current-peak-{atd.inrush.Channel + 1}")

            With atd.inrush
                ' Uses the first X value of that series as the peak time, in seconds, with two
                ' decimals.
                sheetView.Cells(1, 2).Text = Format(series.X(0), "F2") & " " & MultiLang.Translate("s")
                ' Rows 2 to 4 take the odd peak indexes 1, 3 and 5, and rows 5 to 7 take the even
                ' indexes 0, 2 and 4.
                sheetView.Cells(2, 2).Text = Format(.AdjustedChannelPeaks(1).Value, "F2")
                sheetView.Cells(3, 2).Text = Format(.AdjustedChannelPeaks(3).Value, "F2")
                sheetView.Cells(4, 2).Text = Format(.AdjustedChannelPeaks(5).Value, "F2")
                sheetView.Cells(5, 2).Text = Format(.AdjustedChannelPeaks(0).Value, "F2")
                sheetView.Cells(6, 2).Text = Format(.AdjustedChannelPeaks(2).Value, "F2")
                sheetView.Cells(7, 2).Text = Format(.AdjustedChannelPeaks(4).Value, "F2")
            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Acts only while the left button is held. The test is "not exactly Ctrl", so Ctrl+Shift still
    ''' moves the cursor rather than starting a drag.
    ''' </summary>
    Private Sub chartRMS_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chartRMS.MouseMove
        'to make sure the left mouse is pressed down
        If e.Button = Windows.Forms.MouseButtons.Left Then

            If (Control.ModifierKeys <> Keys.Control) Then
                chkVerticle.Checked = True
                _charting.MoveMarker(chartRMS, e.X, e.Y, 0, _verticalCursorRMS)
                UpdateRMSCursorPointData()
            End If

            'if ctrl key is pressed, then those draggable time select boxes will allow to open when left clicked and held
            If Control.ModifierKeys = Keys.Control And chartRMS.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
                ' Passes the spec's form ID for the current test type and the scale combo's index
                ' to the shared drag-drop routine.
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chartRMS, atd.inrush.Spec.FormID(atd.com.m_TestTypeId), atd.inrush.Spec.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the cursor on the press itself, so a single click without dragging also positions it
    ''' and updates the grid.
    ''' </summary>
    Private Sub chartRMS_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chartRMS.MouseDown

        'if ctrl key is pressed, then those draggable time select boxes will allow to open when left clicked and held
        If Control.ModifierKeys <> Keys.Control Then

            chkVerticle.Checked = True
            _charting.MoveMarker(chartRMS, e.X, e.Y, 0, _verticalCursorRMS)
            UpdateRMSCursorPointData()

        End If

    End Sub

    ''' <summary>
    ''' Maps SelectedChannel 0, 1 and 2 to RMS series indexes 0, 2 and 4. For example,
    ''' SelectedChannel 1 gives series 2. Any other value leaves the Select and returns 0, the
    ''' Integer default.
    ''' </summary>
    Private Function GetCorrectCurrentSelectedChannel() As Integer

        Select Case atd.inrush.SelectedChannel
            Case 0
                Return 0
            Case 1
                Return 2
            Case 2
                Return 4
        End Select
    End Function

    ''' <summary>
    ''' In column 1 of the duration grid, row 0 is the start time, row 1 the start amplitude, row 2
    ''' the end time and row 3 the duration. isStart picks whether the RMS cursor sets the start or
    ''' the end.
    ''' </summary>
    Private Sub SetStartUpDuration(ByVal isStart As Boolean)

        Try

            ' Sets the shared _selectedXPoint to the index in m_xPointData that FindPoint matches
            ' to the cursor time for the current mode.
            _selectedXPoint = FindPoint(atd.inrush.m_xPointData, _verticalCursorRMS.X(0), atd.com.m_Mode)

            With gridDuration.ActiveSheet
                If isStart Then
                    atd.inrush.StartTime = _verticalCursorRMS.X(0)
                    .Cells(0, 1).Text = CStr(Format(atd.inrush.StartTime, "#.00"))


                    ' Reads the amplitude of the selected channel's RMS series at that index.
                    atd.inrush.StartAmp = _rmsHelper.GetDataSeries(GetCorrectCurrentSelectedChannel).Y(_selectedXPoint)
                    .Cells(1, 1).Text = CStr(Format(atd.inrush.StartAmp, "F2"))

                    'make sure the end time is not smaller than the start time
                    If .Cells(2, 1).Text = "" Then
                        ' An empty end cell takes the start text, so the duration becomes 0
                        ' instead of failing to parse.
                        .Cells(2, 1).Text = .Cells(0, 1).Text
                    ElseIf MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text) < MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text) Then
                        .Cells(2, 1).Text = .Cells(0, 1).Text
                    End If

                Else

                    .Cells(2, 1).Text = CStr(Format(_verticalCursorRMS.X(0), "#.00"))

                    'make sure the end time is not smaller than the start time
                    If MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text) < MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text) Then
                        ' When the new end is earlier than the start, only the start cell's text
                        ' is moved to the end. atd.inrush.StartTime and StartAmp keep their
                        ' earlier values.
                        .Cells(0, 1).Text = .Cells(2, 1).Text
                    End If

                End If

                'get and display the duration
                atd.inrush.Duration = CSng(MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text) - MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text))
                ' The grid text is parsed as a number. For example, a start of "1.25" and an end of
                ' "3.50" give a duration of 2.25.
                .Cells(3, 1).Text = CStr(Format(atd.inrush.Duration, "0.##"))

                ' Saves the start-up and duration values, then flags the test data as not saved.
                Dim saver As New SaveInRushData(atd)
                saver.Update_InRush_StartUp_Duration()

                FormControlSharedMethods.setDataSaved(atd, False)

            End With


        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred: ") & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Fills nine rows of column 2 on the first time-domain sheet. Rows 1 to 3 take peak indexes 1,
    ''' 3 and 5, rows 4 to 6 take 0, 2 and 4, and rows 7 to 9 take 6, 7 and 8. The "#.00" format
    ''' drops the leading zero, so 0.5 shows as ".50".
    ''' </summary>
    Private Sub RefreshTimeDomainChannelAmplitudes()

        Try
            Dim sheetView = spreadTimeDomain.Sheets(0)

            With atd.inrush
                sheetView.Cells(1, 2).Text = Format(.AdjustedChannelPeaks(1).Value, "#.00")
                sheetView.Cells(2, 2).Text = Format(.AdjustedChannelPeaks(3).Value, "#.00")
                sheetView.Cells(3, 2).Text = Format(.AdjustedChannelPeaks(5).Value, "#.00")
                sheetView.Cells(4, 2).Text = Format(.AdjustedChannelPeaks(0).Value, "#.00")
                sheetView.Cells(5, 2).Text = Format(.AdjustedChannelPeaks(2).Value, "#.00")
                sheetView.Cells(6, 2).Text = Format(.AdjustedChannelPeaks(4).Value, "#.00")
                sheetView.Cells(7, 2).Text = Format(.AdjustedChannelPeaks(6).Value, "#.00")
                sheetView.Cells(8, 2).Text = Format(.AdjustedChannelPeaks(7).Value, "#.00")
                sheetView.Cells(9, 2).Text = Format(.AdjustedChannelPeaks(8).Value, "#.00")
            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try


    End Sub

    ''' <summary>
    ''' Has no error handling of its own, so an exception goes up to the caller. The tab handler
    ''' catches it there.
    ''' </summary>
    Private Sub UpdateTimeDomainCursorPointData()

        ' Overwrites the same _selectedXPoint that the RMS methods use, this time matched against
        ' the time-domain cursor.
        _selectedXPoint = FindPoint(atd.inrush.m_xPointData, _verticalCursor.X(0), atd.com.m_Mode)
        lblTime.Text = Format(_verticalCursor.X(0), "#.00")


    End Sub

    ''' <summary>
    ''' Fills the cursor column (column 3) of the spectrum grid from the RMS series values at the
    ''' cursor's index.
    ''' </summary>
    Private Sub UpdateRMSCursorPointData()
        Try
            Dim sheetView = gridSpectrum.ActiveSheet

            ' The index is searched in the X values of the first secondary-group series, not in
            ' m_xPointData.
            _selectedXPoint = FindPoint(_rmsHelper.SecondaryGroupSeriesCollection(0).X, _verticalCursorRMS.X(0), atd.com.m_Mode)
            ' assign the amp on the selected cursor point to the spread
            With sheetView
                .Cells(1, 3).Text = Format(_verticalCursorRMS.X(0), "F2") & " " & MultiLang.Translate("s")
                ' Rows 2 to 4 read series 0, 2 and 4, and rows 5 to 7 read series 1, 3 and 5.
                .Cells(2, 3).Text = Format(_rmsHelper.GetDataSeries(0).Y(_selectedXPoint), "F2")
                .Cells(3, 3).Text = Format(_rmsHelper.GetDataSeries(2).Y(_selectedXPoint), "F2")
                .Cells(4, 3).Text = Format(_rmsHelper.GetDataSeries(4).Y(_selectedXPoint), "F2")
                .Cells(5, 3).Text = Format(_rmsHelper.GetDataSeries(1).Y(_selectedXPoint), "F2")
                .Cells(6, 3).Text = Format(_rmsHelper.GetDataSeries(3).Y(_selectedXPoint), "F2")
                .Cells(7, 3).Text = Format(_rmsHelper.GetDataSeries(5).Y(_selectedXPoint), "F2")
            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try


    End Sub

    ' Don't use first parameter. 
    Private Sub TabControl_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged


        Try
            Me.Cursor = Cursors.WaitCursor

            ' A tab whose Tag is 0 shows the RMS chart and its legend. Any other tab shows the
            ' time-domain chart and its legend.
            If TabControl1.SelectedTab.Tag = 0 Then
                Me.chartRMS.Visible = True
                Me.chartLegendRMS.Visible = True
                Me.chart.Visible = False
                Me.ChartLegend.Visible = False

            Else
                Me.chartRMS.Visible = False
                Me.chartLegendRMS.Visible = False
                Me.chart.Visible = True
                Me.ChartLegend.Visible = True
                ' The time-domain grid and cursor label are refreshed only when switching to the
                ' time-domain tab.
                RefreshTimeDomainChannelAmplitudes()
                UpdateTimeDomainCursorPointData()
            End If

        Catch ex As Exception
            Debug.Warning("TabControl_SelectedIndexChanged")
            Debug.DisplayError(ex, "")
            InformUser.Exception(ex.Message, Nothing, "Error")
        Finally
            ' Restores the normal cursor in Finally, so the wait cursor never stays on after an
            ' error.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Swaps only the two charts, leaving the legends and grids unchanged.
    ''' </summary>
    Private Sub TabControl_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TabControl1.SelectedTab.Tag = 0 Then
                Me.chartRMS.Visible = True
                Me.chart.Visible = False
            Else
                Me.chartRMS.Visible = False
                Me.chart.Visible = True
            End If
        Catch ex As Exception
            Debug.Warning("TabControl_TabIndexChanged")
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the resolution in chartRMS.Tag before SixChannelInRush rebuilds both charts, with 1
    ''' as the default. A failed rebuild is reported, but the cursors and the peak column are still
    ''' refreshed.
    ''' </summary>
    Private Sub ReDrawTimeDomainGraph(Optional resolution As Integer = 1)
        Try
            chartRMS.Tag = resolution
            If Not _inrushGraphs.SixChannelInRush(chart, ChartLegend, chartRMS, chartLegendRMS, atd) Then _
                InformUser.ProgramError("Failed to redo with the different resolution", "FAILED")
            ' Re-reads both cursors from the helpers after the rebuild, so the mouse and grid
            ' methods work on the charts as they now stand.
            _verticalCursor = _timeDomainHelper.GetVerticalCursor()
            _verticalCursor.Display = SeriesDisplayEnum.Show
            _verticalCursorRMS = _rmsHelper.GetVerticalCursor()
            _verticalCursorRMS.Display = SeriesDisplayEnum.Show
            RefreshRMSGridSpectrumPeakData()
        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try


    End Sub


    ''' <summary>
    ''' Also runs when the save length changes. It draws the save box at the time-domain cursor,
    ''' with the length taken from the selected item's tag. It does nothing until isFormInitialize
    ''' is set.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click, cboSaveLength.SelectedIndexChanged
        Try
            If Me.isFormInitialize Then
                Dim x As single = CSng(_verticalCursor.X(0))
                Dim length As Single = CSng(cboSaveLength.SelectedItem.tag)
                DrawSaveBoxOnChart(x, length)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

End Class
