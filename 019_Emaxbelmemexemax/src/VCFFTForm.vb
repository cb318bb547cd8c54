' Shows a three-phase voltage and current FFT. FormInitialize computes the spectrum through
' calculations.Power and has PowerGraphs build the chart and legend. It then binds the nine
' plotted series (I1–I3, V1–V3, V12/V23/V13), their legend entries and their cursor-grid rows into
' fields, so one checkbox can show or hide all three together. A vertical marker series in the
' primary group acts as a cursor: moving it, finding a peak or switching between linear and dB
' plotting refreshes the grid, whose column 1 holds live values and whose columns from 2 onward
' hold saved cursors. Zoom and scroll handlers wait for isFormInitialize, and the plot-mode
' handlers return when that mode is already active. The dataset in atd.power.vc_FFT.dsChartXML
' gets chart, report and graph info, and DisplayChanged repeats the series binding whenever the
' chart is rebuilt.
#Region "Imports"

Imports C1.Win.C1Chart
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.ChartDataPoints
Imports belmemex.util.Spreads
Imports belmemex.util.MultiLang

#End Region
Partial Public Class VCFFTForm
    Implements ISaveTestData

    ''' <summary>
    ''' Set True only as the last step of a successful FormInitialize. The zoom and scroll handlers
    ''' do nothing until then, so setting cboScale during startup does not zoom the chart.
    ''' </summary>
    Public isFormInitialize As Boolean
    Dim _refs As ReferenceObjects
    Dim _powerGraphs As PowerGraphs
	''' <summary>
	''' The charting helper is typed as Object, so its members (SetSlider, ChartZoom, MoveMarkerBy
	''' and the rest) are bound late. A misspelled member or wrong argument fails only at run time.
	''' </summary>
	Dim _chartingRef As Object
    Dim TestSelection As Object

    ''' <summary>
    ''' The calculator built in FormInitialize. optDB_Checked builds its own local calculator
    ''' instead of using this one.
    ''' </summary>
    Private power As calculations.Power
    ''' <summary>
    ''' Name of the saved cursor being edited. gridSpectrum_CellDoubleClick loads it from row 0 of a
    ''' grid column and writes it back when the dialog returns OK.
    ''' </summary>
    Private CursorName As String
    Dim DialogInputResult As String
    ''' <summary>
    ''' Index into the FFT point data at the vertical cursor's X, set by FindPoint in
    ''' UpdateCursorGrid.
    ''' </summary>
    Dim selectedPoint As Long
	''' <summary>
	''' ClearTableLabel returns without clearing anything when this holds -1.
	''' </summary>
	Dim firstAvailableSeries As Short
	Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' The vertical cursor line, series 3 of the primary chart group. Its X(0) is the cursor
    ''' position read by zoom, peak search and every grid update.
    ''' </summary>
    Dim cLineChart_VLine As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Legend copies of the plotted series. ChgSeriesStatus toggles their LegendEntry so the legend
    ''' lists only the visible lines.
    ''' </summary>
    Dim cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_V1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_V2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_V3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_V12 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_V23 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_V13 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Currents sit in the primary chart group at indexes 0–2. Phase and line-to-line voltages sit
    ''' in the secondary group at indexes 0–5. FormInitialize and DisplayChanged bind these fields.
    ''' </summary>
    Dim cLine_I1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_I2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_I3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V12 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V23 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V13 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_VLine As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Cursor-grid rows 2 to 10, in the same order as the series. ChgSeriesStatus hides each row
    ''' together with its line.
    ''' </summary>
    Dim cRow_I1 As FarPoint.Win.Spread.Row
    Dim cRow_I2 As FarPoint.Win.Spread.Row
    Dim cRow_I3 As FarPoint.Win.Spread.Row
    Dim cRow_V1 As FarPoint.Win.Spread.Row
    Dim cRow_V2 As FarPoint.Win.Spread.Row
    Dim cRow_V3 As FarPoint.Win.Spread.Row
    Dim cRow_V12 As FarPoint.Win.Spread.Row
    Dim cRow_V23 As FarPoint.Win.Spread.Row
    Dim cRow_V13 As FarPoint.Win.Spread.Row

    ''' <summary>
    ''' Stays 0 until the first plot, then holds LinearPlot or dBPlot. The option handlers compare
    ''' against it to skip a mode already on screen.
    ''' </summary>
    Dim PlotMode As Integer
    Const LinearPlot As Short = 1
    Const dBPlot As Short = 2

    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem

#Region "MenuItem declarations"
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem

	Private HarmonicsMenu As ToolStripMenuItem
	Private rawDataButton As ToolStripMenuItem
    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
#End Region
#Region "Menu Functions"
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
	Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem
#End Region

    ''' <summary>
    ''' ActiveTestData is set before InitializeComponent runs. The mouse handlers are attached with
    ''' AddHandler rather than Handles. FormInitialize later replaces the charting reference taken
    ''' here from refs with the one from UI.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects, ByRef testResults As ZenroLin.belmemex.emax.ActiveTestData)
		MyBase.New(refs)
		_refs = refs
		ActiveTestData = testResults
        'Calls form designer required by the Windows Form Designer
        InitializeComponent()

		_powerGraphs = New PowerGraphs(_refs)
		_chartingRef = _refs.GetComponentRef("Charting")
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
    End Sub

    ''' <summary>
    ''' assemblyLocation is passed to ReportTitle.Generate in AddReportInfo, so it should be set
    ''' before FormInitialize runs.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal value As Object)
            TestSelection = value
        End Set
    End Property

	''' <summary>
	''' Wraps the atd field that nearly every method here reads for FFT data, chart group indexes
	''' and test details.
	''' </summary>
	Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
		Get
			Return atd
		End Get
		Set(value As ZenroLin.belmemex.emax.ActiveTestData)
			atd = value
		End Set
	End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property
    Public WriteOnly Property setCursorName() As String
        Set(ByVal value As String)
            CursorName = value
        End Set
    End Property

    ''' <summary>
    ''' Each time the form gains focus, it records its hash code as the selected open form and
    ''' Emax.name as the active selection group.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' The clicked menu item's text names the window brought to the front for this test.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim _windowName As String = sender.text
        SendFormToFront(atd, _windowName)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    ''' <summary>
    ''' Child forms are released only when the test data's CloseAll flag is set.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Returns False without building the chart when Calc_vc_FFT fails; any other exception is
    ''' rethrown. The order matters: series fields are bound before the grid rows, the rows before
    ''' the checkboxes are set, and the chart dataset before its info rows are added.
    ''' </summary>
    Public Function FormInitialize() As Boolean

        Dim SeriesCount As Short
		Dim PrmCollection As ChartDataSeriesCollection
		Dim SecCollection As ChartDataSeriesCollection
		Dim legendPrimary As ChartDataSeriesCollection
		Dim legendSecondary As ChartDataSeriesCollection

		Try
			' The cursor grid is read-only. Its cells change only through UpdateCursorGrid,
			' ConvertTablesAndLabels and the cursor-name dialog.
			defaultGridSetup(GridCursor, OperationMode.[ReadOnly])

			_chartingRef = UI.getComponentRef("Charting")
			power = New calculations.Power(ReferenceObjects.CreateReferenceObject(UI), atd)
			If Not power.Calc_vc_FFT() Then
				Return False
			End If
			' PowerGraphs fills both chart and legend. The fixed indexes read below depend on the
			' order in which it creates the series.
			_powerGraphs.VCFFT(chart, ChartLegend, atd)
			PrmCollection = chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
			cLine_I1 = PrmCollection(0)
			cLine_I2 = PrmCollection(1)
			cLine_I3 = PrmCollection(2)
			' Index 3 of the primary group is the vertical cursor, not a fourth current.
			cLineChart_VLine = PrmCollection(3)

			SecCollection = chart.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
			cLine_V1 = SecCollection(0)
			cLine_V2 = SecCollection(1)
			cLine_V3 = SecCollection(2)
			cLine_V12 = SecCollection(3)
			cLine_V23 = SecCollection(4)
			cLine_V13 = SecCollection(5)

			legendPrimary = ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
			cLinelegend_I1 = legendPrimary(0)
			cLinelegend_I2 = legendPrimary(1)
			cLinelegend_I3 = legendPrimary(2)

			legendSecondary = ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
			cLinelegend_V1 = legendSecondary(0)
			cLinelegend_V2 = legendSecondary(1)
			cLinelegend_V3 = legendSecondary(2)
			cLinelegend_V12 = legendSecondary(3)
			cLinelegend_V23 = legendSecondary(4)
			cLinelegend_V13 = legendSecondary(5)
			' This must come after the series binding. UpdateCursorGrid reads cLineChart_VLine and
			' the cLine fields, and the checkbox assignments below fire ChgSeriesStatus, which
			' needs the cRow fields bound here.
			InitializeGridCursor()

			' Each assignment that changes a box raises CheckedChanged, so ChgSeriesStatus sets
			' the line, legend entry and grid row, and cmdButtonDisplay sets the toggle buttons.
			' V12, V23 and V13 are checked and then unchecked, so at least one change event fires
			' for them and they end hidden. Checking chkVerticle raises CheckStateChanged, which
			' shows the cursor line and enables its buttons.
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

			' Index 0 is "Full"; the loop adds 2^1 to 2^4, giving "x 2", "x 4", "x 8" and "x 16"
			' at indexes 1–4.
			cboScale.Items.Add(Translate("Full"))
			For SeriesCount = 1 To 4
				cboScale.Items.Add(TranslateFormat("x {0}", 2 ^ SeriesCount))
			Next

			' isFormInitialize is still False, so the change handler does not zoom. SetSlider sets
			' up the scroll bar for the full scale directly.
			cboScale.SelectedIndex = 0
			_chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

			' The tolerance list holds 3 through 21 (19 items), so the item at index n is n + 3.
			' cmdFindPeak_Click relies on that mapping.
			For SeriesCount = 3 To 21
				cboTol.Items.Add(SeriesCount)
			Next

			cboTol.SelectedIndex = 3

			lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), Nothing)

			' A new dataset replaces any earlier one. CreateChartDataSet must supply its tables
			' before AddReportInfo and AddGraphInfo look up ReportInfo and GraphInfo.
			atd.power.vc_FFT.dsChartXML = New DataSet("powerSpectrum")
			_chartingRef.CreateChartDataSet(atd.power.vc_FFT.dsChartXML)
			' AddChartInfo reads lblValProbeSetting, so the probe label is filled in above first.
			AddChartInfo()
			AddReportInfo()
			AddGraphInfo()
			' This raises optDB_Checked. PlotMode is still 0, so the spectrum is plotted in dB,
			' recalculated, and any saved cursor columns are rewritten.
			optDB.Checked = True
			ChartLegend.Header.Text = Translate("Legend")
			FormId = atd.power.vc_FFT.FormID(atd.com.m_TestTypeId)
            ' ctxtMenuShowGraphOnly starts unchecked, so this hides the bottom panel and shrinks
            ' the form by its height. The form therefore opens in graph-only view.
            MenuShowGraphOnly()

			isFormInitialize = True
			Return True
		Catch ex As Exception
			Throw ex
		End Try

	End Function

	''' <summary>
	''' UI, Report and pdo hand back late-bound objects held by the ReferenceObjects passed to the
	''' constructor.
	''' </summary>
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
    ''' Rebuilds the chart from the current atd without recomputing the FFT. It rebinds every series
    ''' field, reapplies the checkbox states, resets the zoom, replots in the active mode and
    ''' updates the probe info. Exceptions are swallowed, so a failure part-way leaves the display
    ''' partly rebuilt.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            Dim PrmCollection As ChartDataSeriesCollection
            Dim SecCollection As ChartDataSeriesCollection
            Dim legendPrimary As ChartDataSeriesCollection
            Dim legendSecondary As ChartDataSeriesCollection

            _powerGraphs.VCFFT(chart, ChartLegend, atd)
            PrmCollection = chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
            cLine_I1 = PrmCollection(0)
            cLine_I2 = PrmCollection(1)
            cLine_I3 = PrmCollection(2)
            cLineChart_VLine = PrmCollection(3)

            SecCollection = chart.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
            cLine_V1 = SecCollection(0)
            cLine_V2 = SecCollection(1)
            cLine_V3 = SecCollection(2)
            cLine_V12 = SecCollection(3)
            cLine_V23 = SecCollection(4)
            cLine_V13 = SecCollection(5)

            legendPrimary = ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = legendPrimary(0)
            cLinelegend_I2 = legendPrimary(1)
            cLinelegend_I3 = legendPrimary(2)

            legendSecondary = ChartLegend.ChartGroups(atd.power.vc_FFT.chGroup_Sec).ChartData.SeriesList
            cLinelegend_V1 = legendSecondary(0)
            cLinelegend_V2 = legendSecondary(1)
            cLinelegend_V3 = legendSecondary(2)
            cLinelegend_V12 = legendSecondary(3)
            cLinelegend_V23 = legendSecondary(4)
            cLinelegend_V13 = legendSecondary(5)

            ' Copies each checkbox's state onto the series and legend entries just bound, since
            ' the fields now point at the objects VCFFT produced.
            setLinesToShow()

            InitializeGridCursor()

            ' isFormInitialize is True by now, so a change of index here runs the zoom handler
            ' before SetSlider resets the scroll bar.
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' Replots in the active mode. When linear is active, dB plotting runs first and the
            ' linear conversion second, which leaves PlotMode at LinearPlot.
            If optLinear.Checked Then
                SelectOptDB()
                SelectOptLinear()
            Else
                SelectOptDB()
            End If

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), Nothing)
            ' Uses EditChartInfo with the same arguments that FormInitialize passed to
            ' AddChartInfo.
            _chartingRef.EditChartInfo(atd.power.vc_FFT.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' ChgSeriesStatus runs twice for each box. It reads Checked each time, so both calls apply the
    ''' same state. chkVerticle is not in the list, so the cursor line keeps its display.
    ''' </summary>
    Private Sub setLinesToShow()
		Dim CheckBoxes() As CheckBox = New CheckBox() {chkI1, chkI2, chkI3, chkV1, chkV2, chkV3, chkV12, chkV13, chkV23}
        Dim currentBox As Short
		For currentBox = 0 To CheckBoxes.GetUpperBound(0)
			ChgSeriesStatus(CheckBoxes(currentBox))
			ChgSeriesStatus(CheckBoxes(currentBox))
		Next
    End Sub

    ''' <summary>
    ''' Refreshes grid column 1 first, then binds rows 2 to 10 to I1, I2, I3, V1, V2, V3, V12, V23
    ''' and V13. Row 0 holds cursor names and row 1 the cursor's X value.
    ''' </summary>
    Private Sub InitializeGridCursor()
        Dim cSheet As FarPoint.Win.Spread.SheetView
        UpdateCursorGrid()
        cSheet = GridCursor.ActiveSheet
        cRow_I1 = cSheet.Rows(2)
        cRow_I2 = cSheet.Rows(3)
        cRow_I3 = cSheet.Rows(4)
        cRow_V1 = cSheet.Rows(5)
        cRow_V2 = cSheet.Rows(6)
        cRow_V3 = cSheet.Rows(7)
        cRow_V12 = cSheet.Rows(8)
        cRow_V23 = cSheet.Rows(9)
        cRow_V13 = cSheet.Rows(10)

    End Sub

    ''' <summary>
    ''' Zooms the X axis to the chosen scale and stores the index in vc_FFT.ScaleIndex. It then
    ''' re-centres on the cursor: FindPoint turns the cursor's X into a point index, and the X of
    ''' series 0 at that index becomes the centre. For example, picking "x 4" (index 2) zooms in,
    ''' and the zoomed window is centred where the vertical line sits.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        Dim X As Byte
        Dim Position, Cursor As Single
        If isFormInitialize Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.power.vc_FFT.ScaleIndex = sender.SelectedIndex

            X = atd.power.vc_FFT.chGroup_Prm
            Cursor = FindPoint(atd.power.vc_FFT.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
            Position = chart.ChartGroups(X).ChartData.SeriesList(0).X(Cursor)
            _chartingRef.CenterAxisOnPoint(chart, Position, X, 0)
        End If
    End Sub

    ''' <summary>
    ''' Once the form is initialised, the X axis scrolls with the scroll bar.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm), ScrollHChart)
        End If
    End Sub

    ''' <summary>
    ''' All twelve toggle-button handlers pass the button to PhaseSelection, which reads both the
    ''' group and the target state from the button's name.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleIOff.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdToggleIOn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleIOn.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdToggleVOff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleVOff.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdToggleVOn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleVOn.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdToggleVVOff_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleVVOff.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdToggleVVOn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdToggleVVOn.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdTogglePhase1Off_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTogglePhase1Off.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdTogglePhase1On_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTogglePhase1On.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdTogglePhase2Off_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTogglePhase2Off.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdTogglePhase2On_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTogglePhase2On.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdTogglePhase3Off_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTogglePhase3Off.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub cmdTogglePhase3On_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTogglePhase3On.Click
        PhaseSelection(eventSender)
    End Sub

    Private Sub chkI3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkI3.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkI1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkI1.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkI2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkI2.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkV1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkV1.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkV2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkV2.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkV3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkV3.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkV12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkV12.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkV23_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkV23.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    Private Sub chkV13_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkV13.CheckedChanged
        ChgSeriesStatus(eventSender)
    End Sub

    ''' <summary>
    ''' Any button whose name contains "off", in any case, unchecks its boxes; every other button
    ''' checks them. Type buttons act on the three boxes of one kind, and phase buttons act on the
    ''' current, voltage and line-to-line box of one phase. Only boxes that actually change raise
    ''' CheckedChanged, and that event updates the series and the buttons.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        Dim c2 As CheckBox
        Dim Status As Boolean
        Status = True
        If c.Name.ToLower.Contains("off") Then
            Status = False
        End If
        ' Names are matched exactly, so a renamed button falls through and changes no checkbox.
        Select Case c.Name
			Case "cmdToggleIOff", "cmdToggleIOn"
				c2 = chkI1
				c2.Checked = Status
				c2 = chkI2
				c2.Checked = Status
				c2 = chkI3
				c2.Checked = Status
			Case "cmdToggleVOff", "cmdToggleVOn"
				c2 = chkV1
				c2.Checked = Status
				c2 = chkV2
				c2.Checked = Status
				c2 = chkV3
				c2.Checked = Status
			Case "cmdToggleVVOff", "cmdToggleVVOn"
				c2 = chkV12
				c2.Checked = Status
				c2 = chkV23
				c2.Checked = Status
				c2 = chkV13
				c2.Checked = Status
			Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
				c2 = chkI1
				c2.Checked = Status
				c2 = chkV1
				c2.Checked = Status
				c2 = chkV12
				c2.Checked = Status
			Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
				c2 = chkI2
				c2.Checked = Status
				c2 = chkV2
				c2.Checked = Status
				c2 = chkV23
				c2.Checked = Status
			Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
				c2 = chkI3
				c2.Checked = Status
				c2 = chkV3
				c2.Checked = Status
				c2 = chkV13
				c2.Checked = Status
		End Select

    End Sub

    ''' <summary>
    ''' Keeps three views of one quantity in step: the chart line's display, its legend entry and
    ''' its cursor-grid row. It dereferences fields bound by FormInitialize, so it cannot run before
    ''' them. A box name not listed returns before the toggle buttons are updated.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim Status As Boolean
        Dim DisplayType As SeriesDisplayEnum
        Status = c.Checked
        DisplayType = SeriesDisplayEnum.Hidden
        If Status = True Then DisplayType = SeriesDisplayEnum.Show
        Select Case c.Name
            Case "chkI1"
                cLine_I1.Display = DisplayType
                cLinelegend_I1.LegendEntry = Status
                cRow_I1.Visible = Status
            Case "chkI2"
                cLine_I2.Display = DisplayType
                cLinelegend_I2.LegendEntry = Status
                cRow_I2.Visible = Status
            Case "chkI3"
                cLine_I3.Display = DisplayType
                cLinelegend_I3.LegendEntry = Status
                cRow_I3.Visible = Status
            Case "chkV1"
                cLine_V1.Display = DisplayType
                cLinelegend_V1.LegendEntry = Status
                cRow_V1.Visible = Status
            Case "chkV2"
                cLine_V2.Display = DisplayType
                cLinelegend_V2.LegendEntry = Status
                cRow_V2.Visible = Status
            Case "chkV3"
                cLine_V3.Display = DisplayType
                cLinelegend_V3.LegendEntry = Status
                cRow_V3.Visible = Status
            Case "chkV12"
                cLine_V12.Display = DisplayType
                cLinelegend_V12.LegendEntry = Status
                cRow_V12.Visible = Status
            Case "chkV23"
                cLine_V23.Display = DisplayType
                cLinelegend_V23.LegendEntry = Status
                cRow_V23.Visible = Status
            Case "chkV13"
                cLine_V13.Display = DisplayType
                cLinelegend_V13.LegendEntry = Status
                cRow_V13.Visible = Status
            Case Else
                Exit Sub
        End Select
        ' Re-evaluates the enabled state of the type and phase toggle buttons covering this box.
        cmdButtonDisplay(c.Name)
    End Sub

    Private Sub cmdButtonDisplay(ByVal name As String)
        Dim ConvCount As Integer
        Dim Status As String
        Dim On_Renamed As String
        On_Renamed = Translate("On")
        Select Case name
            Case "chkI1", "chkI2", "chkI3"
                ConvCount = Val(chkI1.Checked) + Val(chkI2.Checked) + Val(chkI3.Checked)
                If ConvCount = -3 Then
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = False
                ElseIf ConvCount = 0 Then
                    cmdToggleIOff.Enabled = False
                    cmdToggleIOn.Enabled = True
                Else
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = True
                End If
            Case "chkV1", "chkV2", "chkV3"
                ConvCount = Val(chkV1.Checked) + Val(chkV2.Checked) + Val(chkV3.Checked)
                If ConvCount = -3 Then
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = False
                ElseIf ConvCount = 0 Then
                    cmdToggleVOff.Enabled = False
                    cmdToggleVOn.Enabled = True
                Else
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = True
                End If
            Case "chkV12", "chkV23", "chkV13"
                ConvCount = Val(chkV12.Checked) + Val(chkV23.Checked) + Val(chkV13.Checked)
                If ConvCount = -3 Then
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = False
                ElseIf ConvCount = 0 Then
                    cmdToggleVVOff.Enabled = False
                    cmdToggleVVOn.Enabled = True
                Else
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = True
                End If
            Case Else
                Exit Sub
        End Select
        Status = Translate("On")
        ' The second pass regroups the box by phase: phase 1 is I1, V1 and V12; phase 2 is I2, V2
        ' and V23; phase 3 is I3, V3 and V13. This is the same pairing PhaseSelection uses.
        Select Case name
            Case "chkI1", "chkV1", "chkV12"
                ConvCount = Val(chkI1.Checked) + Val(chkV1.Checked) + Val(chkV12.Checked)
                If ConvCount = -3 Then
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = False
                ElseIf ConvCount = 0 Then
                    cmdTogglePhase1Off.Enabled = False
                    cmdTogglePhase1On.Enabled = True
                Else
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = True
                End If
            Case "chkI2", "chkV2", "chkV23"
                ConvCount = Val(chkI2.Checked) + Val(chkV2.Checked) + Val(chkV23.Checked)
                If ConvCount = -3 Then
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = False
                ElseIf ConvCount = 0 Then
                    cmdTogglePhase2Off.Enabled = False
                    cmdTogglePhase2On.Enabled = True
                Else
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = True
                End If
            Case "chkI3", "chkV3", "chkV13"
                ConvCount = Val(chkI3.Checked) + Val(chkV3.Checked) + Val(chkV13.Checked)
                If ConvCount = -3 Then
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = False
                ElseIf ConvCount = 0 Then
                    cmdTogglePhase3Off.Enabled = False
                    cmdTogglePhase3On.Enabled = True
                Else
					cmdTogglePhase3Off.Enabled = True
					cmdTogglePhase3On.Enabled = True
				End If
			Case Else
					Exit Sub
        End Select


    End Sub

    ''' <summary>
    ''' Each add or clear button passes its (table, label) flags to AddTableLabel or
    ''' ClearTableLabel.
    ''' </summary>
    Private Sub cmdAddTables_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAddTables.Click

        AddTableLabel(True, False)
    End Sub

    Private Sub cmdAddLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)
    End Sub
    Private Sub cmdClearLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearLabels.Click
        ClearTableLabel(False, True)
    End Sub

    Private Sub cmdClearTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearTables.Click
        ClearTableLabel(True, False)
    End Sub

    Private Sub cmdClearBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearBoth.Click
        ClearTableLabel(True, True)
    End Sub


    ''' <summary>
    ''' Clearing tables removes every column from index 2 on and keeps column 0 and live cursor
    ''' column 1; with 5 columns, Remove(2, 3) drops columns 2–4. Labels are removed from the last
    ''' index down, so each removal leaves the indexes still to visit unchanged.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
		Dim LabelCount As Short
		Dim CurrentLabel As Integer

		If firstAvailableSeries = -1 Then Return

		If ClearTable Then
			Dim cColumns As FarPoint.Win.Spread.Columns
			Dim colCount As Short
			cColumns = GridCursor.ActiveSheet.Columns
			colCount = cColumns.Count
			cColumns.Remove(2, colCount - 2)
		End If


		If ClearLabel Then
			Dim Labels As C1.Win.C1Chart.LabelsCollection
			Labels = chart.ChartLabels.LabelsCollection
			LabelCount = Labels.Count
			For CurrentLabel = LabelCount - 1 To 0 Step -1
				Labels.RemoveAt(CurrentLabel)
			Next
		End If
    End Sub

    ''' <summary>
    ''' Appends seven rows (Title, TestName, Reporter, CreatedDate, TestDate, AssetName,
    ''' AssetLocation), each with display text from row 0 of DataAnalysis_Header in the report label
    ''' definitions. Exceptions are swallowed, so a failure keeps the rows already added.
    ''' </summary>
    Private Sub AddReportInfo()
        Dim ReportInfoTB As DataTable
        Dim ReportInfoRow As DataRow


        Dim dsLabels As DataSet
        Dim chartTitle As String

        Try

            ReportInfoTB = atd.power.vc_FFT.dsChartXML.Tables("ReportInfo")


            dsLabels = Report.getReportLabelDef

            '****Adds info to the reportInfo Table
            ReportInfoRow = ReportInfoTB.NewRow
            ReportInfoRow.Item("Name") = "Title"
            ReportInfoRow.Item("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            chartTitle = ReportTitle.Generate(assemblyLocation, CType(atd.power.vc_FFT.FormID(atd.com.m_TestTypeId), Integer), "ShortTitle")
            ' Joined as "ShortTitle (AssetName - test time)". Both titles come from the vc_FFT
            ' form ID.
            ReportInfoRow.Item("Value") = chartTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            ReportInfoTB.Rows.Add(ReportInfoRow)
            ReportInfoRow = ReportInfoTB.NewRow
            ReportInfoRow.Item("Name") = "TestName"
            ReportInfoRow.Item("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            ReportInfoRow.Item("Value") = ReportTitle.Generate(assemblyLocation, CType(atd.power.vc_FFT.FormID(atd.com.m_TestTypeId), Integer), "FullTitle")
            ReportInfoTB.Rows.Add(ReportInfoRow)
            ReportInfoRow = ReportInfoTB.NewRow
            ReportInfoRow.Item("Name") = "Reporter"
            ReportInfoRow.Item("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            ReportInfoRow.Item("Value") = atd.com.m_AgentName
            ReportInfoTB.Rows.Add(ReportInfoRow)
            ReportInfoRow = ReportInfoTB.NewRow
            ReportInfoRow.Item("Name") = "CreatedDate"
            ReportInfoRow.Item("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' CreatedDate is today's local date as MM/dd/yyyy, while TestDate is the test's GMT
            ' display string.
            ReportInfoRow.Item("Value") = Format(Now, "MM/dd/yyyy")
            ReportInfoTB.Rows.Add(ReportInfoRow)
            ReportInfoRow = ReportInfoTB.NewRow
            ReportInfoRow.Item("Name") = "TestDate"
            ReportInfoRow.Item("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            ReportInfoRow.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            ReportInfoTB.Rows.Add(ReportInfoRow)
            ReportInfoRow = ReportInfoTB.NewRow
            ReportInfoRow.Item("Name") = "AssetName"
            ReportInfoRow.Item("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            ReportInfoRow.Item("Value") = atd.com.m_AssetName
            ReportInfoTB.Rows.Add(ReportInfoRow)
            ReportInfoRow = ReportInfoTB.NewRow
            ReportInfoRow.Item("Name") = "AssetLocation"
            ReportInfoRow.Item("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            ReportInfoRow.Item("Value") = atd.com.m_AssetLocation
            ReportInfoTB.Rows.Add(ReportInfoRow)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the probe label and value to the chart dataset; any error is ignored.
    ''' </summary>
    Private Sub AddChartInfo()
		Try
			_chartingRef.AddChartInfo(atd.power.vc_FFT.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
		Catch ex As Exception

		End Try
	End Sub

    ''' <summary>
    ''' Adds a single GraphInfo row with Displayed_Data and Scale left empty. UpdateGraphInfo edits
    ''' Rows(0), so it depends on this row existing. Errors are ignored.
    ''' </summary>
    Private Sub AddGraphInfo()

        Dim GraphInfoTB As DataTable
        Dim GraphInfoRow As DataRow

        Dim dsLabels As DataSet

        Try

            GraphInfoTB = atd.power.vc_FFT.dsChartXML.Tables("GraphInfo")
            dsLabels = Report.getReportLabelDef
            '****Adds info to the GraphInfo Table
            GraphInfoRow = GraphInfoTB.NewRow
            GraphInfoRow.Item("ShowGraph") = "True"
            GraphInfoRow.Item("Name") = "Voltage and Current FFT"
            GraphInfoRow.Item("Type") = "XYPlot"
            GraphInfoRow.Item("Displayed_Data") = ""
            GraphInfoRow.Item("Scale_Display_Name") = dsLabels.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            GraphInfoRow.Item("Scale") = ""
            GraphInfoTB.Rows.Add(GraphInfoRow)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Records "Linear" when PlotMode is LinearPlot and "DB" for anything else, including the
    ''' initial 0. Scale is "" at Full, otherwise the item's text, such as "x 8" at index 3.
    ''' </summary>
    Private Sub UpdateGraphInfo()

        Dim GraphInfoTB As DataTable

        Try
            GraphInfoTB = atd.power.vc_FFT.dsChartXML.Tables("GraphInfo")
            If PlotMode = LinearPlot Then
                GraphInfoTB.Rows(0).Item("Displayed_Data") = "Linear"
            Else
                GraphInfoTB.Rows(0).Item("Displayed_Data") = "DB"
            End If
            If cboScale.SelectedIndex = 0 Then
                GraphInfoTB.Rows(0).Item("Scale") = ""
            Else
                GraphInfoTB.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' CheckedChanged also fires on the radio button losing its check, so that call and a repeat of
    ''' the current mode are ignored.
    ''' </summary>
    Private Sub optLinear_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLinear.CheckedChanged
        If PlotMode = LinearPlot Or optLinear.Checked = False Then Exit Sub
        SelectOptLinear()
        ' Saved cursor columns are re-read so they show values in linear units.
        ConvertTablesAndLabels()
    End Sub

    Private Sub SelectOptLinear()
        VCFFTChartPlotting.ConvertAndPlotLinear(atd, chart)
        PlotMode = LinearPlot
        UpdateCursorGrid()
        cboScale.SelectedIndex = 0
    End Sub
    Private Sub optDB_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDB.CheckedChanged
		Dim power As calculations.Power
		' The same guard as optLinear_Checked. After the dB replot, a local calculator built from
		' _refs runs Calc_vc_FFT again before the saved columns are re-read.
		If PlotMode = dBPlot Or optDB.Checked = False Then Exit Sub
		SelectOptDB()
		power = New calculations.Power(_refs, atd)
		power.Calc_vc_FFT()
        ConvertTablesAndLabels()
    End Sub

    ''' <summary>
    ''' Plots through VCFFTChartPlotting, records the mode, refreshes column 1 and returns to full
    ''' scale. Setting SelectedIndex raises the zoom handler only when the index actually changes.
    ''' </summary>
    Private Sub SelectOptDB()
        VCFFTChartPlotting.ConvertAndPlotDB(atd, chart)
        PlotMode = dBPlot
        UpdateCursorGrid()
        cboScale.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The row-0 Tag of each saved column holds the point index it was taken at. The nine Y values
    ''' at that index are rewritten in the current units; for example, a column tagged 120 gets
    ''' cLine_I1.Y(120) in row 2. An error stops the loop and leaves later columns unchanged.
    ''' </summary>
    Private Sub ConvertTablesAndLabels()
        Dim point As Integer
        Dim cSheet As FarPoint.Win.Spread.SheetView
        Dim col As Short

        Try
            cSheet = GridCursor.ActiveSheet
            For col = 2 To cSheet.ColumnCount - 1
                point = cSheet.Cells(0, col).Tag

                cSheet.Cells(2, col).Text = Format(cLine_I1.Y(point), "#.00")
                cSheet.Cells(3, col).Text = Format(cLine_I2.Y(point), "#.00")
                cSheet.Cells(4, col).Text = Format(cLine_I3.Y(point), "#.00")
                cSheet.Cells(5, col).Text = Format(cLine_V1.Y(point), "#.00")
                cSheet.Cells(6, col).Text = Format(cLine_V2.Y(point), "#.00")
                cSheet.Cells(7, col).Text = Format(cLine_V3.Y(point), "#.00")
                cSheet.Cells(8, col).Text = Format(cLine_V12.Y(point), "#.00")
                cSheet.Cells(9, col).Text = Format(cLine_V23.Y(point), "#.00")
                cSheet.Cells(10, col).Text = Format(cLine_V13.Y(point), "#.00")
            Next
        Catch ex As Exception
        End Try
    End Sub


    Private Sub cmdLeft_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub

    Private Sub cmdRight_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub

    ''' <summary>
    ''' "left" and "right" step the marker one point along X through MoveMarkerBy. "up", "down" and
    ''' any other string move nothing but still refresh the grid. Errors, including those rethrown
    ''' by UpdateCursorGrid, are ignored here.
    ''' </summary>
    Private Sub MoveCursor(ByVal Direction As String)

        Try
            Select Case Direction.ToLower
                Case "up"
                Case "down"
				Case "left"
					_chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.vc_FFT.chGroup_Prm, "X", -1)
				Case "right"
					_chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.vc_FFT.chGroup_Prm, "X", 1)
			End Select

            UpdateCursorGrid()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' FindPoint maps the cursor's X to a point index using m_xPointData and the test mode. Row 1
    ''' gets the X value and rows 2–10 get the nine Y values at that index. "#.00" keeps two
    ''' decimals, so 3.14159 becomes "3.14" and 0.5 becomes ".50". Exceptions go back to the caller.
    ''' </summary>
    Private Sub UpdateCursorGrid()
        Dim cSheet As FarPoint.Win.Spread.SheetView
        Try
            cSheet = GridCursor.ActiveSheet
            selectedPoint = FindPoint(atd.power.vc_FFT.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
            cSheet.Cells(1, 1).Text = Format(cLineChart_VLine.X(0), "#.00")
            cSheet.Cells(2, 1).Text = Format(cLine_I1.Y(selectedPoint), "#.00")
            cSheet.Cells(3, 1).Text = Format(cLine_I2.Y(selectedPoint), "#.00")
            cSheet.Cells(4, 1).Text = Format(cLine_I3.Y(selectedPoint), "#.00")
            cSheet.Cells(5, 1).Text = Format(cLine_V1.Y(selectedPoint), "#.00")
            cSheet.Cells(6, 1).Text = Format(cLine_V2.Y(selectedPoint), "#.00")
            cSheet.Cells(7, 1).Text = Format(cLine_V3.Y(selectedPoint), "#.00")
            cSheet.Cells(8, 1).Text = Format(cLine_V12.Y(selectedPoint), "#.00")
            cSheet.Cells(9, 1).Text = Format(cLine_V23.Y(selectedPoint), "#.00")
            cSheet.Cells(10, 1).Text = Format(cLine_V13.Y(selectedPoint), "#.00")
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' GetPeakAtX returns the X of the peak near the cursor. MoveVerticle moves the cursor line
    ''' there, and the grid then shows the values at the new point.
    ''' </summary>
    Private Sub cmdFindPeak_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFindPeak.Click
        Dim X As Double
        Dim SeriesCol As ChartDataSeriesCollection
        SeriesCol = chart.ChartGroups(atd.power.vc_FFT.chGroup_Prm).ChartData.SeriesList
		' The peak search uses only series 0 of the primary group (I1), whichever lines are shown.
		' The tolerance passed is the value shown, SelectedIndex + 3, so the default index 3 passes 6.
		X = _chartingRef.GetPeakAtX(SeriesCol(0), cLineChart_VLine.X(0), cboTol.SelectedIndex + 3)
		_chartingRef.MoveVerticle(cLineChart_VLine, X)
        UpdateCursorGrid()
    End Sub

#Region "Menu Functions"

    ''' <summary>
    ''' Builds the form's context menu from the two items. Show All starts checked, so MenuShowAll
    ''' returns at once until MenuShowGraphOnly has run.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            '***************
            '* GRAPH MENU
            '***************
            Me.ctxtMenuShowGraphOnly.Text = Translate("Show Graph Only")
            Me.ctxtMenuShowGraphOnly.Checked = False

            Me.ctxtMenuShowAll.Text = Translate("Show All")
            Me.ctxtMenuShowAll.Checked = True

            Me.showGraphMenu = New System.Windows.Forms.ContextMenu
            Me.showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            Me.showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

            Me.ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns early when already showing everything, so the height grows by the panel height only
    ''' once per switch. MenuShowGraphOnly shrinks the form by the same amount.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked = True Then Exit Sub
        Me.PanelBottom.Visible = True
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Checked = True
        Me.Width = Me.Width
        Me.Height += Me.PanelBottom.Height
    End Sub

    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked = True Then Exit Sub
        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width
        Me.Height -= PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    ''' <summary>
    ''' Clicking the chart or opening the context menu brings this form to the front.
    ''' </summary>
    Private Sub chart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' The grid takes focus as soon as the mouse enters it.
    ''' </summary>
    Private Sub gridSpectrum_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridCursor.MouseEnter
        GridCursor.Select()
    End Sub

    ''' <summary>
    ''' A left double-click on a saved cursor column (2 or higher) opens formCursorInterface with
    ''' that column's row-0 name. On OK, the CursorName field, which setCursorName can change, is
    ''' written back as the column's title. Columns 0 and 1 are ignored.
    ''' </summary>
    Private Sub gridSpectrum_CellDoubleClick(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridCursor.CellDoubleClick
        Dim selectedCol As Short
        Dim cSheet As FarPoint.Win.Spread.SheetView
        Dim cInterface As formCursorInterface
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left And e.Column >= 2 Then
                selectedCol = e.Column
                cSheet = GridCursor.ActiveSheet
                CursorName = cSheet.Cells(0, selectedCol).Text

                cInterface = New formCursorInterface
                cInterface.FormInitialize(Me, CursorName)
                cInterface.ShowDialog()
                If cInterface.DialogResult = Windows.Forms.DialogResult.OK Then
                    cSheet.Cells(0, selectedCol).Text = CursorName
                End If
                cInterface = Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub gridSpectrum_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridCursor.CellClick
        Try
            changeBandAlarmBGColor(e.Column)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Integer = -1)
        'obsolete
    End Sub
    ''' <summary>
    ''' Hiding the cursor line disables the add, move and peak buttons, which all work from its
    ''' position. The clear buttons stay enabled.
    ''' </summary>
    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkVerticle.CheckStateChanged
        Dim _showing As Boolean = sender.Checked
        Dim _display As SeriesDisplayEnum = SeriesDisplayEnum.Hidden
        If _showing Then _display = SeriesDisplayEnum.Show

        Me.cLineChart_VLine.Display = _display
        Me.cmdAddBoth.Enabled = _showing
        Me.cmdAddLabels.Enabled = _showing
        Me.cmdAddTables.Enabled = _showing
        Me.cmdLeft.Enabled = _showing
        Me.cmdRight.Enabled = _showing
        Me.cmdFindPeak.Enabled = _showing

    End Sub

    ''' <summary>
    ''' MoveCursorLeftKey and MoveCursortRightKey move the cursor one point. Setting Handled stops
    ''' the key from being processed further.
    ''' </summary>
    Private Sub FormVCFFT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim backKey As Windows.Forms.Keys = MoveCursorLeftKey
        Dim fwdKey As Windows.Forms.Keys = MoveCursortRightKey
        If e.KeyCode = fwdKey Or e.KeyCode = backKey Then
            e.Handled = True
            If e.KeyCode = fwdKey Then
                MoveCursor("right")
            ElseIf e.KeyCode = backKey Then
                MoveCursor("left")
            End If

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Saves through SaveTest with a SavePowerData that wraps atd. Returns True without checking
    ''' any result.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True

    End Function

End Class
