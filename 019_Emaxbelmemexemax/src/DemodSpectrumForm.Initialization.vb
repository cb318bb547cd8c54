' Sets up a spectrum form for demodulation test data. The constructor stores the shared reference
' objects and the test data, creates the graph helper and wires chart mouse handlers, and
' FormInitialize must run afterward. FormInitialize then configures the grids, menu, chart series,
' scale, tolerance, range and Y-step combos and cursor positions, and writes pending
' recalculations back to the test data. The shared CalcVerticalMoveIncreSize fills a step-size
' combo from the span of a Y axis.
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.charts
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.status

Imports ZenroLin.belmemex.emax.ActiveTestData.clsDemodulation
Imports ZenroLin.belmemex.emax
Imports ZenroLin.Simplified

Imports belmemex.util.MultiLang
Imports belmemex.util.GuiTools
Imports belmemex.util.Graph
Imports belmemex.util
Imports System.Windows.Forms

Partial Public Class DemodSpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements ZenroLin.Simplified.IFormStackable


#Region "Properites"

    Private WithEvents _menuBar As New MenuStrip
    Private _gridAlarmsSelectedCol As Integer = 0

    Private _speedmultiplier As Integer = 1
    Private _selected_range As Integer = 60
    Private _speedJustUpdated As Boolean = False

#End Region

#Region "Constructor"

    ''' <summary>
    ''' refs and atd are stored before InitializeComponent so that later setup can use them.
    ''' </summary>
    Public Sub New(ByRef atd As ZenroLin.belmemex.emax.ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)

        _refs = refs
        ActiveTestData = atd

        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        ' The graph helper is created here, and its Spectrum call in FormInitialize fills the
        ' chart group that the series fields are read from.
        _demodGraphs = New DemodGraphs(_refs)

        _chartingObj = _refs.GetComponentRef("Charting")
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns False only when CreateRangeComboBox fails. Any exception is logged and rethrown, so
    ''' a caller sees either a fully set up form or an error.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            Dim loop9 As Integer
            Dim loop1 As Integer
            Global.belmemex.util.Spreads.defaultGridSetup(GridAlarms, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(GridCursor, FarPoint.Win.Spread.OperationMode.ReadOnly)

            If _refs Is Nothing Then Debug.Info("Refs is nothing")
            If _refs.UI Is Nothing Then Debug.Warning("Refs.UI is nothing")
            _demodCalculations = New calculations.Demod(_refs, atd, Nothing)
            initMenu()

            'Charting Grouping Object
            _chartingObj = _refs.GetComponentRef("Charting")

            _chartZoom = New ChartZoom(_chartingObj)

            'The spectrum is empty instead of using the Cursors to display this ALL plots from PostRun Calc instead.
            _demodGraphs.Spectrum(chart, atd)
            _demodCharts = New DemodCharts(_chartingObj)

            ' A failure in getDBReg is only logged, and initialization continues without it.
            Try
                FormControlSharedMethods.getDBReg(atd)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try

            'Line Chart Objects 
            _chartLineChart_Spectrum = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(0)
            _chartLineChart_VLine = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(1)
            _chartLineChart_HLine = chart.ChartGroups(atd.demod.Spec.chGroup_Prm).ChartData.SeriesList(2)


            SetAlarmGrid()
            InitializeNamePlateData()
            InitializeGridCursor()
            CboScale.Items.Add(Global.belmemex.util.MultiLang.Translate("Full"))
            ' With a Range of 120, this is CInt(3 + 2) = 5, so the combo lists "Full", then x 2 up
            ' to x 32. CInt rounds to nearest, not down.
            Dim numOfFrequency As Integer = CInt(3 + atd.demod.Range / 60)
            For loop1 = 1 To numOfFrequency
                CboScale.Items.Add(Global.belmemex.util.MultiLang.TranslateFormat("x {0}", Math.Pow(2, loop1)))
            Next
            CboScale.SelectedIndex = 0

            ' The slider starts from index 0, which is "Full".
            _chartingObj.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.demod.Spec.chGroup_Prm), ScrollHChart, CboScale.SelectedIndex)

            For loop9 = 3 To 21
                cboTol.Items.Add(loop9)
            Next
            'default 
            cboTol.SelectedIndex = 3
            If CreateRangeComboBox() = False Then Return False

            CalcVerticalMoveIncreSize(cboYmove, chart.ChartArea.AxisY)
            cboYmove.SelectedIndex = 0

            If atd.demod.Spec.Speed_CurrentMode = atd.demod.Spec.SpeedMode_Hz Then
                rdoSwitchToHz.Checked = True
            Else
                rdoSwitchToHz.Checked = False
            End If
            cmdDeleteBand.Enabled = False
            'Put the chart in the middle
            If atd.demod.Spec.spSpeedFq = 0 Then
                _chartingObj.MoveVerticle(_chartLineChart_VLine, atd.demod.Range / 2)
                chkVertical.Checked = False
            Else
                'CHECKED should be turned UNCHECKED on Intitialization
                chkVertical.Checked = False
                _chartingObj.MoveVerticle(_chartLineChart_VLine, atd.demod.Spec.spSpeedFq)
            End If

            SetHorizontalCursor()
            optLinear.Checked = True
            atd.demod.Spec.PlotMode = atd.demod.Spec.LinearPlot

            '\\--Max, Min
            _demodCharts.ChangeScalingToFitDataIntoBestFitView(atd, chart)

            'Display Probe Setting
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.demod.ProbeSetting), Nothing)

            'Create and load Spectrum data to DataSet
            atd.demod.Spec.dsChart = New DataSet("DemodSpectrum")
            _chartingObj.CreateChartDataSet(atd.demod.Spec.dsChart)
            AddChartInfo()


            ' Pending peak recalculations and speed changes are written back, and the data is
            ' flagged as unsaved so the user is prompted to keep them.
            If atd.demod.Spec.bReCalcPeaks Then
                Dim save As New SaveDemodData(atd)
                save.Update_Demod_NamePlateChange()
                FormControlSharedMethods.setDataSaved(atd, False)
            End If

            If atd.demod.Spec.bNPSpeedChanged = True Then
                Dim save As New SaveDemodData(atd)
                save.Update_Demod_NPSpeedChanged()
                FormControlSharedMethods.setDataSaved(atd, False)
            End If

            ' In Load mode, all band editing buttons stay disabled.
            If _refs.ActiveSelection.appMode = AppMode.Load Then
                cmdEditBand.Enabled = False
                cmdAddband.Enabled = False
                cmdDeleteBand.Enabled = False
            End If
            ' The vertical cursor box is left unchecked during setup and is only checked here,
            ' after all cursor and chart settings are made and just before isFormInitialize
            ' becomes True.
            chkVertical.Checked = True
            isFormInitialize = True

            UpdateSpeedOnGui()

            _ampSelected = AmplitudeType.Line
            TranslateSpreadSheet(GridAlarms)
            TranslateSpreadSheet(GridCursor)
            FormId = atd.demod.Spec.FormID(atd.com.m_TestTypeId)
            _bandAlarms = New BandAlarms(atd, Nothing)
            MenuShowGraphOnly()
            Return True
        Catch ex As Exception
            Debug.Warning("Error!")
            Debug.DisplayError(ex, "in FormDemodSpectrum :: FormInitialize")
            Throw ex
        End Try
    End Function

#End Region


#Region "Variables"

    Private WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Private WithEvents ctxtMenuShowAll As New MenuItem

#End Region

    ''' <summary>
    ''' This reads through _refs, so it fails if no reference objects were given.
    ''' </summary>
    Private ReadOnly Property UI As Object
        Get
            Return _refs.UI
        End Get
    End Property

#Region "Form Controls and Components"

#End Region

    ''' <summary>
    ''' Managed components are released only when disposing is True, and the base class is always
    ''' called.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Calculates the size of the adjustment to the vertical axis.
    ''' </summary>
    ''' <param name="combo_box"></param>
    ''' <param name="y_axis"></param>
    ''' <remarks></remarks>
    Public Shared Sub CalcVerticalMoveIncreSize(ByRef combo_box As ComboBox, ByVal y_axis As C1.Win.C1Chart.Axis)
        Dim number1 As Integer
        combo_box.Items.Clear()

        Dim range As Double = y_axis.Max - y_axis.Min
        ' A span under 1, including a reversed axis with a negative span, uses 10 as the base, so
        ' the first step is 0.001.
        If range < 1 Then
            number1 = 10
        Else
            number1 = CInt(Math.Pow(10, Len(Format(range, "#"))))
        End If

        ' The smallest step is always added, so the combo is never empty and callers can set
        ' SelectedIndex to 0.
        combo_box.Items.Add(number1 / 10000)
        ' Each further step is added only while the span is at least that large, so no step
        ' exceeds the whole axis.
        If range < number1 / 2000 Then Exit Sub
        combo_box.Items.Add(number1 / 2000)
        If range < number1 / 1000 Then Exit Sub
        combo_box.Items.Add(number1 / 1000)
        If range < number1 / 200 Then Exit Sub
        combo_box.Items.Add(number1 / 200)
        If range < number1 / 100 Then Exit Sub
        combo_box.Items.Add(number1 / 100)
        If range < number1 / 20 Then Exit Sub
        combo_box.Items.Add(number1 / 20)
        If range < number1 / 10 Then Exit Sub
        combo_box.Items.Add(number1 / 10)
        If range < number1 / 2 Then Exit Sub
        combo_box.Items.Add(number1 / 2)
        If range < number1 / 1 Then Exit Sub
        combo_box.Items.Add(number1 / 1)
        ' The last step, five times number1, is reached only when the span is at least number1.
        ' Format's rounding can make number1 equal the span, as in 999.6 rounding to "1000" and
        ' giving a base of 10000.
        If range < number1 / 0.2 Then Exit Sub
        combo_box.Items.Add(number1 / 0.2)
    End Sub

End Class
