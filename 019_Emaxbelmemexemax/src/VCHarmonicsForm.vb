' Shows a harmonics chart for the active test with nine series: three phase currents, three phase
' voltages and three line-to-line voltages. It pairs the chart with a legend chart, check boxes
' that show or hide each series, linear or dB plotting, and a zoom combo with a horizontal scroll
' bar. FormInitialize must run once after construction: PowerGraphs builds both charts, the nine
' plot and nine legend series are cached, the zoom list is filled, the check states are applied
' and the report data set is created and filled. DisplayChanged repeats the build for new data and
' reapplies the user's choices. Every check box change goes through ChgSeriesStatus, which updates
' the series and legend, replots in the current PlotMode and refreshes the group toggle buttons.
Imports C1.Win.C1Chart
Imports ZenroLin.belmemex.emax
Imports belmemex.util

Public Class VCHarmonicsForm
    Implements ISaveTestData

    ''' <summary>
    ''' Shared reference holder; UI, Report and pdo below all read through it.
    ''' </summary>
    Private _refs As ReferenceObjects
    Private _powerGraphs As PowerGraphs
    ''' <summary>
    ''' Charting component looked up by name in the constructor; because it is typed Object, its
    ''' SetSlider, ChartZoom, SliderScroll and similar calls are bound at run time.
    ''' </summary>
    Private _chartingRef As Object
    Private TestSelection As Object
    Private DialogInputResult As String
    Private firstAvailableSeries As Short
    Private selectedPoint As Long
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    Private cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V2 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V3 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V12 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V23 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_V13 As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Plot series cached from the primary chart group; ChgSeriesStatus writes their Display, so
    ''' they must be assigned before any check box handler runs.
    ''' </summary>
    Private cLine_I1 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_I2 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_I3 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_V1 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_V2 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_V3 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_V12 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_V23 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_V13 As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Holds LinearPlot or dBPlot once a plot has been drawn and starts at 0, which matches
    ''' neither, so the first linear or dB selection is never skipped by the guards in
    ''' optLinear_Checked and optDB_Checked.
    ''' </summary>
    Private PlotMode As Integer
    Const LinearPlot As Short = 1
    Const dBPlot As Short = 2
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Private HarmonicsMenu As ToolStripMenuItem
    Private rawDataButton As ToolStripMenuItem
    Private menuBar As New MenuStrip
    ''' <summary>
    ''' Gates the zoom and scroll handlers: while False, changing cboScale or ScrollHChart does not
    ''' zoom or scroll the chart. It is also passed to the plotting calls in SelectOptLinear and
    ''' SelectOptDB.
    ''' </summary>
    Public isFormInitialize As Boolean

    ''' <summary>
    ''' The active test data is stored before InitializeComponent, so anything the designer code
    ''' triggers can already reach atd. The charts are not built here; FormInitialize does that.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects, ByRef testResults As ActiveTestData)
        MyBase.New(refs)
        _refs = refs
        Me.ActiveTestData = testResults
        InitializeComponent()
        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    Public WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property
    Public WriteOnly Property setTestSelectionRef As Object
        Set(value As Object)
            TestSelection = value
        End Set
    End Property
    ''' <summary>
    ''' Public wrapper over atd, the test data record that every chart, report and save call in this
    ''' form reads.
    ''' </summary>
    Public Property ActiveTestData As ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ActiveTestData)
            atd = value
        End Set
    End Property
    ''' <summary>
    ''' Always True for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Records this form's hash code as the selected form and the Emax name as the active selection
    ''' group in the shared UI object.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub
    Public WriteOnly Property ReturnDialogInput As String
        Set(value As String)
            DialogInputResult = value
        End Set
    End Property

    ''' <summary>
    ''' The clicked menu item's text names the form to bring forward, and it is resolved against
    ''' atd.
    ''' </summary>
    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub
    Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub
    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Child forms are released only when the shared CloseAll flag is set; otherwise closing
        ' leaves them open.
        If (atd.com.CloseAll) Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Sub showForm()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Must run once before the form is used. Any exception is rethrown to the caller, unlike
    ''' DisplayChanged, which shows its errors instead.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            ' Initialize the form
            _powerGraphs.VCHarmonics(chart, ChartLegend, atd)
            ' Set up the series connections
            Dim seriesCollection As ChartDataSeriesCollection = chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
            ' Fixed mapping of series index to quantity: 0 to 2 are I1 to I3, 3 to 5 are V1 to V3,
            ' and 6 to 8 are V12, V23 and V13. It relies on VCHarmonics building the series in
            ' that order, and the legend uses the same order.
            cLine_I1 = seriesCollection(0)
            cLine_I2 = seriesCollection(1)
            cLine_I3 = seriesCollection(2)
            cLine_V1 = seriesCollection(3)
            cLine_V2 = seriesCollection(4)
            cLine_V3 = seriesCollection(5)
            cLine_V12 = seriesCollection(6)
            cLine_V23 = seriesCollection(7)
            cLine_V13 = seriesCollection(8)
            Dim lseriesCollection As ChartDataSeriesCollection = ChartLegend.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = lseriesCollection(0)
            cLinelegend_I2 = lseriesCollection(1)
            cLinelegend_I3 = lseriesCollection(2)
            cLinelegend_V1 = lseriesCollection(3)
            cLinelegend_V2 = lseriesCollection(4)
            cLinelegend_V3 = lseriesCollection(5)
            cLinelegend_V12 = lseriesCollection(6)
            cLinelegend_V23 = lseriesCollection(7)
            cLinelegend_V13 = lseriesCollection(8)
            ' Index 0 is the full view, and the loop adds indices 1 to 7 as powers of two. For
            ' example i = 2 gives 2 ^ 2 = 4, so index 2 reads "x 4".
            cboScale.Items.Add(MultiLang.Translate("Full"))

            For i As Integer = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ i))
            Next i
            ' Set while isFormInitialize is still False, so the SelectedIndexChanged handler does
            ' not zoom; SetSlider applies the x 4 view to the axis and scroll bar directly.
            cboScale.SelectedIndex = 2
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            ' Currents and line-to-line voltages start visible and phase voltages start hidden.
            ' Each change raises CheckedChanged, which needs the cached series above to be set.
            chkI1.Checked = True
            chkI2.Checked = True
            chkI3.Checked = True
            chkV1.Checked = False
            chkV2.Checked = False
            chkV3.Checked = False
            chkV12.Checked = True
            chkV23.Checked = True
            chkV13.Checked = True

            ' CheckedChanged fires only when a value actually changes, so each box is applied
            ' explicitly here. This makes the series, legend and toggle buttons match the check
            ' states whatever the designer defaults were.
            ChgSeriesStatus(chkI1)
            ChgSeriesStatus(chkI2)
            ChgSeriesStatus(chkI3)
            ChgSeriesStatus(chkV1)
            ChgSeriesStatus(chkV2)
            ChgSeriesStatus(chkV3)
            ChgSeriesStatus(chkV12)
            ChgSeriesStatus(chkV23)
            ChgSeriesStatus(chkV13)
            ' If this changes the radio button, its handler runs SelectOptLinear while PlotMode is
            ' still 0 and isFormInitialize is still False.
            optLinear.Checked = True

            ScrollHChart.Value = 0
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)

            ' Fresh data set for this form's chart report. CreateChartDataSet is expected to add
            ' the ReportInfo and GraphInfo tables that AddReportInfo and AddGraphInfo fill.
            atd.power.vc_Harm.dsChartXML = New DataSet("powerSpectrum")
            _chartingRef.CreateChartDataSet(atd.power.vc_Harm.dsChartXML)
            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.power.vc_Harm.FormID(atd.com.m_TestTypeId)
            ' From here on, zoom and scroll changes by the user reach the chart.
            isFormInitialize = True
            ' Opens the form with the bottom control panel hidden, unless graph-only is already
            ' checked.
            MenuShowGraphOnly()
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Private ReadOnly Property UI() As Object
        Get
            Return _refs.UI
        End Get
    End Property
    Private ReadOnly Property Report() As Object
        Get
            Return _refs.Report
        End Get
    End Property
    Private ReadOnly Property pdo() As Object
        Get
            Return _refs.Pdo
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds the charts from the current atd, for example after new data arrives. The user's
    ''' series choices, plot mode and probe label are kept, but the zoom is reset to x 4 and
    ''' scrolled to the start.
    ''' </summary>
    Public Sub DisplayChanged()
        ' A failure part way through leaves the chart only partly refreshed; the error is shown
        ' to the user, and DisplayUpdater goes on refreshing the other open windows.
        Try

            ' VCHarmonics rebuilds the series, so the cached references below are fetched again;
            ' the old ones would no longer point at the plotted data.
            _powerGraphs.VCHarmonics(chart, ChartLegend, atd)
            ' Set up the series connections
            Dim seriesCollection As ChartDataSeriesCollection = chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
            cLine_I1 = seriesCollection(0)
            cLine_I2 = seriesCollection(1)
            cLine_I3 = seriesCollection(2)
            cLine_V1 = seriesCollection(3)
            cLine_V2 = seriesCollection(4)
            cLine_V3 = seriesCollection(5)
            cLine_V12 = seriesCollection(6)
            cLine_V23 = seriesCollection(7)
            cLine_V13 = seriesCollection(8)
            Dim lseriesCollection As ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(atd.power.vc_Harm.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = lseriesCollection(0)
            cLinelegend_I2 = lseriesCollection(1)
            cLinelegend_I3 = lseriesCollection(2)
            cLinelegend_V1 = lseriesCollection(3)
            cLinelegend_V2 = lseriesCollection(4)
            cLinelegend_V3 = lseriesCollection(5)
            cLinelegend_V12 = lseriesCollection(6)
            cLinelegend_V23 = lseriesCollection(7)
            cLinelegend_V13 = lseriesCollection(8)
            ' Reapplies the current check box states to the newly fetched series and legend
            ' entries.
            setLinesToShow()
            ' isFormInitialize is still True here, so if the index changes, the handler zooms and
            ' stores ScaleIndex in atd.
            cboScale.SelectedIndex = 2
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            ' The dB branch also runs SelectOptLinear first, because that is what resets the
            ' zoom to x 4 and recentres the axis. SelectOptDB changes only the plotted values
            ' and PlotMode. The fresh data is linear, so SelectOptLinear runs as before
            ' initialization (no conversion from dB).
            isFormInitialize = False
            If optLinear.Checked = True Then
                SelectOptLinear()
            Else
                SelectOptLinear()
                isFormInitialize = True
                SelectOptDB()
            End If
            isFormInitialize = True
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
            ' Updates the existing chart info rows with the current probe label. At first load,
            ' AddChartInfo adds those rows.
            _chartingRef.EditChartInfo(atd.power.vc_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Runs ChgSeriesStatus for each of the nine boxes. The array order does not matter, because
    ''' ChgSeriesStatus picks the series by box name.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim c(0 To 8) As CheckBox
        c(0) = chkI1
        c(1) = chkI2
        c(2) = chkI3
        c(3) = chkV1
        c(4) = chkV2
        c(5) = chkV3
        c(6) = chkV12
        c(7) = chkV13
        c(8) = chkV23
        Dim i As Short
        For i = 0 To c.GetUpperBound(0)
            ChgSeriesStatus(c(i))
            ChgSeriesStatus(c(i))
        Next
    End Sub

    ''' <summary>
    ''' Applies the chosen zoom and remembers its index in atd.power.vc_Harm.ScaleIndex, but only
    ''' once initialization has finished.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScale.SelectedIndexChanged
        If isFormInitialize Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.power.vc_Harm.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' Scrolls the zoomed X axis to follow the scroll bar, but only after initialization.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(sender As Object, e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_Harm.chGroup_Prm), ScrollHChart)
        End If
    End Sub

    ''' <summary>
    ''' All twelve toggle buttons share PhaseSelection, which reads the clicked button's name to
    ''' decide which boxes to set and whether to check or clear them.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(sender As Object, e As EventArgs) Handles cmdToggleIOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleIOn_Click(sender As Object, e As EventArgs) Handles cmdToggleIOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVOff_Click(sender As Object, e As EventArgs) Handles cmdToggleVOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVOn_Click(sender As Object, e As EventArgs) Handles cmdToggleVOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVVOff_Click(sender As Object, e As EventArgs) Handles cmdToggleVVOff.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdToggleVVOn_Click(sender As Object, e As EventArgs) Handles cmdToggleVVOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase1Off_Click(sender As Object, e As EventArgs) Handles cmdTogglePhase1Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase1On_Click(sender As Object, e As EventArgs) Handles cmdTogglePhase1On.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase2Off_Click(sender As Object, e As EventArgs) Handles cmdTogglePhase2Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase2On_Click(sender As Object, e As EventArgs) Handles cmdTogglePhase2On.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase3Off_Click(sender As Object, e As EventArgs) Handles cmdTogglePhase3Off.Click
        PhaseSelection(sender)
    End Sub

    Private Sub cmdTogglePhase3On_Click(sender As Object, e As EventArgs) Handles cmdTogglePhase3On.Click
        PhaseSelection(sender)
    End Sub

    Private Sub chkI3_CheckedChanged(sender As Object, e As EventArgs) Handles chkI3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI1_CheckedChanged(sender As Object, e As EventArgs) Handles chkI1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI2_CheckedChanged(sender As Object, e As EventArgs) Handles chkI2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV1_CheckedChanged(sender As Object, e As EventArgs) Handles chkV1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV2_CheckedChanged(sender As Object, e As EventArgs) Handles chkV2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV3_CheckedChanged(sender As Object, e As EventArgs) Handles chkV3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV12_CheckedChanged(sender As Object, e As EventArgs) Handles chkV12.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV23_CheckedChanged(sender As Object, e As EventArgs) Handles chkV23.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV13_CheckedChanged(sender As Object, e As EventArgs) Handles chkV13.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    ''' <summary>
    ''' Sets three check boxes at once. Any name containing "off", in any case, clears them;
    ''' otherwise they are checked. Each box whose value actually changes raises CheckedChanged, so
    ''' one click can replot up to three times. Groups are by quantity (I, V, VV) or by phase, where
    ''' phase 1 is I1, V1 and V12, phase 2 is I2, V2 and V23, and phase 3 is I3, V3 and V13. An
    ''' unmatched name does nothing.
    ''' </summary>
    Private Sub PhaseSelection(c As Control)
        Dim checkedValue As Boolean = True
        If (c.Name.ToLower().Contains("off")) Then checkedValue = False
        Select Case c.Name
            Case "cmdToggleIOff", "cmdToggleIOn"
                chkI1.Checked = checkedValue
                chkI2.Checked = checkedValue
                chkI3.Checked = checkedValue
            Case "cmdToggleVOff", "cmdToggleVOn"
                chkV1.Checked = checkedValue
                chkV2.Checked = checkedValue
                chkV3.Checked = checkedValue
            Case "cmdToggleVVOff", "cmdToggleVVOn"
                chkV12.Checked = checkedValue
                chkV23.Checked = checkedValue
                chkV13.Checked = checkedValue
            Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
                chkI1.Checked = checkedValue
                chkV1.Checked = checkedValue
                chkV12.Checked = checkedValue
            Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
                chkI2.Checked = checkedValue
                chkV2.Checked = checkedValue
                chkV23.Checked = checkedValue
            Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
                chkI3.Checked = checkedValue
                chkV3.Checked = checkedValue
                chkV13.Checked = checkedValue
        End Select
    End Sub

    ''' <summary>
    ''' Maps a box to its series. Checked shows the plot series and its legend entry; unchecked
    ''' excludes the series and drops the legend entry. Then the chart is replotted in the current
    ''' PlotMode, and the toggle buttons are refreshed. A box with any other name returns before the
    ''' replot.
    ''' </summary>
    Private Sub ChgSeriesStatus(c As CheckBox)
        Dim j As Integer = -1
        Dim checkboxChecked As Boolean = c.Checked, currentStatus As C1.Win.C1Chart.SeriesDisplayEnum
        currentStatus = SeriesDisplayEnum.Exclude
        If (checkboxChecked) Then currentStatus = SeriesDisplayEnum.Show
        Select Case c.Name
            Case "chkI1"
                cLine_I1.Display = currentStatus
                cLinelegend_I1.LegendEntry = checkboxChecked
            Case "chkI2"
                cLine_I2.Display = currentStatus
                cLinelegend_I2.LegendEntry = checkboxChecked
            Case "chkI3"
                cLine_I3.Display = currentStatus
                cLinelegend_I3.LegendEntry = checkboxChecked
            Case "chkV1"
                cLine_V1.Display = currentStatus
                cLinelegend_V1.LegendEntry = checkboxChecked
            Case "chkV2"
                cLine_V2.Display = currentStatus
                cLinelegend_V2.LegendEntry = checkboxChecked
            Case "chkV3"
                cLine_V3.Display = currentStatus
                cLinelegend_V3.LegendEntry = checkboxChecked
            Case "chkV12"
                cLine_V12.Display = currentStatus
                cLinelegend_V12.LegendEntry = checkboxChecked
            Case "chkV23"
                cLine_V23.Display = currentStatus
                cLinelegend_V23.LegendEntry = checkboxChecked
            Case "chkV13"
                cLine_V13.Display = currentStatus
                cLinelegend_V13.LegendEntry = checkboxChecked
            Case Else
                Return
        End Select
        VCFFTChartPlotting.ReplotHarmonicsChart(atd, chart, PlotMode)

        cmdButtonDisplay(c.Name)

    End Sub

    ''' <summary>
    ''' Refreshes the On/Off toggle buttons for the two groups the named box belongs to: its
    ''' quantity group first, then its phase group. Val of a Boolean gives -1 for True and 0 for
    ''' False, so three checked boxes sum to -3 (only Off enabled), none sum to 0 (only On enabled),
    ''' and any mix enables both.
    ''' </summary>
    Private Sub cmdButtonDisplay(name As String)
        Dim On_ As String = MultiLang.Translate("On")
        Dim checkedCount As Integer

        Select Case name
            Case "chkI1", "chkI2", "chkI3"
                checkedCount = Val(chkI1.Checked) + Val(chkI2.Checked) + Val(chkI3.Checked)
                If (checkedCount = -3) Then
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = False
                ElseIf (checkedCount = 0) Then
                    cmdToggleIOff.Enabled = False
                    cmdToggleIOn.Enabled = True
                Else
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = True
                End If

            Case "chkV1", "chkV2", "chkV3"
                checkedCount = Val(chkV1.Checked) + Val(chkV2.Checked) + Val(chkV3.Checked)
                If (checkedCount = -3) Then
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = False
                ElseIf (checkedCount = 0) Then
                    cmdToggleVOff.Enabled = False
                    cmdToggleVOn.Enabled = True
                Else
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = True
                End If

            Case "chkV12", "chkV23", "chkV13"
                checkedCount = Val(chkV12.Checked) + Val(chkV23.Checked) + Val(chkV13.Checked)
                If (checkedCount = -3) Then
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = False
                ElseIf (checkedCount = 0) Then
                    cmdToggleVVOff.Enabled = False
                    cmdToggleVVOn.Enabled = True
                Else
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = True
                End If
            Case Else
                Return

        End Select

        Dim Off_ As String = MultiLang.Translate("On")

        ' Phase groups match PhaseSelection: phase 1 is I1, V1 and V12, phase 2 is I2, V2 and V23,
        ' and phase 3 is I3, V3 and V13.
        Select Case name
            Case "chkI1", "chkV1", "chkV12"
                checkedCount = Val(chkI1.Checked) + Val(chkV1.Checked) + Val(chkV12.Checked)
                If (checkedCount = -3) Then
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = False
                ElseIf (checkedCount = 0) Then
                    cmdTogglePhase1Off.Enabled = False
                    cmdTogglePhase1On.Enabled = True
                Else
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = True
                End If

            Case "chkI2", "chkV2", "chkV23"
                checkedCount = Val(chkI2.Checked) + Val(chkV2.Checked) + Val(chkV23.Checked)
                If (checkedCount = -3) Then
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = False
                ElseIf (checkedCount = 0) Then
                    cmdTogglePhase2Off.Enabled = False
                    cmdTogglePhase2On.Enabled = True
                Else
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = True
                End If
            Case "chkI3", "chkV3", "chkV13"
                checkedCount = Val(chkI3.Checked) + Val(chkV3.Checked) + Val(chkV13.Checked)
                If (checkedCount = -3) Then
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = False
                ElseIf (checkedCount = 0) Then
                    cmdTogglePhase3Off.Enabled = False
                    cmdTogglePhase3On.Enabled = True
                Else
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = True
                End If
            Case Else
                Return
        End Select
    End Sub


    ''' <summary>
    ''' Adds one Name/Display_Name/Value row per report header field to the ReportInfo table.
    ''' Display names come from the first row of the DataAnalysis_Header table in the report label
    ''' definitions. Any exception, such as a missing table or column, is swallowed, and rows added
    ''' before the failure stay.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dt As DataTable = atd.power.vc_Harm.dsChartXML.Tables("ReportInfo")
            Dim R As DataRow

            Dim rds As DataSet = Report.getReportLabelDef

            R = dt.NewRow
            R("Name") = "Title"
            R("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim title = ReportTitle.Generate(assemblyLocation, CInt(atd.power.vc_Harm.FormID(atd.com.m_TestTypeId)), "ShortTitle")
            ' Example: short title "T", asset "A" and test time "D" give "T (A - D)".
            R("Value") = title & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            dt.Rows.Add(R)

            R = dt.NewRow
            R("Name") = "TestName"
            R("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0)("TestName")
            R("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.power.vc_Harm.FormID(atd.com.m_TestTypeId)), "FullTitle")
            dt.Rows.Add(R)

            R = dt.NewRow
            R("Name") = "Reporter"
            R("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            R("Value") = atd.com.m_AgentName
            dt.Rows.Add(R)

            R = dt.NewRow
            R("Name") = "CreatedDate"
            R("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' Uses the current local date and time when the form is set up, not the test time.
            R("Value") = Format(Now, "MM/dd/yyyy")
            dt.Rows.Add(R)

            R = dt.NewRow
            R("Name") = "TestDate"
            R("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            R("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(R)

            R = dt.NewRow
            R("Name") = "AssetName"
            R("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            R("Value") = atd.com.m_AssetName
            dt.Rows.Add(R)

            R = dt.NewRow
            R("Name") = "AssetLocation"
            R("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            R("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(R)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds the probe label and its value as chart info. Any exception is swallowed, so the form
    ''' still opens.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.power.vc_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds the single GraphInfo row. Displayed_Data and Scale start empty; UpdateGraphInfo fills
    ''' them.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim dt As DataTable = atd.power.vc_Harm.dsChartXML.Tables("GraphInfo")
            Dim R As DataRow
            Dim rds As DataSet = Report.getReportLabelDef
            R = dt.NewRow
            R("ShowGraph") = "True"
            R("Name") = MultiLang.Translate("VC Harmonics")
            R("Type") = "Bar"
            R("Displayed_Data") = ""
            R("Scale_Display_Name") = rds.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            R("Scale") = ""
            dt.Rows.Add(R)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes to row 0, so it relies on AddGraphInfo having added that row; if not, the exception
    ''' is swallowed. Scale is blank for the full view (index 0); otherwise it holds the item text,
    ''' for example "x 4" at index 2.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Try
            Dim dt As DataTable = atd.power.vc_Harm.dsChartXML.Tables("GraphInfo")
            If PlotMode = LinearPlot Then
                dt.Rows(0)("Displayed_Data") = MultiLang.Translate("Linear")
            Else
                dt.Rows(0)("Displayed_Data") = MultiLang.Translate("DB")
            End If
            If cboScale.SelectedIndex = 0 Then
                dt.Rows(0)("Scale") = ""
            Else
                dt.Rows(0)("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' CheckedChanged fires for both the box being checked and unchecked, so the guard ignores
    ''' unchecking and a repeat selection of the mode already shown.
    ''' </summary>
    Private Sub optLinear_Checked(sender As Object, e As EventArgs) Handles optLinear.CheckedChanged
        If (PlotMode = LinearPlot Or optLinear.Checked = False) Then Return
        SelectOptLinear()
    End Sub
    ''' <summary>
    ''' Plots linear values and resets the view to x 4. If the combo is already at index 2, setting
    ''' it raises no change event, so ChartZoom is called directly; otherwise the index change zooms
    ''' through its handler, provided isFormInitialize is True. Finally the axis is centred on the
    ''' group's smallest X and the scroll bar goes back to its start.
    ''' </summary>
    Private Sub SelectOptLinear()
        VCHarmonicsChartPlotting.vcHarmonics_ConvertAndPlotLinear(atd, chart, isFormInitialize)
        PlotMode = LinearPlot
        Dim seriesindex As Short = atd.power.vc_Harm.chGroup_Prm
        If cboScale.SelectedIndex = 2 Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(seriesindex), cboScale.SelectedIndex, ScrollHChart)
        Else
            cboScale.SelectedIndex = 2
        End If
        _chartingRef.CenterAxisOnPoint(chart, chart.ChartGroups(seriesindex).ChartData.MinX, seriesindex, 0)
        ScrollHChart.Value = 0
    End Sub
    ''' <summary>
    ''' Same guard as optLinear_Checked: only a newly checked dB option replots.
    ''' </summary>
    Private Sub optDB_Checked(sender As Object, e As EventArgs) Handles optDB.CheckedChanged
        If (PlotMode = dBPlot Or optDB.Checked = False) Then Return
        SelectOptDB()
    End Sub
    ''' <summary>
    ''' Unlike SelectOptLinear, this leaves the zoom and scroll position as they are.
    ''' </summary>
    Private Sub SelectOptDB()
        VCHarmonicsChartPlotting.vcHarmonics_ConvertAndPlotDB(atd, chart, isFormInitialize)
        PlotMode = dBPlot
    End Sub
    ''' <summary>
    ''' Builds the right-click menu that switches between the full form and the graph only. It
    ''' starts with Show All checked. Any exception is rethrown.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True
            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' The checked-state guard keeps the height from growing twice. Showing the bottom panel adds
    ''' its height back to the form.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then Return
        PanelBottom.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width = Me.Width
        Me.Height = Me.Height + PanelBottom.Height
    End Sub

    ''' <summary>
    ''' Mirror of MenuShowAll: hides the bottom panel and shrinks the form by the panel's height,
    ''' once only.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Return
        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width
        Me.Height = Me.Height - PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub
    ''' <summary>
    ''' A left-button drag starts a chart drag and drop when Ctrl is held or the pointer is over the
    ''' legend. It passes the form ID twice and the current zoom index.
    ''' </summary>
    Private Sub chart_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        If (e.Button = System.Windows.Forms.MouseButtons.Left) Then
            If (Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.Legend) Then
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.power.vc_Harm.FormID(atd.com.m_TestTypeId),
                                            atd.power.vc_Harm.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub

#Region "NotUsed"
    Private Sub PanelTop_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub
#End Region

    ''' <summary>
    ''' Saves atd through a SavePowerData wrapper. True is returned whenever SaveTest returns; an
    ''' exception from SaveTest reaches the caller instead.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function
End Class
