' Sets up the demodulated spectrum form. The constructor stores the references, wires the chart
' mouse handlers and creates the graph helper. FormInitialize then fills the grids, chart series,
' combo boxes and cursors from atd.demod and its Spec, and saves any pending peak-recalculation or
' speed change. FormInitialize returns False only when CreateRangeComboBox fails; any exception is
' shown and rethrown. CalcVerticalMoveIncreSize builds the vertical-move step choices from the Y
' axis span.
Imports System.Math
Imports c1
Imports belmemex.util
Imports ZenroLin.belmemex.emax
Imports belmemex.emax
Imports Emax.belmemex.sql
Imports BelmemexTypes
Imports Emax.belmemex.emax.calculations

Partial Public Class FormDemodSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    Public Overloads Function FormInitialize() As Boolean
        Try
            Spreads.defaultGridSetup(GridAlarms, FarPoint.Win.Spread.OperationMode.[ReadOnly])
            Spreads.defaultGridSetup(GridCursor, FarPoint.Win.Spread.OperationMode.[ReadOnly])
            _demodCalculations = New Demod(ReferenceObjects.CreateReferenceObject(UI), atd, Nothing)

            initMenu()
            AddContextMenus()

            _chartingObj = UI.getComponentRef("Charting")
            _chartZoom = New charts.ChartZoom(_chartingObj)
            ' Uses _demodGraphs, which the constructor creates, so FormInitialize must run after
            ' construction.
            Call _demodGraphs.Spectrum(chart, atd)

            _demodCharts = New DemodCharts(_chartingObj)
            Try
                FormControlSharedMethods.getDBReg(atd)
            Catch ex As Exception
                Debug.DisplayError(ex, "")

            End Try

            ' The primary chart group holds the spectrum trace at series 0, the vertical cursor at
            ' series 1 and the horizontal cursor at series 2.
            _chartLineChart_Spectrum = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(0)
            _chartLineChart_VLine = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(1)
            _chartLineChart_HLine = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(2)

            SetAlarmGrid() ' set up the grid
            InitializeNamePlateData()
            InitializeGridCursor()

            CboScale.Items.Add(MultiLang.Translate("Full"))

            ' The division gives a Double, which VB rounds when it is stored in the Integer. For
            ' example, Range 400 gives 3 + 6.67 = 9.67, which rounds to 10, so the entries run
            ' from x 2 to x 1024.
            Dim max_app_factor As Integer = 3 + atd.demod.Range / 60

            For i = 1 To max_app_factor
                CboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ i))
            Next

            ' Index 0 is "Full", so the slider starts unzoomed.
            CboScale.SelectedIndex = 0

            Call _chartingObj.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), ScrollHChart, CboScale.SelectedIndex)

            For i = 3 To 21
                cboTol.Items.Add(i)
            Next
            ' The list holds 3 to 21, so index 3 selects a tolerance of 6.
            cboTol.SelectedIndex = 3

            If Not CreateRangeComboBox() Then
                Return False
            End If

            ' The Y axis must already be scaled when the step list is built from its span.
            CalcVerticalMoveIncreSize(cboYmove, chart.ChartArea.AxisY)
            cboYmove.SelectedIndex = 0

            If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                rdoSwitchToHz.Checked = True
            Else
                rdoSwitchToHz.Checked = False
            End If
            cmdDeleteBand.Enabled = False 'This could be enabled on first load by mistake.

            If atd.demod.Spec.spSpeedFq = 0 Then
                ' With no speed frequency stored, the vertical cursor starts at mid-range.
                Call _chartingObj.MoveVerticle(_chartLineChart_VLine, atd.demod.Range / 2)
                chkVertical.Checked = False
            Else
                chkVertical.Checked = False
                Call _chartingObj.MoveVerticle(_chartLineChart_VLine, atd.demod.Spec.spSpeedFq)
            End If

            SetHorizontalCursor()

            optLinear.Checked = True
            ' The plot mode is set to linear before the best-fit scaling runs, so the scaling
            ' works on linear values.
            atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot
            _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.demod.ProbeSetting, Nothing)

            SetReportTitle(assemblyLocation, atd.demod.Spec, atd)

            ' The Spec gets a fresh, empty DataSet before the charting object builds its chart
            ' tables into it.
            atd.demod.Spec.dsChart = New DataSet("DemodSpectrum")


            Call _chartingObj.CreateChartDataSet(atd.demod.Spec.dsChart)

            'Start Recalc Force BandAlarm Update.
            If atd.demod.Spec.bReCalcPeaks Then
                Dim save_data As New SaveDemodData(atd)

                save_data.Update_Demod_NamePlateChange()
                ' Marks the test data as unsaved after the update.
                FormControlSharedMethods.setDataSaved(atd, False)
            End If
            'End Recalc BandAlarm Update.

            'Start Save Speed Change
            If atd.demod.Spec.bNPSpeedChanged Then
                Dim save_speed As New SaveDemodData(atd)

                save_speed.Update_Demod_NPSpeedChanged()
                FormControlSharedMethods.setDataSaved(atd, False)
            End If

            'if user can't change nameplate, disable toolbar buttons as well

            If UI.activeSelection.appMode = AppMode.ViewHistoric Then
                cmdEditBand.Enabled = False
                cmdAddband.Enabled = False
                cmdDeleteBand.Enabled = False
            End If

            ' The vertical cursor option is turned on only after the cursor has been placed.
            chkVertical.Checked = True
            ' This flag is set before UpdateSpeedOnGui runs.
            isFormInitialize = True
            UpdateSpeedOnGui()

            _ampSelected = AmplitudeType.Line

            MultiLang.TranslateSpreadSheet(GridAlarms)
            MultiLang.TranslateSpreadSheet(GridCursor)
            MultiLang.TranslateSpreadSheet(gridNamePlate)

            FormId = atd.demod.Spec.FormID(atd.com.m_TestTypeId)
            _bandAlarms = New BandAlarms(atd, Nothing)

            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)

            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "in FormDemodSpectrum :: FormInitialize")
            Throw ex
        End Try

    End Function

    Public Shared Sub CalcVerticalMoveIncreSize(ByRef combo_box As ComboBox, y_axis As C1.Win.C1Chart.Axis)
        ' Any earlier entries are removed, so the method can be called again after the axis
        ' changes.
        combo_box.Items.Clear()

        Dim range = y_axis.Max - y_axis.Min
        Dim a_max_step As Integer

        If range < 1 Then
            a_max_step = 10
        Else
            ' Format(range, "#") rounds the span to a whole number, and Len counts its digits. For
            ' example, a span of 350 gives "350", which has 3 digits, so the result is 1000.
            a_max_step = 10 ^ Len(Format(range, "#"))
        End If

        ' The first step is always added. Each later step is added only while the span is not
        ' below it, so the list ends with the largest 1-or-5 step that fits. Tracing a span of 350
        ' gives 0.1, 0.5, 1, 5, 10, 50 and 100.
        combo_box.Items.Add(a_max_step / 10000)
        If range < a_max_step / 2000 Then Exit Sub
        combo_box.Items.Add(a_max_step / 2000)
        If range < a_max_step / 1000 Then Exit Sub
        combo_box.Items.Add(a_max_step / 1000)
        If range < a_max_step / 200 Then Exit Sub
        combo_box.Items.Add(a_max_step / 200)
        If range < a_max_step / 100 Then Exit Sub
        combo_box.Items.Add(a_max_step / 100)
        If range < a_max_step / 20 Then Exit Sub
        combo_box.Items.Add(a_max_step / 20)
        If range < a_max_step / 10 Then Exit Sub
        combo_box.Items.Add(a_max_step / 10)
        If range < a_max_step / 2 Then Exit Sub
        combo_box.Items.Add(a_max_step / 2)
        If range < a_max_step / 1 Then Exit Sub
        combo_box.Items.Add(a_max_step / 1)
        If range < a_max_step / 0.2 Then Exit Sub
        combo_box.Items.Add(a_max_step / 0.2)

    End Sub

    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        ' This call is required by the Windows Form Designer.
        _refs = refs
        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        _demodGraphs = New DemodGraphs(_refs)
        _chartingObj = _refs.GetComponentRef("Charting")
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on explicit disposal, not during finalization.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
