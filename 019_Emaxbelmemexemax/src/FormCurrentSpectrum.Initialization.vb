' Builds and prepares a current-spectrum form for rotor evaluation test data. The constructor
' wires the chart mouse handlers, the condition code control and the rotor evaluation graph
' helper. FormInitialize must then be called to set up the grids, menus, chart series references,
' scale and tolerance lists, report data and a mode-dependent peak search. Most steps read the
' shared atd test data and the _refs references. isFormInitialize turns True only if the whole
' setup finishes without an exception.
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Emax.belmemex.util
Imports Emax.belmemex.emax.ActiveTestData
Imports C1.C1Report
Imports belmemex.util.Spreads
Imports Emax.belmemex.emax.charts
Imports ZenroLin.belmemex.emax
Imports belmemex.Util
Imports Emax.belmemex.emax.calculations
Imports Emax.belmemex.emax.plot
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.Win.C1Chart
Imports ZenroLin
Partial Public Class FormCurrentSpectrum
    Inherits ClsFormControlUtil
    Implements ISaveTestData


    ''' <summary>
    ''' Set True only as the last step of FormInitialize, so it stays False when any setup step
    ''' throws.
    ''' </summary>
    Private isFormInitialize As Boolean = False


    Private _menuBar As New System.Windows.Forms.MenuStrip

    Private _lastWindowState As FormWindowState = FormWindowState.Minimized

    Private componentResourceManager As System.Resources.ResourceManager
    ''' <summary>
    ''' Set by UpdateConditionCodeInitialization when ConditionCodeControl1 raises
    ''' InitializeCompleted.
    ''' </summary>
    Private _isConditionControlIntialized As Boolean = False


    ''' <summary>
    ''' Read-only accessors that hand out the window-function menu items held in the matching
    ''' underscore fields.
    ''' </summary>
    Public ReadOnly Property funcBlackmanMenu As System.Windows.Forms.ToolStripMenuItem
        Get
            Return _funcBlackmanMenu
        End Get
    End Property

    Public ReadOnly Property funcBlackmanHarris3aMenu As System.Windows.Forms.ToolStripMenuItem
        Get
            Return _funcBlackmanHarris3aMenu
        End Get
    End Property

    Public ReadOnly Property funcBlackmanHarris3bMenu As System.Windows.Forms.ToolStripMenuItem
        Get
            Return _funcBlackmanHarris3bMenu
        End Get
    End Property

    Public ReadOnly Property funcBlackmanHarris4aMenu As System.Windows.Forms.ToolStripMenuItem
        Get
            Return _funcBlackmanHarris4aMenu
        End Get
    End Property

    Public ReadOnly Property funcBlackmanHarris4bMenu As System.Windows.Forms.ToolStripMenuItem
        Get
            Return _funcBlackmanHarris4bMenu
        End Get
    End Property

    Public ReadOnly Property funcGuassianMenu As System.Windows.Forms.ToolStripMenuItem
        Get
            Return _funcGuassianMenu
        End Get
    End Property

    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        AddHandler chart.MouseMove, AddressOf chart_MouseMove

        ' The InitializeCompleted handler is attached only after this call returns, so only
        ' completions raised after that point set _isConditionControlIntialized.
        ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
        _rotEvalGraphs = New RotorEvaluationGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
        AddHandler ConditionCodeControl1.InitializeCompleted, AddressOf UpdateConditionCodeInitialization
    End Sub
    Private Sub UpdateConditionCodeInitialization()
        _isConditionControlIntialized = True
    End Sub

    ''' <summary>
    ''' initialize form UI
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try

            ' Both grids are put in read-only operation mode before they are filled by
            ' DisplayGridSpectrum and DisplayGridTestData below.
            Spreads.defaultGridSetup(Me.gridSpectrum, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Spreads.defaultGridSetup(Me.gridTestData, FarPoint.Win.Spread.OperationMode.ReadOnly)

            initMenu()
            AddContextMenus()

            SpectrumWindowSetup.initWindowsFunction(Me, atd.RotEval.WindowsFunction)

            _chartingRef = UI.getComponentRef("Charting")

            _rotEvalCalculations = New RotEval(ReferenceObjects.CreateReferenceObject(UI), atd)
            _chartZoom = New charts.ChartZoom(_chartingRef)

            _atdNPBars = atd.com.m_NPBars
            ' Spectrum builds the chart and legend series that the lines below take by index, so
            ' it must run before them.
            _rotEvalGraphs.Spectrum(chart, ChartLegend, atd, True)

            ' Series positions in the primary group are fixed: 0 to 2 are the three currents, 3
            ' alarm, 4 alert, 5 blue, 6 the vertical line; the legend mirrors only the first
            ' three.
            _chartLineChart_I1 = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(0)
            _chartLineChart_I2 = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(1)
            _chartLineChart_I3 = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(2)
            _chartLineChart_Alarm = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(3)
            _chartLineChart_Alert = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(4)
            _chartLineChart_Blue = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(5)
            _chartLineChart_VLine = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(6)

            _chartLinelegend_I1 = ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(0)
            _chartLinelegend_I2 = ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(1)
            _chartLinelegend_I3 = ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList(2)


            ' After this sequence only I1, alarms and the vertical line stay checked, while I2 and
            ' I3 end unchecked.
            chkI1.Checked = True
            chkI2.Checked = True
            chkI3.Checked = True

            chkAlarms.Checked = True
            chkVerticle.Checked = True

            chkI2.Checked = False
            chkI3.Checked = False


            ' Index 0 is "Full", and indices 1 to 7 read x 2 up to x 128, since i runs from 1 to 7
            ' and each entry shows 2 raised to i.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            Dim i As Short
            For i = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
            Next i

            ' Index 4 selects "x 16" (2^4), and this same index is what SetSlider receives.
            cboScale.SelectedIndex = 4

            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' The list holds the 19 values 3 to 21, so SelectedIndex 3 picks a tolerance of 6.
            For i = 3 To 21
                cboTolerance.Items.Add(i)
            Next i

            cboTolerance.SelectedIndex = 3

            InitializeNamePlateData()
            DisplayGridSpectrum(True)
            DisplayGridTestData(True)
            ' setup the frequency FP
            ShowFreqFP()

            ' Demod searches with HTCLOSE and then with 6. Live runs the HTCLOSE search only for
            ' tech type 9 with a stored status of "0", and runs the 6 search for auto tests. Any
            ' other mode does no peak search.
            If atd.com.m_Mode = Mode.Demod Then
                FindPeak(HTCLOSE, False)
                FindPeak(6, False)
                SelectSpeed(True, True)
            ElseIf atd.com.m_Mode = Mode.Live Then
                If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
                    ' check status
                    Dim test_event_uuid As String = _refs.UI.activeselection.testHistory.test_event_uuid
                    Dim ds As New DataSet
                    ds = _refs.Pdo.getBelmeMexTestEvent(test_event_uuid)
                    ' An empty result table skips the peak search entirely.
                    If ds.Tables(0).Rows.Count > 0 Then

                        If ds.Tables(0).Rows(0)("lc_test_status").ToString = "0" Then
                            FindPeak(HTCLOSE, True)
                            SelectSpeed(True, False)
                        End If
                    End If

                ElseIf atd.com.isAutoTest Then

                    FindPeak(6, False)
                    SelectSpeed(True, True)
                End If
            End If

            ' convert probe setting
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, UI.activeSelection.dsServerProbes)
            SetReportTitle(Me.assemblyLocation, atd.RotEval.Spec, atd)
            ' A new DataSet named RotEvalSpectrum replaces any earlier one on each initialization,
            ' before CreateChartDataSet fills it.
            atd.RotEval.Spec.dsChartXML = New DataSet("RotEvalSpectrum")

            _chartingRef.CreateChartDataSet(atd.RotEval.Spec.dsChartXML)
            'Headers
            MultiLang.TranslateSpreadSheet(gridSpectrum)
            MultiLang.TranslateSpreadSheet(gridNamePlate)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.RotEval.Spec.FormID(atd.com.m_TestTypeId)

            ' The two harmonic buttons are shown only when the control definition and the current
            ' interface name both match.
            If (atd.com.controlDefTestName = "RotorEvaluation") And atd.com.CurrentInterfaceName = "RotEvalSpectrum" Then
                btn5thHarmonic.Visible = True
                btnLineFrequency.Visible = True
            Else
                btn5thHarmonic.Visible = False
                btnLineFrequency.Visible = False
            End If

            cbSwirlEffect.Checked = True
            ShowSwirlEffect(True)

            isFormInitialize = True

            Return True
        Catch ex As Exception
            ' The error is displayed and then rethrown, so the caller sees the failure and
            ' isFormInitialize stays False.
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Hands the click to the shared GUI generator along with this form's test data.
    ''' </summary>
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit dispose, but the base class is
        ' always told to dispose.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
