' Builds the report and graph metadata rows that the spectrum's chart dataset carries, and sets up
' the nameplate panel, the cursor grid and the show-all/graph-only context menu. It also manages
' band alarms. A modal dialog is opened with a copy of the demod band-alarm dataset, and public
' add, edit and delete methods act on the row flagged BandSelected in whatever dataset they are
' given. The selected alarm grid column (_gridAlarmsSelectedCol) and the Hz/RPM factor
' (_speedmultiplier) are form state shared by the alarm, cursor and speed-mode code.
Imports belmemex.util
Imports ZenroLin.belmemex.emax

Partial Public Class FormDemodSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData


    ''' <summary>
    ''' Each ReportInfo row pairs a fixed Name key with a label from the first row of the
    ''' DataAnalysis_Header template table and a value from the active test data. Any exception
    ''' stops the method, so rows added before the failure stay in the table and later ones are
    ''' skipped.
    ''' </summary>
    Private Sub AddReportInfo()
        Try

            Dim tableInfo As DataTable = atd.demod.Spec.dsChart.Tables("ReportInfo")

            Dim row As DataRow
            Dim templateLabels As DataSet = _reportObj.getReportLabelDef
            row = tableInfo.NewRow
            row.Item("Name") = "Title"
            row.Item("Display_Name") = templateLabels.Tables("DataAnalysis_Header").Rows(0)("Title")

            Dim title As String = ReportTitle.Generate(assemblyLocation, DirectCast(atd.demod.Spec, ResultsBaseClass).FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' The title value is the short report title followed by the asset name and the
            ' display-format test time in parentheses, e.g. "Title (Asset - time)".
            row.Item("Value") = title & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"


            tableInfo.Rows.Add(row)

            '*********************

            row = tableInfo.NewRow
            row.Item("Name") = "TestName"
            row.Item("Display_Name") = templateLabels.Tables("DataAnalysis_Header").Rows(0)("TestName")
            row.Item("Value") = ReportTitle.Generate(assemblyLocation, DirectCast(atd.demod.Spec, ResultsBaseClass).FormID(atd.com.m_TestTypeId), "FullTitle")
            tableInfo.Rows.Add(row)

            row = tableInfo.NewRow
            row.Item("Name") = "Reporter"
            row.Item("Display_Name") = templateLabels.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            row.Item("Value") = atd.com.m_AgentName
            tableInfo.Rows.Add(row)

            row = tableInfo.NewRow
            row.Item("Name") = "CreatedDate"
            row.Item("Display_Name") = templateLabels.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' CreatedDate is the machine's current date when the report info is built, not the
            ' test date.
            row.Item("Value") = Format(Now, "MM/dd/yyyy")
            tableInfo.Rows.Add(row)

            row = tableInfo.NewRow()
            row.Item("Name") = "TestDate"
            row.Item("Display_Name") = templateLabels.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            ' TestDate uses the GMT test time, whereas the Title row above uses the display-format
            ' time.
            row.Item("Value") = atd.com.m_GMTTestDateTime
            tableInfo.Rows.Add(row)

            row = tableInfo.NewRow()
            row.Item("Name") = "AssetName"
            row.Item("Display_Name") = templateLabels.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            row.Item("Value") = atd.com.m_AssetName
            tableInfo.Rows.Add(row)

            row = tableInfo.NewRow()
            row.Item("Name") = "AssetLocation"
            row.Item("Display_Name") = templateLabels.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            row.Item("Value") = atd.com.m_AssetLocation
            tableInfo.Rows.Add(row)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    Private Sub AddChartInfo()
        Try

            With atd.demod.Spec
                _chartingObj.AddChartInfo(.dsChart, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

                Dim healthLevel As healthLevelControl = ConditionCodeControl1
                ' A health level ID of -1 adds the control's HealthLevelID with the flag True and
                ' no colour; any other ID adds the control's HealthName with the flag False and
                ' the test's health colour.
                If atd.com.m_HealthLevelID = -1 Then
                    _chartingObj.AddChartInfo(.dsChart, MultiLang.Translate("Health Level"), healthLevel.HealthLevelID, "", True)
                Else
                    _chartingObj.AddChartInfo(.dsChart, MultiLang.Translate("Health Level"), healthLevel.HealthName, "", False, atd.com.m_HealthColor)
                End If
            End With

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds exactly one GraphInfo row with Linear data and an empty scale. UpdateGraphInfo rewrites
    ''' Rows(0), so this must run first or the update fails inside its Try.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim tableInfo As DataTable = atd.demod.Spec.dsChart.Tables("GraphInfo")
            Dim row As DataRow
            Dim templateLabels As DataSet = _reportObj.getReportLabelDef
            row = tableInfo.NewRow
            row.Item("ShowGraph") = "True"
            row.Item("Name") = "Demod Spectrum"
            row.Item("Type") = "XYPlot"
            row.Item("Displayed_Data") = "Linear"
            row.Item("Scale_Display_Name") = templateLabels.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            row.Item("Scale") = ""
            tableInfo.Rows.Add(row)

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    Private Sub UpdateGraphInfo()
        Try
            Dim tableInfo As DataTable = atd.demod.Spec.dsChart.Tables("GraphInfo")
            ' The plot mode maps to "Linear" only when it equals LinearPlot; every other mode is
            ' reported as "DB".
            If atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot Then
                tableInfo.Rows(0).Item("Displayed_Data") = "Linear"
            Else
                tableInfo.Rows(0).Item("Displayed_Data") = "DB"
            End If

            'Scale    
            If CboScale.SelectedIndex = 0 Then
                tableInfo.Rows(0).Item("Scale") = ""
            Else
                tableInfo.Rows(0).Item("Scale") = CboScale.SelectedItem
            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    Private Sub InitializeNamePlateData()
        PanelNamePlate.Controls.Clear()
        Dim NamePlatePanel As Panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, , , , , ,)
        ' The grid is taken as the first child control of the panel that CreateNamePlatePanel
        ' returns.
        gridNamePlate = NamePlatePanel.Controls(0)
        PanelNamePlate.Controls.Add(NamePlatePanel)
        NamePlatePanel.Dock = DockStyle.Fill
    End Sub
    ''' <summary>
    ''' Assigns the grid row index of each cursor field, leaving rows 5, 7 and 12 unassigned, and
    ''' fills column 1 only for poles, FLA, load variation, max variation and speed.
    ''' </summary>
    Private Sub InitializeGridCursor()
        With GridCursor.ActiveSheet

            _grNum_Poles = 1
            _grFLA = 2
            _grLoadVar = 3
            _grMaxVar = 4

            _grSpeed = 6
            _grHCursorAmp = 8
            _grVCursorHZ = 9
            _grVCursorRPM = 10
            _grAmpAtVCursor = 11

            _grPolePass = 13
            _grMechanical = 14
            _grReflected = 15

            ' "#.00" keeps two decimals but drops a leading zero, so 4 shows as "4.00", 0.5 as
            ' ".50" and 0 as ".00".
            .Cells(_grNum_Poles, 1).Text = Format(atd.com.m_NPPoles, "#.00")
            .Cells(_grFLA, 1).Text = Format(atd.demod.PctFLA, "#.00")
            .Cells(_grLoadVar, 1).Text = Format(atd.demod.LoadVar, "#.00")
            .Cells(_grMaxVar, 1).Text = Format(atd.demod.MaxLoadVar, "#.00")
            .Cells(_grSpeed, 1).Text = Format(atd.demod.Speed, "#.00")

        End With
    End Sub
    Public Sub AddContextMenus()

        'context menu showGraphMenu

        ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
        ctxtMenuShowGraphOnly.Checked = False

        ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
        ' The form starts in the show-all state, which MenuShowAll and MenuShowGraphOnly rely on
        ' to decide whether to resize.
        ctxtMenuShowAll.Checked = True

        showGraphMenu = New ContextMenu
        showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
        showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
        Me.ContextMenu = showGraphMenu

    End Sub
    Public Overrides Sub MenuShowAll()
        ' The early exit keeps a repeated choice from growing the form a second time.
        If ctxtMenuShowAll.Checked = True Then
            Exit Sub
        End If

        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        ' The form grows by the sizes of the panels it re-shows, the exact inverse of
        ' MenuShowGraphOnly, so toggling back and forth returns the form to its original size.
        Me.Width = Me.Width + PanelRight.Width
        Me.Height = Me.Height + (PanelTop.Height + PanelBottom.Height)

    End Sub
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked = True Then
            Exit Sub
        End If

        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        ' The form shrinks by the hidden panels' sizes, which keeps the graph area the same size.
        Me.Width = Me.Width - PanelRight.Width
        Me.Height = Me.Height - (PanelTop.Height + PanelBottom.Height)

    End Sub
    ''' <summary>
    ''' The dialog always works on a copy of dsBandAlarms; for action 0 the copy gains a new
    ''' selected row. After the modal dialog closes, the column highlight is redrawn because the
    ''' save methods may have moved _gridAlarmsSelectedCol, and the chart is rescaled to fit any
    ''' alarm changes.
    ''' </summary>
    Private Sub LoadFrmBandAlarms(ByVal action_type As Byte) ' action_type = 0 for new alarm setup
        Dim new_alarm_dataset As DataSet = Nothing

        If action_type = 0 Then 'NEW alarm setup Create a new alarm setup

            ' A column of -1 clears any alarm column highlight while a new alarm is being set up.
            changeBandAlarmBGColor(-1)
            InitNewBandAlarm(new_alarm_dataset)

        Else ' Edit or Delete a existing alarm setup
            ' With no selection (-1), editing defaults to column 0.
            If _gridAlarmsSelectedCol = -1 Then
                _gridAlarmsSelectedCol = 0
            End If

            changeBandAlarmBGColor(_gridAlarmsSelectedCol)
            new_alarm_dataset = atd.demod.dsBandAlarms.Copy 'for demod test
        End If

        Dim BandAlarmForm As New formBandAlarms
        BandAlarmForm.SetUI = UI
        BandAlarmForm.SetActiveTestData = atd
        BandAlarmForm.SetParentForm = Me
        BandAlarmForm.FormInitialize(action_type, atd.demod.Spec.PlotMode, atd.demod.Spec.Speed_CurrentMode, new_alarm_dataset, _ampSelected)
        BandAlarmForm.StartPosition = FormStartPosition.CenterParent
        BandAlarmForm.ShowDialog(Me)
        BandAlarmForm.Dispose()
        BandAlarmForm = Nothing

        changeBandAlarmBGColor(_gridAlarmsSelectedCol)
        _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)
    End Sub
    ''' <summary>
    ''' ByRef hands the caller the new copy, so the live dsBandAlarms stays unchanged until a save
    ''' method applies the row. If an exception occurs, the caller gets the copy without the new
    ''' row, or Nothing if the copy itself failed.
    ''' </summary>
    Private Sub InitNewBandAlarm(ByRef band_alarm_dataset As DataSet)
        Try

            band_alarm_dataset = atd.demod.dsBandAlarms.Copy 'for demod test
            Dim band_alarm_row As DataRow
            band_alarm_row = band_alarm_dataset.Tables("BandAlarms").NewRow
            ' The new order sequence is one past the existing row count, e.g. three existing
            ' alarms give LCOrderSeq 4.
            band_alarm_row.Item("LCOrderSeq") = band_alarm_dataset.Tables("BandAlarms").Rows.Count + 1
            band_alarm_row.Item("BandName") = ""
            If _chartLineChart_HLine.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show Then
                ' Dividing by _speedmultiplier turns the cursor position back to Hz in RPM mode,
                ' e.g. 1800 RPM / 60 = 30. The amplitude comes from the horizontal cursor only
                ' while that line is shown, otherwise 0.
                Call BandAlarmCalculations.CalcNewBandAlarm(band_alarm_row, _chartLineChart_VLine.X(0) / _speedmultiplier, atd, _chartLineChart_HLine.Y(0))
            Else
                Call BandAlarmCalculations.CalcNewBandAlarm(band_alarm_row, _chartLineChart_VLine.X(0) / _speedmultiplier, atd, 0)
            End If

            band_alarm_row.Item("BandSelected") = True
            band_alarm_dataset.Tables("BandAlarms").Rows.Add(band_alarm_row)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Cycles the selected alarm through columns 1 to ColumnCount-1 and wraps at both ends, so
    ''' column 0 is never selected. With 4 columns, "next" from 3 gives 1 and "prev" from 1 gives 3.
    ''' </summary>
    Private Sub SelectAlarms(ByVal alarm_selection_direction As String)
        Try
            Dim alarm_count As Short = GridAlarms.ActiveSheet.ColumnCount

            Select Case alarm_selection_direction
                Case "next"

                    If alarm_count - 1 = _gridAlarmsSelectedCol Then
                        _gridAlarmsSelectedCol = 1
                    Else
                        _gridAlarmsSelectedCol += 1
                    End If

                Case "prev"
                    If 1 = _gridAlarmsSelectedCol Then
                        _gridAlarmsSelectedCol = alarm_count - 1
                    Else
                        _gridAlarmsSelectedCol -= 1
                    End If

            End Select

            ' Raises low values to column 1, e.g. -1 becomes 0 after "next" and then 1. An unknown
            ' direction changes nothing but this clamp.
            If _gridAlarmsSelectedCol < 1 Then
                _gridAlarmsSelectedCol = 1
            End If

            changeBandAlarmBGColor(_gridAlarmsSelectedCol)
            HighLightAlarm()

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True at once if the requested mode is already active. Otherwise it switches the
    ''' spectrum, resets the X axis to start at 0, stretches the horizontal cursor line to the new
    ''' maximum, reapplies zoom, centring and scrollbar, and rewrites the alarm grid's frequency
    ''' cells. On an exception the function returns its default False.
    ''' </summary>
    Private Function SpeedModeChanged(ByVal speed_type As Byte) As Boolean
        Try
            If atd.demod.Spec.Speed_CurrentMode = speed_type Then
                Return True
            End If

            _demodCalculations.ChangeSpeedMode(speed_type, _chartLineChart_Spectrum, _chartLineChart_VLine)

            chart.ChartArea.AxisX.Min = 0
            chart.ChartArea.AxisX.Max = _chartLineChart_Spectrum.MaxX
            _chartLineChart_HLine.X(1) = _chartLineChart_Spectrum.MaxX

            If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                chart.ChartArea.AxisX.Text = MultiLang.Translate("Frequency (Hz)")
                _speedmultiplier = 1
            Else ' RPM
                chart.ChartArea.AxisX.Text = MultiLang.Translate("Speed (RPM)")
                ' The factor 60 converts Hz to RPM for display, e.g. 25 Hz shows as 1500.
                _speedmultiplier = 60
            End If

            _chartingObj.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(DirectCast(atd.demod.Spec, ResultsBaseClass).chGroup_Prm), CboScale.SelectedIndex)
            _chartingObj.CenterAxisOnPoint(chart, _chartLineChart_VLine.X(0), DirectCast(atd.demod.Spec, ResultsBaseClass).chGroup_Prm, 0)
            _chartingObj.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(DirectCast(atd.demod.Spec, ResultsBaseClass).chGroup_Prm), ScrollHChart)


            _chartingObj.SetAxisAnnoFormat(chart.ChartArea.AxisY)

            'alarm grid
            Dim spreadSheet As FarPoint.Win.Spread.SheetView = GridAlarms.ActiveSheet
            Dim columnCount As Int16 = CType(spreadSheet.Columns.Count - 1, Int16)
            Dim col As Int16
            For col = 1 To columnCount

                ' Each alarm column's Tag must hold a String array with at least three entries of
                ' Hz values; Val turns non-numeric text into 0. Rows 1, 2 and 6 show these values
                ' times the factor, e.g. "12.5" in RPM mode shows as "750".
                Dim alarmParameters() As String = CType(spreadSheet.Columns(col).Tag, String())
                spreadSheet.Cells(1, col).Text = Format(Val(alarmParameters(0)) * _speedmultiplier, "0.###")
                spreadSheet.Cells(2, col).Text = Format(Val(alarmParameters(1)) * _speedmultiplier, "0.###")
                spreadSheet.Cells(6, col).Text = Format(Val(alarmParameters(2)) * _speedmultiplier, "0.###")

            Next
            SetAlarmGrid()
            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, " in SpeedModeChanged :: FormDemodSpectrum")

            Exit Try
        End Try
    End Function
    ''' <summary>
    ''' Acts on the first row flagged BandSelected; if none exists, indexing throws and the method
    ''' returns False. The test is marked unsaved only when the add succeeds.
    ''' </summary>
    Public Function AddNewBandAlarm(ByRef new_alarm_dataset As DataSet) As Boolean 'Save Button Event
        Try
            Dim new_alarm_row() As DataRow = new_alarm_dataset.Tables("BandAlarms").Select("BandSelected=True")
            If _bandAlarms.AddNewBandAlarm(new_alarm_row(0)) Then
                setDataSaved(atd, False)
            End If

            ' LCOrderSeq is compared as quoted text, and more than one match means the sequence is
            ' shared, so the alarm's display position is changed.
            Dim selected_rows() As DataRow = new_alarm_dataset.Tables("BandAlarms").Select("LCOrderSeq='" & new_alarm_row(0)("LCOrderSeq") & "'")
            If selected_rows.Length > 1 Then
                _demodCalculations.ChangeDisplayPosition(new_alarm_row(0))
            End If

            SetAlarmGrid()
            ' Selection uses LCOrderSeq as the grid column index, so the column order is assumed
            ' to follow the sequence numbers.
            _gridAlarmsSelectedCol = new_alarm_row(0)("LCOrderSeq")
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' After a successful edit the caller's dataset is replaced with a fresh copy of the live band
    ''' alarms, so later edits start from the saved state. On an exception the function returns its
    ''' default False.
    ''' </summary>
    Public Function EditBandAlarm(ByRef NewAlarmDS As DataSet) As Boolean 'Save Button Event
        Try
            Dim new_alarm_row() As DataRow = NewAlarmDS.Tables("BandAlarms").Select("BandSelected=True")

            If _bandAlarms.Edit(new_alarm_row(0)) Then
                setDataSaved(atd, False)
            End If

            SetAlarmGrid()
            _gridAlarmsSelectedCol = new_alarm_row(0)("LCOrderSeq")
            changeBandAlarmBGColor(_gridAlarmsSelectedCol)
            NewAlarmDS = Nothing
            NewAlarmDS = atd.demod.dsBandAlarms.Copy()

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Function
    Public Function DeleteSelectedBandAlarm(ByRef new_alarm_dataset As DataSet) As Boolean 'Save Button Event
        Try
            Dim new_alarm_row() As DataRow = new_alarm_dataset.Tables("BandAlarms").Select("BandSelected=True")
            ' The grid is rebuilt only when the delete succeeds, but the selection is cleared to
            ' -1 either way.
            If _bandAlarms.deleteRowFromATDDemodTest(new_alarm_row(0)) Then
                setDataSaved(atd, False)
                SetAlarmGrid()
            End If

            _gridAlarmsSelectedCol = -1
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Function
    ''' <summary>
    ''' The column is taken as given without a range check, unlike SelectAlarms, which clamps it to
    ''' 1 or more.
    ''' </summary>
    Public Sub selectBandAlarm(ByVal selection As Short)
        Try
            _gridAlarmsSelectedCol = selection
            changeBandAlarmBGColor(_gridAlarmsSelectedCol)
            HighLightAlarm()
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub


    Private Sub CalcSpeedByPolePassMenu_click(sender As Object, e As EventArgs)
        ' Pole-pass speed is requested with True and mechanical speed below with False, the only
        ' difference between these two handlers.
        CalculateSpeedChangeRequested(atd.demod.Spec.PolePassSpeed, True)
    End Sub

    Private Sub CalcSpeedByMechanicalMenu_click(sender As Object, e As EventArgs)
        CalculateSpeedChangeRequested(atd.demod.Spec.MechanicalSpeed, False)
    End Sub
End Class
