' Runs the power calculation, draws the resulting spectrum chart with its legend, and then keeps
' each plotted series, its legend entry and its cursor-grid row in step with one checkbox per
' series. FormInitialize builds the chart and caches references to its series and grid rows, and
' it must run before any handler. The checkbox handlers route to ChgSeriesStatus. The toggle
' buttons route to PhaseSelection, which sets groups of checkboxes, so those same handlers fire.
' DisplayChanged redraws the chart and fetches the cached references again. The isFormInitialize
' flag keeps the scale and scroll handlers idle until setup has finished.
Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.SharedMethods
Imports belmemex.util
Imports ZenroLin.belmemex.common
Imports ZenroLin.belmemex.emax

Partial Public Class FormVCFFT
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Returns False only when Calc_vc_FFT fails, before any chart is drawn. The order of steps
    ''' matters: series references exist only after VCFFT draws the chart, and the cursor rows must
    ''' be cached before any checkbox is set, because each checkbox change writes to a cRow_ field.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try

            Spreads.defaultGridSetup(GridCursor, FarPoint.Win.Spread.OperationMode.ReadOnly)
            initMenu()
            AddContextMenus()
            _chartingRef = UI.getComponentRef("Charting")
            power = New calculations.Power(ReferenceObjects.CreateReferenceObject(UI), atd)
            If Not power.Calc_vc_FFT() Then Return False
            _powerGraphs.VCFFT(chart, ChartLegend, atd)
            ' Primary group indices are fixed: 0 to 2 are the I1 to I3 lines and 3 is the vertical
            ' cursor line, whose X(0) the scale handler reads. These indices must match the order
            ' in which VCFFT adds the series.
            With chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
                cLine_I1 = .Item(0)
                cLine_I2 = .Item(1)
                cLine_I3 = .Item(2)
                cLineChart_VLine = .Item(3)
            End With

            ' Secondary group order is V1, V2, V3, V12, V23, V13, with V23 before V13.
            ' ChgSeriesStatus matches by checkbox name, so this order only has to agree with
            ' VCFFT.
            With chart.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
                cLine_V1 = .Item(0)
                cLine_V2 = .Item(1)
                cLine_V3 = .Item(2)
                cLine_V12 = .Item(3)
                cLine_V23 = .Item(4)
                cLine_V13 = .Item(5)
            End With

            ' The legend's primary group has only the three current entries, because the cursor
            ' line has no legend counterpart.
            With ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
                cLinelegend_I1 = .Item(0)
                cLinelegend_I2 = .Item(1)
                cLinelegend_I3 = .Item(2)
            End With

            With ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
                cLinelegend_V1 = .Item(0)
                cLinelegend_V2 = .Item(1)
                cLinelegend_V3 = .Item(2)
                cLinelegend_V12 = .Item(3)
                cLinelegend_V23 = .Item(4)
                cLinelegend_V13 = .Item(5)
            End With


            ' Must come before the checkbox assignments below. Each Checked change that actually
            ' changes the value fires ChgSeriesStatus, which sets cRow_ visibility.
            InitializeGridCursor()
            InitializeNamePlateData()

            ' CheckedChanged fires only when the value changes. Setting V12, V23 and V13 to True
            ' and then to False therefore fires their handler at least once whatever the designer
            ' state was, and leaves those three series hidden. The other series run the handler
            ' here only if they started unchecked.
            chkI1.Checked = True
            chkI2.Checked = True
            chkI3.Checked = True
            chkV1.Checked = True
            chkV2.Checked = True
            chkV3.Checked = True
            chkV12.Checked = True
            chkV23.Checked = True
            chkV13.Checked = True
            chkVerticle.Checked = True

            chkV12.Checked = False
            chkV23.Checked = False
            chkV13.Checked = False

            Dim i As Int16
            ' Index 0 is "Full", and indices 1 to 4 read x 2, x 4, x 8 and x 16. The index itself
            ' is the zoom level passed to SetSlider and ChartZoom. Setting SelectedIndex here does
            ' nothing in the handler, because isFormInitialize is still False.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            For i = 1 To 4
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
            Next
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' Holds the integers 3 through 21, which is 19 items, so SelectedIndex 3 selects the
            ' value 6.
            For i = 3 To 21
                cboTol.Items.Add(i)
            Next
            cboTol.SelectedIndex = 3


            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.power.ProbeSetting, UI.activeSelection.dsServerProbes)

            SetReportTitle(assemblyLocation, atd.power.vc_FFT, atd)
            ' A fresh DataSet is created on each initialization. CreateChartDataSet fills it, and
            ' DisplayChanged later updates it through EditChartInfo.
            atd.power.vc_FFT.dsChartXML = New DataSet("powerSpectrum")
            _chartingRef.CreateChartDataSet(atd.power.vc_FFT.dsChartXML)

            optDB.Checked = True
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.power.vc_FFT.FormID(atd.com.m_TestTypeId)
            ' Set only after the combos are filled, so the scale and scroll handlers start acting
            ' from here on.
            isFormInitialize = True

            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)

            Return True
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' VCFFT rebuilds the chart, so every series reference is fetched again. Otherwise the
    ''' checkboxes and cursor would act on the old series. Any exception here is shown and
    ''' leaves the display partly updated.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            _powerGraphs.VCFFT(chart, ChartLegend, atd)
            With chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
                cLine_I1 = .Item(0)
                cLine_I2 = .Item(1)
                cLine_I3 = .Item(2)
                cLineChart_VLine = .Item(3)
            End With

            With chart.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
                cLine_V1 = .Item(0)
                cLine_V2 = .Item(1)
                cLine_V3 = .Item(2)
                cLine_V12 = .Item(3)
                cLine_V23 = .Item(4)
                cLine_V13 = .Item(5)
            End With

            With ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
                cLinelegend_I1 = .Item(0)
                cLinelegend_I2 = .Item(1)
                cLinelegend_I3 = .Item(2)
            End With

            With ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
                cLinelegend_V1 = .Item(0)
                cLinelegend_V2 = .Item(1)
                cLinelegend_V3 = .Item(2)
                cLinelegend_V12 = .Item(3)
                cLinelegend_V23 = .Item(4)
                cLinelegend_V13 = .Item(5)
            End With

            ' The freshly drawn series do not yet reflect the checkboxes, so each checkbox state
            ' is applied again without changing Checked.
            setLinesToShow()
            InitializeGridCursor()
            ' Because isFormInitialize is now True, this fires the scale handler whenever the
            ' index actually changes from nonzero, zooming out to Full and centering on the cursor
            ' before SetSlider resets the slider.
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' SelectOptDB always runs first. In linear mode, SelectOptLinear is then applied on
            ' top of the dB state.
            If optLinear.Checked Then
                SelectOptDB()
                SelectOptLinear()
            Else
                SelectOptDB()
            End If

            ' Probe text is refreshed and also written into the chart DataSet, together with the
            ' probe label caption.
            lblValProbeSetting.Text = GetProbeIdDisplay(atd.power.ProbeSetting)
            _chartingRef.EditChartInfo(atd.power.vc_FFT.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text,
                "", True)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' ChgSeriesStatus reads only the current Checked value, so calling it twice gives the same
    ''' display and never raises CheckedChanged. The array order (V13 before V23) is irrelevant,
    ''' because matching is by name.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim ctls As CheckBox() = {chkI1, chkI2, chkI3, chkV1, chkV2, chkV3, chkV12, chkV13, chkV23}

        For ixctl As Int16 = 0 To ctls.GetUpperBound(0)
            ChgSeriesStatus(ctls(ixctl))
            ChgSeriesStatus(ctls(ixctl))
        Next
    End Sub

    Private Sub InitializeNamePlateData()
        Try
            ' The first child control of the returned panel is taken as the nameplate grid, and
            ' the whole panel fills PanelNP.
            Dim pnl = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True,
                                    atd.com.m_AssetSummayPanel)

            gridNamePlate = pnl.Controls(0)
            PanelNP.Controls.Add(pnl)
            pnl.Dock = DockStyle.Fill

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Rows are fetched again after UpdateCursorGrid. Rows 2 to 10 map to I1, I2, I3, V1, V2, V3,
    ''' V12, V23 and V13, and rows 0 and 1 belong to no series.
    ''' </summary>
    Private Sub InitializeGridCursor()

        UpdateCursorGrid()

        With GridCursor.ActiveSheet
            cRow_I1 = .Rows(2)
            cRow_I2 = .Rows(3)
            cRow_I3 = .Rows(4)

            cRow_V1 = .Rows(5)
            cRow_V2 = .Rows(6)
            cRow_V3 = .Rows(7)
            cRow_V12 = .Rows(8)
            cRow_V23 = .Rows(9)
            cRow_V13 = .Rows(10)

        End With

    End Sub

    ''' <summary>
    ''' After zooming, the cursor line's X is located in m_xPointData with FindPoint. CInt rounds
    ''' that index, and the first series' X at that index becomes the new axis center, so the cursor
    ''' stays in view at the new zoom.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cboScale.SelectedIndexChanged

        If isFormInitialize Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm),
                cboScale.SelectedIndex, ScrollHChart)
            ' The selected zoom index is stored on vc_FFT.ScaleIndex for the test data.
            atd.power.vc_FFT.ScaleIndex = sender.SelectedIndex

            Dim chgGroup As Byte = atd.power.vc_FFT.chGroup_Prm
            Dim iPt As Single = ChartDataPoints.FindPoint(atd.power.vc_FFT.m_xPointData, cLineChart_VLine.X(0),
                atd.com.m_Mode)
            Dim tempVar As Single = chart.ChartGroups(chgGroup).ChartData.SeriesList(0) _
                .X(CInt(iPt))

            _chartingRef.CenterAxisOnPoint(chart, tempVar, chgGroup, 0)
        End If

    End Sub

    ''' <summary>
    ''' Scroll changes move the X axis window only after initialization.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ScrollHChart.ValueChanged

        If isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm),
                ScrollHChart)
        End If
    End Sub

    ''' <summary>
    ''' Every toggle button passes itself to PhaseSelection, which reads the button's name to decide
    ''' both the group and the on or off state.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdToggleIOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleIOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleIOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdToggleVOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleVOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdToggleVVOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdToggleVVOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdTogglePhase1Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdTogglePhase1On.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdTogglePhase2Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase2On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdTogglePhase2On.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase3Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdTogglePhase3Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase3On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdTogglePhase3On.Click
        PhaseSelection(sender)
    End Sub

    ''' <summary>
    ''' Every series checkbox hands itself to ChgSeriesStatus, which matches it by Name.
    ''' </summary>
    Private Sub chkI3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkI3.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkI1.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkI2.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkV1.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkV2.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkV3.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkV12.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV23_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkV23.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkV13.CheckedChanged

        ChgSeriesStatus(sender)
    End Sub


    ''' <summary>
    ''' Any name containing "off" in any case sets False, and all others set True. For example,
    ''' cmdTogglePhase2Off clears chkI2, chkV2 and chkV23. Each checkbox that actually changes
    ''' raises its CheckedChanged, which updates the chart. A name that matches no case changes
    ''' nothing.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        Dim setVal As Boolean = True
        If c.Name.ToLower.Contains("off") Then setVal = False

        Select Case c.Name
            Case "cmdToggleIOff", "cmdToggleIOn"
                chkI1.Checked = setVal
                chkI2.Checked = setVal
                chkI3.Checked = setVal

            Case "cmdToggleVOff", "cmdToggleVOn"
                chkV1.Checked = setVal
                chkV2.Checked = setVal
                chkV3.Checked = setVal

            Case "cmdToggleVVOff", "cmdToggleVVOn"
                chkV12.Checked = setVal
                chkV23.Checked = setVal
                chkV13.Checked = setVal

            ' Phase groups pair each phase with one line-to-line series: 1 with V12, 2 with V23
            ' and 3 with V13.
            Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
                chkI1.Checked = setVal
                chkV1.Checked = setVal
                chkV12.Checked = setVal

            Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
                chkI2.Checked = setVal
                chkV2.Checked = setVal
                chkV23.Checked = setVal

            Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
                chkI3.Checked = setVal
                chkV3.Checked = setVal
                chkV13.Checked = setVal
        End Select
    End Sub

    ''' <summary>
    ''' Applies one checkbox state to three places: the chart line (Show or Hide), its legend entry
    ''' and its cursor-grid row. The cached references must already be set, or the assignment fails.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim checkStatus As Boolean = c.Checked
        Dim showStatus As SeriesDisplayEnum = SeriesDisplayEnum.Hide
        If checkStatus Then showStatus = SeriesDisplayEnum.Show
        Select Case c.Name
            Case "chkI1"
                cLine_I1.Display = showStatus
                cLinelegend_I1.LegendEntry = checkStatus
                cRow_I1.Visible = checkStatus

            Case "chkI2"
                cLine_I2.Display = showStatus
                cLinelegend_I2.LegendEntry = checkStatus
                cRow_I2.Visible = checkStatus

            Case "chkI3"
                cLine_I3.Display = showStatus
                cLinelegend_I3.LegendEntry = checkStatus
                cRow_I3.Visible = checkStatus

            Case "chkV1"
                cLine_V1.Display = showStatus
                cLinelegend_V1.LegendEntry = checkStatus
                cRow_V1.Visible = checkStatus

            Case "chkV2"
                cLine_V2.Display = showStatus
                cLinelegend_V2.LegendEntry = checkStatus
                cRow_V2.Visible = checkStatus

            Case "chkV3"
                cLine_V3.Display = showStatus
                cLinelegend_V3.LegendEntry = checkStatus
                cRow_V3.Visible = checkStatus

            Case "chkV12"
                cLine_V12.Display = showStatus
                cLinelegend_V12.LegendEntry = checkStatus
                cRow_V12.Visible = checkStatus

            Case "chkV23"
                cLine_V23.Display = showStatus
                cLinelegend_V23.LegendEntry = checkStatus
                cRow_V23.Visible = checkStatus

            Case "chkV13"
                cLine_V13.Display = showStatus
                cLinelegend_V13.LegendEntry = checkStatus
                cRow_V13.Visible = checkStatus

            ' An unknown checkbox name leaves without calling cmdButtonDisplay.
            Case Else
                Exit Sub
        End Select

        ' Runs only after a known series has been updated, and receives the checkbox name.
        cmdButtonDisplay(c.Name)
    End Sub

End Class
