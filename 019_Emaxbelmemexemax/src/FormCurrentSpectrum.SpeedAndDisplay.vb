' Holds the current-spectrum form's speed selection, chart redraws, window-function switching,
' chart-option toggles and test-data grid. A speed is picked from the X position of the vertical
' line series, stored as the fault-frequency value, and then run through the rotor-evaluation
' calculator. The result is saved with SaveRotorEvaluationData, the test is flagged unsaved and
' the harmonics are redrawn. The active test data `atd` is shared state: it is handed to the
' calculator before each calculation. The chart series fields are re-read by position after every
' spectrum redraw, because later code reaches the vertical line through `_chartLineChart_VLine`.
Imports C1.Win.C1Chart
Imports belmemex.common
Imports belmemex.util
Imports Newtonsoft.Json
Imports Emax.belmemex.common
Imports ZenroLin.belmemex.emax

Partial Public Class FormCurrentSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData
#Region "Variables"


#End Region
#Region "Sub Option Events"
    'Rotor analysis
    Private Sub CalculateSpeedInternally(calculate_speed As Boolean)
        ' The calculator is pointed at this form's test data first, so either calculation below
        ' works on the current `atd`. When `calculate_speed` is True, speed and slip are both
        ' computed; otherwise `calcSlipSpeed` runs.
        _rotEvalCalculations.atd = atd

        'spectrum
        If calculate_speed = True Then
            _rotEvalCalculations.calcSpeedAndSlip()
        Else
            _rotEvalCalculations.calcSlipSpeed()
        End If
    End Sub

    ''' <summary>
    ''' Centers the chart on the chosen frequency. A negative or zero FPFreq counts as unset: for
    ''' example, -1 is clamped to 0, the spectrum's maximum-amplitude frequency is used instead, and
    ''' the vertical checkbox is cleared.
    ''' </summary>
    Private Sub CenterAndMoveToPeak()
        Dim peak As Single

        ' make sure fpfreq is initialized
        '------------------------------------------------------------
        If atd.RotEval.FPFreq < 0 Then atd.RotEval.FPFreq = 0

        peak = atd.RotEval.FPFreq
        If peak = 0 Then
            peak = atd.RotEval.Spec.MaxAmpFreq1_Spectrum
            chkVerticle.Checked = False
        Else
            chkVerticle.Checked = True
        End If

        ' The axis is centered on the primary chart group first, then the cursor is placed on
        ' series 6, which is the position the vertical line series is read from.
        _chartingRef.CenterAxisOnPoint(chart, peak, atd.RotEval.Spec.chGroup_Prm, 0)

        ' put the cursor on the lines peak
        _chartingRef.MoveToPeak(chart, atd.RotEval.Spec.chGroup_Prm, 6, peak)
        DisplayGridSpectrum(False)
    End Sub

    Private Sub SelectSpeedMenu_click(sender As System.Object, e As System.EventArgs)
        SelectSpeed()
    End Sub

    ''' <summary>
    ''' When `bypass_speed_change` is True, the speed is always recalculated from the line position,
    ''' whether or not the line is shown. When `set_data_saved_changed` is False, the test is kept
    ''' marked as saved and setDataSaved is skipped.
    ''' </summary>
    Sub SelectSpeed(Optional bypass_speed_change As Boolean = False,
                    Optional set_data_saved_changed As Boolean = True)
        Try

            'this gets called from programattically selected speed
            If (bypass_speed_change = True) Then
                If set_data_saved_changed = False Then atd.com.m_IsTestSaved = True
                _rotEvalCalculations.atd = atd
                ' FPFreq must be set before CenterAndMoveToPeak, which reads it. A line at X = 0
                ' makes the centering fall back to the maximum-amplitude peak.
                atd.RotEval.FPFreq = _chartLineChart_VLine.X(0)
                atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
                CenterAndMoveToPeak()
                _rotEvalCalculations.calcSpeedAndSlip()

                DisplayGridTestData(False)
                Dim sl As New SaveRotorEvaluationData(atd)
                sl.Update_RotEval_SpeedChanged()
                If set_data_saved_changed = True Then
                    FormControlSharedMethods.setDataSaved(atd, False)
                End If
                showHarmonics(True)
                ShowFreqFP()
                'the user has selected speed
                Exit Sub
            End If

            ' If the vertical line is not shown, no speed is recalculated. Only the grid refresh,
            ' save and harmonics steps below run.
            If _chartLineChart_VLine.Display = SeriesDisplayEnum.Show Then
                _rotEvalCalculations.atd = atd
                ' the form is initialized, or not currently showing an rpm,
                'so user wants to change rpm.
                If atd.com.isAutoTest Then
                    If isFormInitialize Then
                        ' the current rpm is the one in the database, 
                        ' which was set when auto found the best speed.
                        ' preserve this by not recalculating speed
                        atd.RotEval.FPFreq = _chartLineChart_VLine.X(0)
                        atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
                        CenterAndMoveToPeak()
                        _rotEvalCalculations.calcSpeedAndSlip()

                    Else
                        ' Here the direction is reversed: the stored speed gives the frequency,
                        ' and the line is moved to it. ChangeSpeed runs only when the speed status
                        ' code is 0.
                        atd.RotEval.FPFreq = EmaxCalculations.SpeedFreq(atd.com.vType.MaxAmpFreq1_111,
                                                             atd.RotEval.Spec.SynchSpeed,
                                                             atd.RotEval.Speed,
                                                             atd.com.m_NPPoles,
                                                             atd.com.m_Mode)
                        _chartLineChart_VLine.X(0) = atd.RotEval.FPFreq
                        CenterAndMoveToPeak()
                        If atd.RotEval.Speed_lc_status = 0 Then
                            ChangeSpeed(atd.RotEval.Speed, False)
                        End If
                    End If
                Else
                    ' For a manual test, the line position the user set drives FPFreq, the
                    ' synchronous speed and the speed/slip calculation.
                    atd.RotEval.FPFreq = _chartLineChart_VLine.X(0)
                    atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
                    CenterAndMoveToPeak()
                    _rotEvalCalculations.calcSpeedAndSlip()
                End If
            End If
            ' Common tail for the non-bypass paths. It refreshes the grid values, saves the speed
            ' change and redraws harmonics and the FP frequency.
            DisplayGridTestData(False)
            Dim s As New SaveRotorEvaluationData(atd)
            s.Update_RotEval_SpeedChanged()
            If set_data_saved_changed = True Then
                FormControlSharedMethods.setDataSaved(atd, False)
            End If
            showHarmonics(True)
            ShowFreqFP()
        Catch ex As Exception
            Throw ex
        End Try


    End Sub
#End Region ' Sub Option Events
#Region "Correct Displayed Data"
    Private Sub CorrectDisplayedDataMenu_click(sender As System.Object, e As System.EventArgs)
        ' LP technology tests get only a message, and no dialog is opened.
        If _refs.UI.activeselection.testHistory.tech_type_id = ClsUEsensors.enum_tech_type.LP Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim form As FormCorrectionsDialog
            ' The dialog receives the test data, the parent form, the UI reference and the
            ' assembly location before FormInitialize. It is disposed once the modal ShowDialog
            ' returns.
            form = New FormCorrectionsDialog(_refs, Me)
            form.SetActiveTestData = atd
            form.SetParentForm = Me
            form.setUiRef(UI)
            form.SetAssemblyLocation = assemblyLocation
            form.FormInitialize()

            form.StartPosition = FormStartPosition.CenterParent
            form.ShowDialog(Me)
            form.Dispose()
        End If
    End Sub

    Sub CorrectDisplayUpdated()
        ' Redraws the rotor evaluation and flags the test as unsaved.
        DisplayUpdater.UpdateRotEval(atd, isFormInitialize, 1)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

#End Region 'Correct Displayed Data
#Region "Harmonics"
    Private Sub HarmonicsMenu_click(sender As System.Object, e As System.EventArgs)
        ' Flips harmonics to the opposite of the menu's current check state, then refreshes the FP
        ' frequency display.
        showHarmonics(Not _harmonicsMenu.Checked)
        ShowFreqFP()
    End Sub

#End Region 'Harmonics
#Region "Rotor Analysis"
    Private Sub windowFunctionChange(ByVal tool_strip_menu_item As ToolStripMenuItem,
                                     ByVal window_function As Integer)

        ' Choosing the window function that is already checked does nothing, so no recalculation
        ' or save happens.
        If tool_strip_menu_item.Checked = True Then
            Exit Sub
        End If

        Dim m As ToolStripMenuItem

        ' Every sibling item in the owning menu is unchecked, so only the chosen window function
        ' stays checked.
        For Each m In tool_strip_menu_item.Owner.Items
            m.Checked = False
        Next


        tool_strip_menu_item.Checked = True
        atd.RotEval.WindowsFunction = window_function

        ' Saving, flagging unsaved, unchecking harmonics and clearing the table label happen only
        ' if the spectrum recalculation succeeds. On failure, the new menu check and
        ' WindowsFunction value remain set.
        If WindowsFunctionChanged() Then
            Dim y As New SaveRotorEvaluationData(atd)
            y.Update_RotEval_WinFunctions()
            FormControlSharedMethods.setDataSaved(atd, False)
            _harmonicsMenu.Checked = False
            ClearTableLabel(True, False)
            Exit Sub
        End If

    End Sub

    Private Sub ShowPatternsMenu_Click(sender As System.Object, e As System.EventArgs)
        ' here we toggle the showMarkers button
        ' the saveResults code is already  working on this menu which was called showMarkers,
        ' but is really showpatterns
        changeMenuButtonCheck(_showPatternsMenu)
        ' The same pattern setting goes to both the chart and its legend, and both are refreshed
        ' so they stay consistent.
        _chartingRef.SetPatternUse(chart, atd.RotEval.Spec.chGroup_Prm, 0, 3, _showPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.RotEval.Spec.chGroup_Prm, 0, 3, _showPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    Private Sub ShowMarkersMenu_Click(sender As System.Object, e As System.EventArgs)
        changeMenuButtonCheck(_showMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.RotEval.Spec.chGroup_Prm, 0, 3, _showMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.RotEval.Spec.chGroup_Prm, 0, 3, _showMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    ''' <summary>
    ''' Flips the item's Checked state. Callers then read the new state to apply it to the chart.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)

        With menuitem
            ' This is the check Box
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

#End Region 'Rotor Analysis

#Region "manage Eval table"


#End Region

    Public Property ActiveTestData As ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ActiveTestData)
            atd = value
        End Set
    End Property
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            ' Always True for this form.
            Return True
        End Get
    End Property
    ' This is the one click within the form
    Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        Me.SendFormToFront(atd, sender.text)
    End Sub
    Private Sub Form_Closed(sender As System.Object, e As System.EventArgs) Handles Me.Closed
        ' Child forms are released only when the close-all flag is set.
        If atd.com.CloseAll Then FormControlSharedMethods.ReleaseChildren(atd)
    End Sub
    Sub showForm()
        MyBase.Show()
    End Sub
    ''' <summary>
    ''' Recalculates the spectrum with the current window function and returns False without
    ''' touching the chart if that fails. After the redraw, chart series 0–6 are taken as I1, I2,
    ''' I3, alarm, alert, blue and the vertical line, and legend series 0–2 as I1–I3. The slider
    ''' keeps the current scale index.
    ''' </summary>
    Private Function WindowsFunctionChanged() As Boolean
        If Not _rotEvalCalculations.CalcSpectrum(Nothing, True, 1) Then
            Return False
        End If
        _rotEvalGraphs.Spectrum(chart, ChartLegend, atd, True)
        With chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            _chartLineChart_I1 = .Item(0)
            _chartLineChart_I2 = .Item(1)
            _chartLineChart_I3 = .Item(2)
            _chartLineChart_Alarm = .Item(3)
            _chartLineChart_Alert = .Item(4)
            _chartLineChart_Blue = .Item(5)
            _chartLineChart_VLine = .Item(6)
        End With

        With ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            _chartLinelegend_I1 = .Item(0)
            _chartLinelegend_I2 = .Item(1)
            _chartLinelegend_I3 = .Item(2)
        End With

        _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
        setLinesToShow()
        Dim s15 As New SaveRotorEvaluationData(atd)
        s15.Update_RotEval_WinFunctions()
        DisplayGridSpectrum(True)
        DisplayGridTestData(True)
        Return True
    End Function
    ' THIS IS FOR drawing test data. If you need to draw things like eval lines etc that have nothing to do with 
    ' the raw data etc then do it above
    Sub DisplayChanged()
        Try
            ' Any exception in these steps is caught and ignored, so the steps after the failing
            ' one do not run.
            _rotEvalGraphs.Spectrum(chart, ChartLegend, atd, True)
            With chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
                _chartLineChart_I1 = .Item(0)
                _chartLineChart_I2 = .Item(1)
                _chartLineChart_I3 = .Item(2)
                _chartLineChart_Alarm = .Item(3)
                _chartLineChart_Alert = .Item(4)
                _chartLineChart_Blue = .Item(5)
                _chartLineChart_VLine = .Item(6)
            End With

            With ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
                _chartLinelegend_I1 = .Item(0)
                _chartLinelegend_I2 = .Item(1)
                _chartLinelegend_I3 = .Item(2)
            End With

            setLinesToShow()
            ' always set the scroll to 4
            cboScale.SelectedIndex = 4
            ' The slider is set after the scale index, so it uses index 4.
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            DisplayGridSpectrum(True)
            DisplayGridTestData(True)
            ' The probe label is computed first and then written, together with its caption, into
            ' the chart's XML info.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, Nothing)
            _chartingRef.EditChartInfo(atd.RotEval.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub setLinesToShow()
        ' NOTE FOR THIS GRAPH I3 is the parameter that is being charged not I1 !!

        ' click it on and off so the lines are correctly in the legend

        Dim allControls() As CheckBox = {chkAlarms, chkI1, chkI2, chkI3}
        Dim X As Short
        For X = 0 To allControls.GetUpperBound(0)
            ' Toggling twice leaves each checkbox in its original state while the series status is
            ' reapplied, in the order alarms, I1, I2, I3.
            ChgSeriesStatus(allControls(X))
            ChgSeriesStatus(allControls(X))
        Next
    End Sub

    Private Sub InitializeNamePlateData()
        Try

            Dim panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True,
                                                     "", True, atd.com.m_AssetSummayPanel)
            ' The first child control of the created panel is kept as the nameplate grid. The
            ' panel is then filled into its container.
            gridNamePlate = panel.Controls(0)

            PanelNamePlate.Controls.Add(panel)

            panel.Dock = DockStyle.Fill

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Row indices are assigned only when `initialize` is True: rows 2–4 hold RMS, 6–8 hold FLA and
    ''' 10–11 hold speed and slip, all in column 1. A call with False relies on these indices having
    ''' been set before. Exceptions are swallowed.
    ''' </summary>
    Private Sub DisplayGridTestData(initialize As Boolean)
        Try
            Dim sheet As FarPoint.Win.Spread.SheetView = gridTestData.ActiveSheet

            If initialize Then
                ' RMS Amps
                _grRMS_I1 = 2
                _grRMS_I2 = 3
                _grRMS_I3 = 4

                ' FLA
                _grFLA_I1 = 6
                _grFLA_I2 = 7
                _grFLA_I3 = 8

                ' Speed & Slip
                _grSpeed = 10
                _grSlip = 11

            End If

            ' RMS Amps
            sheet.Cells(_grRMS_I1, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS1_Spectrum, "#.00")
            sheet.Cells(_grRMS_I2, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS2_Spectrum, "#.00")
            sheet.Cells(_grRMS_I3, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS3_Spectrum, "#.00")

            If atd.com.m_NPFLA <> 0 Then
                ' FLA Amps
                sheet.Cells(_grFLA_I1, 1).Text = Format((atd.RotEval.Spec.CurrentTotRMS1_Spectrum / atd.com.m_NPFLA) * 100, "#.00")
                sheet.Cells(_grFLA_I2, 1).Text = Format((atd.RotEval.Spec.CurrentTotRMS2_Spectrum / atd.com.m_NPFLA) * 100, "#.00")
                sheet.Cells(_grFLA_I3, 1).Text = Format((atd.RotEval.Spec.CurrentTotRMS3_Spectrum / atd.com.m_NPFLA) * 100, "#.00")
            End If


            ' Speed and Slip
            If atd.RotEval.Speed_lc_status = ClsUEsensors.enumLCcodes.lc_status_gp Then
                ' With a good status, numeric speed and slip are shown.
                sheet.Cells(_grSpeed, 1).Text = Format(atd.RotEval.Speed, "#.00")
                sheet.Cells(_grSlip, 1).Text = Format(atd.RotEval.Slip, "#.00")
            Else
                ' With any other status, the speed and slip values are treated as exception codes.
                ' They are looked up through the Alert Alarm component and translated for display.
                Dim ref = UI.getComponentRef("Alert Alarm")
                Dim exceptionData As Object = Nothing
                sheet.Cells(_grSpeed, 1).Text = MultiLang.Translate(ref.lookupException(atd.RotEval.Speed, exceptionData))
                sheet.Cells(_grSlip, 1).Text = MultiLang.Translate(ref.lookupexception(atd.RotEval.Slip, exceptionData))
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
