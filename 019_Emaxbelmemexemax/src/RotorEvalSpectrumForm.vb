' Shows the rotor-evaluation current spectrum for up to three phases on a chart with a movable
' vertical cursor, and derives motor speed and slip from the frequency under that cursor.
' FormInitialize builds the chart through RotorEvaluationGraphs, caches the seven primary-group
' series by position, fills the two grids and places the cursor. DisplayChanged and
' WindowsFunctionChanged recalculate the spectrum and repeat that caching, because a rebuild
' replaces the series objects. A speed change arrives either from another form through ChangeSpeed
' or from the cursor through SelectSpeed. Either way it is written into the shared ActiveTestData,
' persisted through SaveRotorEvaluationData, marked unsaved and followed by a redraw of the
' harmonic, speed-frequency and swirl markers. Labels and markers follow the first checked phase,
' taken in the order I1, I2, I3.
Imports C1.Win.C1Chart
Imports belmemex.util
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports ZenroLin.belmemex.emax

''' <summary>
''' Implements ISaveTestData and IFormStackable so the host can save its data and close or show it
''' together with the other stacked forms.
''' </summary>
Public Class RotorEvalSpectrumForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData
    Implements ZenroLin.Simplified.IFormStackable


    ''' <summary>
    ''' Becomes True only at the end of FormInitialize. Before then the scale, scroll and swirl
    ''' check-box handlers do nothing, so filling the controls during setup neither zooms nor
    ''' redraws.
    ''' </summary>
    Public isFormInitialize As Boolean = False
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' Builds the spectrum chart and its legend; every rebuild goes through its Spectrum method.
    ''' </summary>
    Private _rotEvalGraphs As RotorEvaluationGraphs
    Private Pdo As Object
    ''' <summary>
    ''' Late-bound charting component fetched by name from the references, so every call on it is
    ''' resolved at run time.
    ''' </summary>
    Private _chartingRef As Object
    Private Report As Object 'Reference to the Report component.
    Private TestSelection As Object
    Private vType As New ActiveTestData
    ''' <summary>
    ''' Calculation object for speed, slip, spectrum and swirl frequencies. Its atd is reassigned
    ''' before each speed calculation so that it reads the current test data.
    ''' </summary>
    Private rotEval As Global.Emax.belmemex.emax.calculations.RotEval
    ''' <summary>
    ''' Divisor in CalcRotorBars; while it is 0 the bar estimate stays 0.
    ''' </summary>
    Private InputSpeed As Integer
    ''' <summary>
    ''' Nameplate bar count, copied from the test data in FormInitialize and replaced when the
    ''' EstimateBars question is confirmed.
    ''' </summary>
    Private NPBars As Single
    Private CursorName As String
    Private firstAvailableSeries As Short ' -1 if none available
    ''' <summary>
    ''' Index of the data point nearest the cursor, found in DisplayGridSpectrum and used to read
    ''' each phase's amplitude at that point.
    ''' </summary>
    Private selectedPoint As Int64

    Friend assemblyLocation As String

    Friend gridNamePlate As FpSpread ' required for rotor bar finder

    'Define the series of the charts shared between charts
    Private cLinelegend_I1 As ChartDataSeries
    Private cLinelegend_I2 As ChartDataSeries
    Private cLinelegend_I3 As ChartDataSeries
    ''' <summary>
    ''' These fields hold positions 0 to 6 of the primary group's series list: the three phase
    ''' spectra, the alarm, alert and blue series, and the vertical cursor. They are fetched again
    ''' after every rebuild, because older references point to discarded series.
    ''' </summary>
    Private cLineChart_I1 As ChartDataSeries
    Private cLineChart_I2 As ChartDataSeries
    Private cLineChart_I3 As ChartDataSeries
    Private cLineChart_Alarm As ChartDataSeries
    Private cLineChart_Alert As ChartDataSeries
    Private cLineChart_Blue As ChartDataSeries
    Private cLineChart_VLine As ChartDataSeries

    ''' <summary>
    ''' Context menu that switches between the chart alone and the chart with the bottom panel;
    ''' AddContextMenus builds it.
    ''' </summary>
    Public WithEvents showGraphMenu As ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem

    'Used to uniquly identify series in a result collection which are not named
    Dim gr_RMS_I1 As Short
    Dim gr_RMS_I2 As Short
    Dim gr_RMS_I3 As Short
    Dim gr_FLA_I1 As Short
    Dim gr_FLA_I2 As Short
    Dim gr_FLA_I3 As Short
    Dim gr_Speed As Short
    Dim gr_Slip As Short

    Private Const WM_NCLBUTTONDOWN = &HA1
    ''' <summary>
    ''' HTCLOSE is also passed to FindPeak in FormInitialize, where its value, 20, serves as the
    ''' peak tolerance.
    ''' </summary>
    Private Const HTCLOSE = 20
    Private Const WM_CLOSE = 16

    ''' <summary>
    ''' Marks every swirl-effect marker series so that ShowSwirlEffect can remove all of them before
    ''' it redraws.
    ''' </summary>
    Private Const SWIRL_TAG As String = "SWIRL"
    Private Const HARMONICS_TAG As String = "HARMONIC"


    Private whatisit As String                                'Used to know which form is calling "Sidebands"
    Dim _buttonX As Boolean = False
    Dim _altF4 As Boolean = False

    Dim IsModular As Boolean = False      ' This form is either modular or not
    ''' <summary>
    ''' Performs the zoom around the cursor when the scale combo changes.
    ''' </summary>
    Private _chartZoom As Global.Emax.belmemex.emax.charts.ChartZoom

    ''' <summary>
    ''' Keeps the test data and the references and wires the chart mouse handlers. The chart series
    ''' and the grids are filled only by FormInitialize.
    ''' </summary>
    Public Sub New(ByRef atd As ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)

        _refs = refs
        Me.atd = atd
        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        _rotEvalGraphs = New RotorEvaluationGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    ''' <summary>
    ''' Builds the whole view and returns True, or shows the error and rethrows it. The order
    ''' matters: the chart must exist before its series are cached, the series must be cached before
    ''' the check boxes change (their handlers use them), and the grids must be filled before the
    ''' cursor moves in modular mode.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            Dim i As Short

            Dim dataSeries As ChartDataSeriesCollection
            Dim legendDataSeries As ChartDataSeriesCollection

            ' Set customized cell type
            'Clears the spread sheet of cells and formating
            Global.belmemex.util.Spreads.defaultGridSetup(gridSpectrum, OperationMode.ReadOnly)
            Global.belmemex.util.Spreads.defaultGridSetup(gridTestData, OperationMode.ReadOnly)

            _chartingRef = _refs.GetComponentRef("Charting")
            ' A fresh RotEval is bound to the current test data each time the form initialises.
            rotEval = New Global.Emax.belmemex.emax.calculations.RotEval(_refs, atd)
            _chartZoom = New Global.Emax.belmemex.emax.charts.ChartZoom(_chartingRef)

            NPBars = atd.com.m_NPBars

            ' Builds the spectrum chart and its legend from the test data; the series lists read
            ' below exist only after this call.
            Call _rotEvalGraphs.Spectrum(chart, Me.ChartLegend, atd, True)

            ' The series are cached by position, so this order must match the order in which
            ' Spectrum adds them.
            dataSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = dataSeries(0)
            cLineChart_I2 = dataSeries(1)
            cLineChart_I3 = dataSeries(2)
            cLineChart_Alarm = dataSeries(3)
            cLineChart_Alert = dataSeries(4)
            cLineChart_Blue = dataSeries(5)
            cLineChart_VLine = dataSeries(6)

            legendDataSeries = Me.ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = legendDataSeries(0)
            cLinelegend_I2 = legendDataSeries(1)
            cLinelegend_I3 = legendDataSeries(2)

            ' Each change raises CheckStateChanged, which runs ChgSeriesStatus against the series
            ' cached above.
            chkI1.Checked = True
            chkI2.Checked = True
            chkI3.Checked = True
            chkAlarms.Checked = True
            chkVerticle.Checked = True

            ' Checking I2 and I3 and then clearing them makes both changes raise events, so the
            ' hide path runs even if the boxes were already unchecked by default. Only I1 stays
            ' visible.
            chkI2.Checked = False
            chkI3.Checked = False

            ' Index 0 is Full, followed by x 2 through x 128 as powers of two; index 4 is x 16.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            For i = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
            Next
            cboScale.SelectedIndex = 4

            ' Sizes the horizontal scroll bar for the chosen zoom index.
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart, cboScale.SelectedIndex)

            For i = 3 To 21
                'This offset here aligns the selected tolerance with the index of the combo box.
                ' In other words a selected tolerance of 3 records is 0 index of combo box.
                With cboTolerance.Items
                    .Add(i)
                End With
            Next
            ' The list holds 3 through 21, and index 3 shows 6. FindPeak passes SelectedIndex + 3,
            ' the value shown.
            cboTolerance.SelectedIndex = 3

            ' Both grids are filled with initialize True here. This also assigns the test-data row
            ' numbers that later calls rely on.
            InitializeNamePlateData()
            DisplayGridSpectrum(True)
            DisplayGridTestData(True)
            ShowFreqFP()

            ' In modular mode the cursor snaps to the nearest peak with a tolerance of 20, and the
            ' speed is then taken from it.
            If atd.com.m_Mode = Mode.Modular Then
                FindPeak(HTCLOSE)
                SelectSpeed()
            End If

            'Display probe string
            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, Nothing)

            ' initialize the chartXMLDoc and dsChartXML to save chart data
            atd.RotEval.Spec.dsChartXML = New DataSet("RotEvalSpectrum")
            ' The data set is created anew on each initialisation, so chart info from an earlier
            ' run is dropped. AddChartInfo then records the probe setting entry that
            ' DisplayChanged later edits.
            _chartingRef.CreateChartDataSet(atd.RotEval.Spec.dsChartXML)
            Call AddChartInfo()
            ' End of Initializing chartXMLDoc and dsChartXML

            MultiLang.TranslateSpreadSheet(gridSpectrum)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")

            ' The form id is looked up by the numeric test type.
            FormId = atd.RotEval.Spec.FormID(CInt(atd.com.m_TestTypeId))

            ' The 5th-harmonic and line-frequency buttons appear only for these two pairs of test
            ' name and interface name; the second check can only turn them on.
            If atd.com.controlDefTestName = "RotorEvaluation" And atd.com.CurrentInterfaceName = "RotEvalSpectrum" Then
                Me.btn5thHarmonic.Visible = True
                Me.btnLineFrequency.Visible = True
            Else
                Me.btn5thHarmonic.Visible = False
                Me.btnLineFrequency.Visible = False
            End If
            If atd.com.controlDefTestName = "Rotor Evaluation" And atd.com.CurrentInterfaceName = vbNullString Then
                Me.btn5thHarmonic.Visible = True
                Me.btnLineFrequency.Visible = True
            End If
            ' Checking the box draws nothing yet because isFormInitialize is still False, so the
            ' explicit call below draws the swirl markers once.
            cbSwirlEffect.Checked = True
            ShowSwirlEffect(True)
            ' From here on the scale, scroll and swirl handlers respond.
            isFormInitialize = True
            ' The form starts with the bottom panel hidden. MenuShowGraphOnly does nothing if
            ' graph-only is already checked.
            MenuShowGraphOnly()
            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Function

#Region "Emax Wrapper Functions"
    ''' <summary>
    ''' The stored location is passed to ReportTitle.Generate when report rows are built.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            'Set location if no NamePlate is available.
            assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub

    ''' <summary>
    ''' AddReportInfo and AddGraphInfo both read label definitions from this object. If it is not
    ''' set, their empty catch leaves the tables without the new rows.
    ''' </summary>
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            Me.Report = value
        End Set
    End Property

    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal value As Object)
            Me.TestSelection = value
        End Set
    End Property

    ''' <summary>
    ''' The only way outside code can change CursorName; the cursor dialog's result is read back
    ''' from this field.
    ''' </summary>
    Public WriteOnly Property setCursorName() As String
        Set(ByVal Value As String)
            CursorName = Value
        End Set
    End Property
#End Region

#Region "Speed Calculations/Swirl Effect Methods"
    ''' <summary>
    ''' Stores a new speed and recalculates. A positive speed is marked valid (status 0); zero or
    ''' negative stores 0 with status 1. The calculateSpeed flag then overrides the cursor check
    ''' box, and False hides the cursor series through ChgSeriesStatus.
    ''' </summary>
    Public Sub ChangeSpeed(ByVal NewSpeed As Single, Optional ByVal calculateSpeed As Boolean = True)
        'Called by the data analysis when the form opens or a new speed is set through another form.
        Try
            If NewSpeed > 0 Then
                atd.RotEval.Speed = NewSpeed
                atd.RotEval.Speed_lc_status = 0
                chkVerticle.Checked = True
            Else
                atd.RotEval.Speed = 0
                atd.RotEval.Speed_lc_status = 1
                chkVerticle.Checked = False
            End If
            'on load, uncheck this the first time.
            chkVerticle.Checked = calculateSpeed


            ' Synchronous speed and the expected speed-line frequency are recomputed from the line
            ' peak frequency, the pole count and the mode before the cursor is moved.
            atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
            atd.RotEval.FPFreq = EmaxCalculations.SpeedFreq(atd.com.vType.MaxAmpFreq1_111, atd.RotEval.Spec.SynchSpeed, atd.RotEval.Speed, atd.com.m_NPPoles, atd.com.m_Mode)

            ' Below synchronous speed, or in an auto test with a valid speed, the cursor centres
            ' on the expected frequency and speed and slip are recalculated. Otherwise speed and
            ' slip are marked invalid.
            If atd.RotEval.Speed < atd.RotEval.Spec.SynchSpeed Then
                CenterAndMoveToPeak()
                CalculateSpeedInternally(calculateSpeed)
            ElseIf atd.com.isAutoTest And atd.RotEval.Speed_lc_status = 0 Then
                CenterAndMoveToPeak()
                CalculateSpeedInternally(calculateSpeed)
            Else
                ' With status 1, the 4.0 and 2.0 are not shown as numbers. DisplayGridTestData
                ' passes them to the Alert Alarm component's lookupException and shows its
                ' translated text instead.
                CenterAndMoveToPeak()
                atd.RotEval.Speed_lc_status = 1
                atd.RotEval.Speed = 4.0
                atd.RotEval.Slip_lc_status = 1
                atd.RotEval.Slip = 2.0
            End If
            DisplayGridTestData(False)

            ' Persists the changed speed and marks the test data unsaved before the markers are
            ' redrawn.
            Dim updt As SaveRotorEvaluationData
            updt = New SaveRotorEvaluationData(atd)
            updt.Update_RotEval_SpeedChanged()
            setDataSaved(atd, False)

            ' The harmonic, speed-frequency and swirl markers all depend on the speed, so all
            ' three are redrawn.
            showHarmonics(True)
            ShowFreqFP()
            ShowSwirlEffect(Me.cbSwirlEffect.Checked)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' True runs calcSpeedAndSlip and False runs calcSlipSpeed; both read the test data assigned to
    ''' rotEval just before.
    ''' </summary>
    Private Sub CalculateSpeedInternally(calculateIt As Boolean)
        ' The spectrum calcs are being set up to handle re calcs all in one place
        rotEval.atd = atd
        If calculateIt Then rotEval.calcSpeedAndSlip() Else rotEval.calcSlipSpeed()

    End Sub

    ''' <summary>
    ''' Moves the cursor to the highest point of the I1 series (position 0) near the cursor's
    ''' current X, then refreshes the cursor column. A tolerance of 0 means the combo box value is
    ''' used.
    ''' </summary>
    Public Sub FindPeak(Optional ByVal tolerance As Integer = 0)
        Try
            Dim dataSeries As ChartDataSeriesCollection
            dataSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList

            Dim fp As Double
            If tolerance = 0 Then
                ' The tolerance is the value shown, the combo index plus 3, so index 0 gives 3 and
                ' the default index 3 gives 6.
                fp = _chartingRef.GetPeakAtX(dataSeries(0), cLineChart_VLine.X(0), Me.cboTolerance.SelectedIndex + 3)
            Else
                fp = _chartingRef.GetPeakAtX(dataSeries(0), cLineChart_VLine.X(0), tolerance)
            End If
            _chartingRef.MoveVerticle(cLineChart_VLine, fp)
            DisplayGridSpectrum(False)

        Catch Ex As Exception
            'Do nothing.  If a peak cannot be found because there isn't a peak.
        End Try
    End Sub

    ''' <summary>
    ''' Centres the X axis on the expected speed frequency and moves the cursor to the peak near it.
    ''' </summary>
    Private Sub CenterAndMoveToPeak()
        Dim sCenter As Single
        'Get center of the current spectrum
        If atd.RotEval.FPFreq < 0.0 Then atd.RotEval.FPFreq = 0.0
        sCenter = atd.RotEval.FPFreq

        ' With no expected frequency, the view centres on the line peak instead and the cursor is
        ' hidden. Unchecking the box hides the cursor series and disables the cursor buttons
        ' through ChgSeriesStatus. Example: an FPFreq of -3 becomes 0, so a line peak at 60
        ' becomes the centre.
        If sCenter = 0 Then
            sCenter = atd.RotEval.Spec.MaxAmpFreq1_Spectrum
            Me.chkVerticle.Checked = False
        Else
            Me.chkVerticle.Checked = True
        End If

        'Scale the spectrum to a reasonble X axis, center it at the FPFreq
        _chartingRef.CenterAxisOnPoint(Me.chart, sCenter, atd.RotEval.Spec.chGroup_Prm, 0)

        'Put the speed line at the peak value around its center value
        _chartingRef.MoveToPeak(Me.chart, atd.RotEval.Spec.chGroup_Prm, 6, sCenter)

        DisplayGridSpectrum(False)
    End Sub

    Private Sub SelectSpeedMenu_click(sender As Object, e As EventArgs)
        Call SelectSpeed()
    End Sub

    ''' <summary>
    ''' Takes the speed from the cursor position, but only while the cursor series is shown;
    ''' otherwise nothing changes.
    ''' </summary>
    Public Sub SelectSpeed()
        'Called as a sub on cmdSelectSpeed_Click, or from the data analysis
        Try
            If Me.cLineChart_VLine.Display = SeriesDisplayEnum.Show Then
                rotEval.atd = atd
                ' In an auto test before initialisation ends, the direction is reversed: the
                ' stored speed sets the cursor position, rather than the cursor setting the speed.
                If atd.com.isAutoTest Then
                    If isFormInitialize Then
                        atd.RotEval.FPFreq = cLineChart_VLine.X(0)
                        atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
                        Call CenterAndMoveToPeak()

                        rotEval.calcSpeedAndSlip()
                    Else
                        atd.RotEval.FPFreq = EmaxCalculations.SpeedFreq(atd.com.vType.MaxAmpFreq1_111, atd.RotEval.Spec.SynchSpeed, atd.RotEval.Speed, atd.com.m_NPPoles, atd.com.m_Mode)
                        cLineChart_VLine.X(0) = atd.RotEval.FPFreq
                        Call CenterAndMoveToPeak()
                        ' ChangeSpeed with False recalculates through calcSlipSpeed and unchecks
                        ' the cursor box, which hides the cursor.
                        If atd.RotEval.Speed_lc_status = 0 Then
                            Call ChangeSpeed(atd.RotEval.Speed, False)
                        End If
                    End If
                Else
                    ' Manual case: the cursor X becomes the speed frequency, and calcSpeedAndSlip
                    ' derives speed and slip from it.
                    atd.RotEval.FPFreq = cLineChart_VLine.X(0)
                    atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
                    Call CenterAndMoveToPeak()
                    rotEval.calcSpeedAndSlip()
                End If
                ' Same save-and-redraw sequence as ChangeSpeed, except for the swirl markers,
                ' which cmdSelectSpeed_Click redraws.
                DisplayGridTestData(False)

                Dim updt As SaveRotorEvaluationData
                updt = New SaveRotorEvaluationData(atd)
                updt.Update_RotEval_SpeedChanged()
                setDataSaved(atd, False)

                showHarmonics(True)
                ShowFreqFP()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region

    Public Property ActiveTestData() As ActiveTestData
        Get
            Return atd
        End Get
        Set
            atd = Value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Brings the window named by the clicked menu item's text to the front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        Call SendFormToFront(atd, sender.text)
    End Sub

#Region "Form Events"
    ''' <summary>
    ''' Child forms are released only when the close-all flag is set.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        If atd.com.CloseAll Then ReleaseChildren(atd)

    End Sub

    Public Sub showForm()
        MyBase.Show()

    End Sub
#End Region

    ''' <summary>
    ''' Recalculates the spectrum and rebuilds the chart. When the calculation fails it returns
    ''' False without touching the chart.
    ''' </summary>
    Private Function WindowsFunctionChanged() As Boolean
        If Not rotEval.CalcSpectrum(False, True, 1) Then Return False

        _rotEvalGraphs.Spectrum(chart, Me.ChartLegend, atd, True)

        Dim dataSeries As ChartDataSeriesCollection
        dataSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
        ' The rebuilt chart holds new series objects, so the cached references are fetched again
        ' in the same order.
        cLineChart_I1 = dataSeries(0)
        cLineChart_I2 = dataSeries(1)
        cLineChart_I3 = dataSeries(2)
        cLineChart_Alarm = dataSeries(3)
        cLineChart_Alert = dataSeries(4)
        cLineChart_Blue = dataSeries(5)
        cLineChart_VLine = dataSeries(6)

        Dim legendDataSeries As ChartDataSeriesCollection
        legendDataSeries = Me.ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
        cLinelegend_I1 = legendDataSeries(0)
        cLinelegend_I2 = legendDataSeries(1)
        cLinelegend_I3 = legendDataSeries(2)

        _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart, cboScale.SelectedIndex)
        ' Re-applies the check-box state to the new series, because unchanged boxes raise no event
        ' that would do it.
        Call setLinesToShow()

        Dim updt As SaveRotorEvaluationData
        updt = New SaveRotorEvaluationData(atd)
        ' Persists the result through SaveRotorEvaluationData before the grids are refilled with
        ' initialize True.
        updt.Update_RotEval_WinFunctions()
        DisplayGridSpectrum(True)
        DisplayGridTestData(True)
        Return True
    End Function

    ''' <summary>
    ''' Works like WindowsFunctionChanged, but also resets the zoom to x 16 and refreshes the probe
    ''' label and its chart-info entry. Any exception is swallowed, so a failure part way through
    ''' leaves whatever was already updated.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            If Not rotEval.CalcSpectrum(False, True, 1) Then Return

            Call _rotEvalGraphs.Spectrum(chart, Me.ChartLegend, atd, True)

            Dim dataSeries As ChartDataSeriesCollection
            dataSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = dataSeries(0)
            cLineChart_I2 = dataSeries(1)
            cLineChart_I3 = dataSeries(2)
            cLineChart_Alarm = dataSeries(3)
            cLineChart_Alert = dataSeries(4)
            cLineChart_Blue = dataSeries(5)
            cLineChart_VLine = dataSeries(6)

            Dim legendDataSeries As ChartDataSeriesCollection
            legendDataSeries = Me.ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = legendDataSeries(0)
            cLinelegend_I2 = legendDataSeries(1)
            cLinelegend_I3 = legendDataSeries(2)

            Call setLinesToShow()
            ' Setting the index raises cboScale_SelectedIndexChanged, which zooms on the cursor
            ' only if the index actually changes. The slider is then resized for index 4.
            Me.cboScale.SelectedIndex = 4
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart, cboScale.SelectedIndex)

            DisplayGridSpectrum(True)
            DisplayGridTestData(True)

            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, Nothing)
            ' Edits the entry that AddChartInfo created during initialisation.
            _chartingRef.EditChartInfo(atd.RotEval.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch Ex As Exception
            ' no spectrum so nothing to do. 
        End Try

    End Sub

    ''' <summary>
    ''' Runs ChgSeriesStatus for the alarm and phase boxes against the current series references.
    ''' The cursor box is not in the list, so the cursor series keeps the display state Spectrum
    ''' gave it.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim checkBoxes() As CheckBox = {chkAlarms, chkI1, chkI2, chkI3}
        Dim index As Short
        For index = 0 To checkBoxes.GetUpperBound(0)
            ChgSeriesStatus(checkBoxes(index))
            ChgSeriesStatus(checkBoxes(index))
        Next
    End Sub

    Private Sub InitializeNamePlateData()
        Try
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

#Region "gridTestData"
    ''' <summary>
    ''' Writes total RMS, percent of full-load amps, speed and slip into column 1 of the test-data
    ''' grid. Row numbers are assigned only when initialize is True; the Short fields start at 0, so
    ''' a first call with False would write to row 0.
    ''' </summary>
    Private Sub DisplayGridTestData(ByVal initialize As Boolean)
        Try
            Dim ss As SheetView
            ss = gridTestData.ActiveSheet
            If initialize Then

                gr_RMS_I1 = 2
                gr_RMS_I2 = 3
                gr_RMS_I3 = 4
                gr_FLA_I1 = 6
                gr_FLA_I2 = 7
                gr_FLA_I3 = 8
                gr_Speed = 10
                gr_Slip = 11

            End If
            ' "#.00" keeps two decimals with no leading zero, so 0.5 shows as .50 and 12.5 as
            ' 12.50.
            ss.Cells(gr_RMS_I1, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS1_Spectrum, "#.00")
            ss.Cells(gr_RMS_I2, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS2_Spectrum, "#.00")
            ss.Cells(gr_RMS_I3, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS3_Spectrum, "#.00")
            ' Percent of full-load amps is the RMS divided by the nameplate FLA, times 100. For
            ' example, 12.5 on an FLA of 50 shows 25.00. When the FLA is 0, these cells keep their
            ' previous text.
            If atd.com.m_NPFLA <> 0 Then
                ss.Cells(gr_FLA_I1, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS1_Spectrum / atd.com.m_NPFLA * 100, "#.00")
                ss.Cells(gr_FLA_I2, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS2_Spectrum / atd.com.m_NPFLA * 100, "#.00")
                ss.Cells(gr_FLA_I3, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS3_Spectrum / atd.com.m_NPFLA * 100, "#.00")
            End If
            ' Status 0 shows the numbers. Otherwise speed and slip are passed to the Alert Alarm
            ' component's lookupException, and its translated result is shown.
            If atd.RotEval.Speed_lc_status = 0 Then
                ss.Cells(gr_Speed, 1).Text = Format(atd.RotEval.Speed, "#.00")
                ss.Cells(gr_Slip, 1).Text = Format(atd.RotEval.Slip, "#.00")
            Else
                Dim obj As Object = _refs.GetComponentRef("Alert Alarm")
                Dim exceptionInfo As Object = Nothing
                ss.Cells(gr_Speed, 1).Text = MultiLang.Translate(obj.lookupException(atd.RotEval.Speed, exceptionInfo))
                ss.Cells(gr_Slip, 1).Text = MultiLang.Translate(obj.lookupexception(atd.RotEval.Slip, exceptionInfo))
            End If
        Catch Ex As Exception 'left empty on purpose
            'Will happen if spectrum was not calculated properly.
        End Try
    End Sub
#End Region
#Region "gridTestSpectrum"
    ''' <summary>
    ''' Column 1 holds the line peak frequency and the three phase amplitudes there, written only on
    ''' initialize. Column 2 holds the cursor frequency and each phase's amplitude at the cursor,
    ''' refreshed on every call. Any exception stops the update part way.
    ''' </summary>
    Private Sub DisplayGridSpectrum(ByVal initialize As Boolean)
        Try
            Dim ss As SheetView
            ss = gridSpectrum.ActiveSheet

            If initialize Then
                ss.Cells(1, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmpFreq1_Spectrum, 3)
                ss.Cells(2, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmp1_Spectrum, 3)
                ss.Cells(3, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmp2_Spectrum, 2)
                ss.Cells(4, 1).Text = FormatNumber(atd.RotEval.Spec.MaxAmp3_Spectrum, 2)
            End If

            ' The cursor X is mapped to the nearest index in the shared X data, so the same index
            ' reads all three phases.
            selectedPoint = ChartDataPoints.FindPoint(atd.RotEval.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
            ss.Cells(1, 2).Text = FormatNumber(cLineChart_VLine.X(0), 2)

            ' The amplitudes at the cursor are also stored in the test data, so each refresh
            ' changes what gets saved.
            atd.RotEval.SpeedAmpA = cLineChart_I1.Y(selectedPoint)
            ss.Cells(2, 2).Text = FormatNumber(atd.RotEval.SpeedAmpA, 2)
            atd.RotEval.SpeedAmpB = cLineChart_I2.Y(selectedPoint)
            ss.Cells(3, 2).Text = FormatNumber(atd.RotEval.SpeedAmpB, 2)
            atd.RotEval.SpeedAmpC = cLineChart_I3.Y(selectedPoint)
            ss.Cells(4, 2).Text = FormatNumber(atd.RotEval.SpeedAmpC, 2)
        Catch Err As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Re-attaches every chart label to firstAvailableSeries at the same data index, taking Y from
    ''' that series. Each label's Name holds its point index as text, and the caller must have set
    ''' firstAvailableSeries to 0, 1 or 2.
    ''' </summary>
    Private Sub UpdateLabels()
        Dim index As Integer
        Dim v As Single
        Dim labels As ChartLabels
        Dim xKey As Int64

        labels = chart.ChartLabels
        Dim numInCollection As Integer = labels.LabelsCollection.Count

        For index = 0 To numInCollection - 1
            labels(index).Visible = True
        Next

        For index = 0 To numInCollection - 1
            xKey = CLng(labels(index).Name)
            v = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(firstAvailableSeries).Y(xKey)
            labels(index).AttachMethodData.SeriesIndex = firstAvailableSeries
            labels(index).AttachMethodData.Y = v
        Next
    End Sub
#Region "Scale/Slider"
    ''' <summary>
    ''' Ignored during setup. After that it zooms around the cursor and remembers the index for the
    ''' 5th-harmonic button.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged

        If isFormInitialize Then
            _chartZoom.ZoomInOnCursor(chart, cboScale.SelectedIndex, atd.RotEval.Spec.chGroup_Prm, atd.RotEval.m_xPointData, cLineChart_VLine, atd.com.m_Mode, ScrollHChart)
            atd.RotEval.Spec.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        'Calls a predifined script to change the Scrolling Bar.
        If isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart)
        End If
    End Sub
#End Region
#Region "Show/Hide Lines"
    Private Sub chkI1_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI1.CheckStateChanged
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub
    Private Sub chkI2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI2.CheckStateChanged
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub
    Private Sub chkI3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI3.CheckStateChanged
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub
    Private Sub chkAlarms_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlarms.CheckStateChanged
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub

    Private Sub chkVerticle_CheckStateChanged(sender As Object, e As EventArgs) Handles chkVerticle.CheckStateChanged
        ChgSeriesStatus(DirectCast(sender, CheckBox))
    End Sub

    ''' <summary>
    ''' Applies one check box to the chart: series display, legend entry, the matching amplitude row
    ''' of the spectrum grid, or the cursor buttons. Afterwards, if labels exist, they are moved to
    ''' follow the first checked phase.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal chkBxName As CheckBox)
        Try
            Dim ss As SheetView
            ss = gridSpectrum.ActiveSheet

            Dim showSeries As Boolean = chkBxName.Checked

            Dim show As SeriesDisplayEnum = SeriesDisplayEnum.Hide
            If showSeries Then show = SeriesDisplayEnum.Show

            Select Case chkBxName.Name
                ' Rows 2, 3 and 4 of the spectrum grid hold the I1, I2 and I3 amplitudes.
                Case "chkI1"
                    cLineChart_I1.Display = show
                    cLinelegend_I1.LegendEntry = showSeries
                    ss.Rows(2).Visible = showSeries
                Case "chkI2"
                    cLineChart_I2.Display = show
                    cLinelegend_I2.LegendEntry = showSeries
                    ss.Rows(3).Visible = showSeries
                Case "chkI3"
                    cLineChart_I3.Display = show
                    cLinelegend_I3.LegendEntry = showSeries
                    ss.Rows(4).Visible = showSeries
                ' One box controls all three limit series.
                Case "chkAlarms"
                    cLineChart_Alarm.Display = show
                    cLineChart_Alert.Display = show
                    cLineChart_Blue.Display = show

                Case "chkVerticle"
                    cLineChart_VLine.Display = show
                    ' enables or disables the cursor functions
                    cmdAddBoth.Enabled = showSeries
                    cmdAddLabels.Enabled = showSeries
                    cmdAddTables.Enabled = showSeries
                    cmdLeft.Enabled = showSeries
                    cmdRight.Enabled = showSeries
                    cmdFindPeak.Enabled = showSeries
                    cmdSelectSpeed.Enabled = showSeries
            End Select
            ' Select Case True takes the first checked box in the order I1, I2, I3. Labels are
            ' moved only when they are attached to a different series.
            If chart.ChartLabels.LabelsCollection.Count > 0 Then
                Dim series As Integer
                series = chart.ChartLabels(0).AttachMethodData.SeriesIndex
                Select Case True
                    Case chkI1.Checked
                        firstAvailableSeries = 0
                        If series <> 0 Then UpdateLabels()
                    Case chkI2.Checked
                        firstAvailableSeries = 1
                        If series <> 1 Then UpdateLabels()
                    Case chkI3.Checked
                        firstAvailableSeries = 2
                        If series <> 2 Then UpdateLabels()
                    ' With no phase checked, the labels are hidden and detached, and the -1 makes
                    ' ClearTableLabel exit early.
                    Case Else
                        firstAvailableSeries = -1
                        Dim index As Integer

                        For index = 0 To chart.ChartLabels.LabelsCollection.Count - 1
                            chart.ChartLabels(index).Visible = False
                            chart.ChartLabels(index).AttachMethodData.SeriesIndex = -1
                        Next
                End Select
            End If

        Catch Err As Exception
            Throw Err
        End Try
    End Sub
#End Region
#Region "Cursor Functions"
    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub
    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub
    ''' <summary>
    ''' Steps the cursor one point left or right and refreshes the cursor column. Up and down are
    ''' accepted and do nothing.
    ''' </summary>
    Private Sub MoveCursor(ByVal Direction As String)
        Try
            Select Case Direction.ToLower
                Case "up"
                Case "down"
                Case "left"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.RotEval.Spec.chGroup_Prm, "X", -1)
                Case "right"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.RotEval.Spec.chGroup_Prm, "X", 1)
            End Select
            DisplayGridSpectrum(False)
        Catch Err As Exception
            'This occurs as the result of GetPeakAtX when called may be encountering a weird event. Don't flash this to the user.
        End Try
    End Sub
    Private Sub cmdFindPeak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        FindPeak()
    End Sub
    ''' <summary>
    ''' Draws the harmonic markers on the first checked phase, or removes them. With no phase
    ''' checked, it asks the user to select one.
    ''' </summary>
    Private Sub showHarmonics(ByVal show As Boolean)
        If show = False Then
            Call RotEvalGraph.HideHarmonics(chart)
        Else
            Dim series As Integer = -1
            If chkI1.Checked Then
                series = 0
            ElseIf chkI2.Checked Then
                series = 1
            ElseIf chkI3.Checked Then
                series = 2
            End If
            If series <> -1 Then
                RotEvalGraph.DisplayHarmonics(_refs.UI, atd, chart, series)
            Else
                MessageBox.Show(MultiLang.Translate("You must first select a spectrum."), MultiLang.Translate("Select Spectrum"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Marks the expected speed frequency with a single orange square on the first checked phase,
    ''' in the secondary chart group. Errors are swallowed.
    ''' </summary>
    Public Sub ShowFreqFP()
        Try
            Dim dataSeries As ChartDataSeriesCollection
            Dim fpSeries As ChartDataSeries
            dataSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Sec).ChartData.SeriesList

            Dim series As Integer = -1

            If chkI1.Checked Then
                series = 0
            ElseIf chkI2.Checked Then
                series = 1
            ElseIf chkI3.Checked Then
                series = 2
            End If

            If series <> -1 Then
                Dim seriesNumber As Long = 0
                Dim seriesXLine As Single() = {0}
                Dim seriesYLine As Single() = {0}

                Dim tag As String
                tag = "FREQ_FP"
                Dim csr As New ChartSeriesRetriever
                ' The marker series is found by its FREQ_FP tag and reused, so repeated calls keep
                ' one marker instead of adding series.
                fpSeries = csr.GetSeriesWithTag(dataSeries, tag)
                If fpSeries Is Nothing Then
                    fpSeries = dataSeries.AddNewSeries
                Else
                    fpSeries.X.Clear()
                    fpSeries.Y.Clear()
                End If
                seriesNumber = dataSeries.Count - 1

                fpSeries.Display = SeriesDisplayEnum.Show
                fpSeries.LegendEntry = False
                fpSeries.SymbolStyle.Color = Drawing.Color.DarkOrange
                fpSeries.SymbolStyle.Size = 10
                fpSeries.SymbolStyle.OutlineWidth = 1
                fpSeries.SymbolStyle.OutlineColor = Drawing.Color.DarkOrange

                fpSeries.SymbolStyle.Shape = SymbolShapeEnum.Square

                fpSeries.Tag = tag
                ' FPFreq is snapped to the nearest data index, so the marker sits on an actual
                ' spectrum point of the chosen phase.
                Dim p As Single = ChartDataPoints.FindPoint(atd.RotEval.m_xPointData, atd.RotEval.FPFreq, atd.com.m_Mode)
                seriesXLine(0) = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(series).X(p)
                seriesYLine(0) = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(series).Y(p)
                fpSeries.X.CopyDataIn(seriesXLine)
                fpSeries.Y.CopyDataIn(seriesYLine)
            End If
        Catch Err As Exception
            'This catch was here because of an out of bounds that would happen occasionally in Auto Test mode. 
        End Try
    End Sub

#End Region
#Region "Add/Clear Labels and Tables"
    Private Sub cmdAddTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddTables.Click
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
    ''' Removes the added table columns, the chart labels, or both.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
        Dim ss As SheetView

        ' -1 means no phase is checked; in that case neither tables nor labels are cleared.
        If firstAvailableSeries = -1 Then Exit Sub 'Nothing to clear

        If ClearTable Then
            ss = gridSpectrum.ActiveSheet
            ' Columns 0 to 2 are kept. DisplayGridSpectrum writes columns 1 and 2, and added
            ' tables start at column 3, the columns the double-click handler treats as cursors.
            ss.Columns.Remove(3, ss.Columns.Count - 3)
        End If
        If ClearLabel Then
            'clear Labels
            Dim labels As LabelsCollection
            Dim index As Short
            labels = chart.ChartLabels.LabelsCollection
            ' Labels are removed from the end so that the remaining indices stay valid.
            For index = labels.Count - 1 To 0 Step -1
                labels.RemoveAt(index)
            Next
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Estimates the rotor bar count from the frequency shown in cell (1, 1) of the spectrum grid.
    ''' After confirmation it writes the count into the Bars row of the nameplate grid. Nothing is
    ''' asked while the nameplate count is 0, and gridNamePlate must be set before this runs.
    ''' </summary>
    Private Sub EstimateBars()
        Dim ss As SheetView
        Dim ssHarmonic As SheetView

        Dim rotorBars As Integer
        Dim FREQ1_111 As Double
        Dim msg As String
        Dim row As Integer

        ss = gridNamePlate.ActiveSheet
        ssHarmonic = gridSpectrum.ActiveSheet

        FREQ1_111 = ssHarmonic.Cells(1, 1).Value    ' Frequency of line 111
        rotorBars = CalcRotorBars(FREQ1_111)

        If NPBars <> 0 Then
            msg = MultiLang.TranslateFormat("Are you sure you want to change the number of rotor bars for this motor from {0} to {1}?", NPBars, rotorBars)

            If MessageBox.Show(msg, MultiLang.Translate("Change Bar Number"), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                NPBars = rotorBars

                ' Rows are matched by the translated label text, so the nameplate row must carry
                ' the translation of Bars.
                For row = 1 To ss.Rows.Count - 1
                    If (ss.Cells(row, 0).Text = MultiLang.Translate("Bars")) Then
                        ss.Cells(row, 1).Text = NPBars
                        Exit For
                    End If
                Next row

                'Storing Rotor Bars in the database needs to be worked out in Recon
                MessageBox.Show("At this point WinVis would update the database and the nameplate information with the new bars.  What and how will Recon do this????")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns (frequency + line peak frequency) x 60 / InputSpeed, converted to Integer with
    ''' rounding. For an Integer, the comparison with Nothing is a test against 0, so a zero speed
    ''' returns 0 instead of dividing.
    ''' </summary>
    Private Function CalcRotorBars(ByVal frequency As Double) As Integer
        'Used by new Rotor Bars Feature added in 12.2
        'This emulates the same funcationality in WinVis.
        Dim bars As Integer = 0
        Dim seconds As Integer = 60
        'Speed has to be defined to figure out the rotor bars.
        If InputSpeed <> Nothing Then
            ' Example: a frequency of 1740 and a line peak of 60 with an InputSpeed of 1800 give
            ' (1800 x 60) / 1800 = 60.
            bars = ((frequency + atd.RotEval.Spec.MaxAmpFreq1_Spectrum) * seconds) / InputSpeed
        End If
        Return bars
    End Function

    ''' <summary>
    ''' Appends seven Name, Display_Name and Value rows to the ReportInfo table of the chart data
    ''' set; the display names come from the report's label definitions. Any failure is swallowed,
    ''' so rows added before it remain.
    ''' </summary>
    Private Sub AddReportInfo()

        Try
            Dim dt As DataTable
            Dim r As DataRow
            Dim ds As DataSet

            dt = atd.RotEval.Spec.dsChartXML.Tables("ReportInfo")
            ds = Report.getReportLabelDef

            r = dt.NewRow
            r("Name") = "Title"
            r("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim reportInfoTitle As String = Global.Emax.belmemex.emax.ReportTitle.Generate(assemblyLocation, CInt(atd.RotEval.Spec.FormID(CInt(atd.com.m_TestTypeId))), "ShortTitle")
            ' The title joins the short report title with the asset name and the test time.
            r("Value") = reportInfoTitle + " (" + atd.com.m_AssetName + " - " + atd.com.m_GMTDisplayTestDateTime + ")"
            dt.Rows.Add(r)

            r = dt.NewRow
            r("Name") = "TestName"
            r("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("TestName")
            r("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.RotEval.Spec.FormID(CInt(atd.com.m_TestTypeId))), "FullTitle")
            dt.Rows.Add(r)

            r = dt.NewRow
            r("Name") = "Reporter"
            r("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            r("Value") = atd.com.m_AgentName
            dt.Rows.Add(r)

            r = dt.NewRow
            r("Name") = "CreatedDate"
            r("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' The created date is the current local date, not the test date.
            r("Value") = Format(Now, "MM/dd/yyyy")
            dt.Rows.Add(r)

            r = dt.NewRow
            r("Name") = "TestDate"
            r("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            r("Value") = atd.com.m_GMTDisplayTestDateTime
            dt.Rows.Add(r)

            r = dt.NewRow
            r("Name") = "AssetName"
            r("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            r("Value") = atd.com.m_AssetName
            dt.Rows.Add(r)

            r = dt.NewRow
            r("Name") = "AssetLocation"
            r("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            r("Value") = atd.com.m_AssetLocation
            dt.Rows.Add(r)
        Catch Ex As Exception
            'I do not display an error here. It is not needed. 
        End Try

    End Sub
    Private Sub AddChartInfo()
        Try

            _chartingRef.AddChartInfo(atd.RotEval.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch Ex As Exception
            'I do not display an error here. It is not needed.
        End Try
    End Sub
    ''' <summary>
    ''' Adds the single GraphInfo row that UpdateGraphInfo later edits as row 0.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim dt As DataTable
            Dim r As DataRow
            Dim ds As DataSet

            dt = atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")
            ds = Report.getReportLabelDef

            r = dt.NewRow
            r("ShowGraph") = "True"
            r("Name") = "Current Spectrum"
            r("Type") = "XYPlot"
            r("Displayed_Data") = ""
            r("Scale_Display_Name") = ds.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            r("Scale") = ""
            dt.Rows.Add(r)
        Catch Ex As Exception
            'I do not display an error here. It is not needed.
        End Try
    End Sub
    ''' <summary>
    ''' Full zoom (index 0) is stored as an empty scale; any other index stores the combo text, such
    ''' as x 16.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Try
            Dim dt As DataTable
            dt = atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")
            If cboScale.SelectedIndex = 0 Then
                dt.Rows(0)("Scale") = ""
            Else
                dt.Rows(0)("Scale") = cboScale.SelectedItem
            End If
        Catch Ex As Exception
            'I do not display an error here. It is not needed.
        End Try
    End Sub

    ''' <summary>
    ''' Starts the menu in the Show All state and attaches it to the form.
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
    ''' The early exit keeps repeated calls from growing the form more than once. The height grows
    ''' by the bottom panel's height to make room for the panel.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then Exit Sub
        PanelBottom.Visible = True

        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width = Me.Width
        Me.Height = Me.Height + PanelBottom.Height

    End Sub

    ''' <summary>
    ''' Mirror of MenuShowAll: it hides the panel and shrinks the form by the panel's height, once
    ''' per change of state.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub
        PanelBottom.Visible = False

        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width
        Me.Height = Me.Height - PanelBottom.Height

    End Sub

    Private Sub ctxtMenuShowAll_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowAll.Click
        Call MenuShowAll()

    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        Call MenuShowGraphOnly()

    End Sub


#Region "Bring to Front"
    ''' <summary>
    ''' Clicking the chart or opening the menu raises this form above the other stacked forms.
    ''' </summary>
    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub
    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub
#End Region

#Region "Cursor Info"
    ''' <summary>
    ''' Gives the grid focus on hover, without a click.
    ''' </summary>
    Private Sub gridSpectrum_MouseEnter(sender As Object, e As EventArgs) Handles gridSpectrum.MouseEnter
        gridSpectrum.Select()
    End Sub
    ''' <summary>
    ''' Double-clicking a cursor column (column 3 or later) opens the naming dialog with that
    ''' column's row 0 text. On OK, the name is written back to the cell.
    ''' </summary>
    Private Sub gridSpectrum_CellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellDoubleClick
        Try
            Dim fp As formCursorInterface

            If e.Button = MouseButtons.Left And e.Column > 2 Then 'if double click  Default for Double Click is to open formCursorInterface
                Dim col As Short
                Dim ss As SheetView

                col = e.Column
                ss = gridSpectrum.ActiveSheet
                CursorName = ss.Cells(0, col).Text

                fp = New formCursorInterface
                ' The dialog receives this form and can change CursorName only through
                ' setCursorName; the value read after OK comes from there.
                fp.FormInitialize(Me, CursorName)
                fp.ShowDialog()

                If fp.DialogResult = DialogResult.OK Then
                    ss.Cells(0, col).Text = CursorName
                End If
                fp = Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub gridSpectrum_CellClick(sender As Object, e As CellClickEventArgs) Handles gridSpectrum.CellClick
        Try
            changeBandAlarmBGColor(e.Column)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Integer = -1)


    End Sub

#End Region

    Private Sub grpShowLines_Enter(sender As Object, e As EventArgs) Handles grpShowLines.Enter

    End Sub
    ''' <summary>
    ''' The left and right keys defined in the base class move the cursor. Marking them handled
    ''' keeps the focused control from also acting on them.
    ''' </summary>
    Private Sub FormCurrentSpectrum_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim KeyValueLeft As Keys = MoveCursorLeftKey
        Dim KeyValueRight As Keys = MoveCursortRightKey

        If e.KeyCode = KeyValueRight Or e.KeyCode = KeyValueLeft Then
            e.Handled = True
            If e.KeyCode = KeyValueRight Then
                MoveCursor("right")

            ElseIf e.KeyCode = KeyValueLeft Then
                MoveCursor("left")

            End If
        End If
    End Sub
#Region "Added in 12.4"
    ''' <summary>
    ''' Besides SelectSpeed, the button also redraws the swirl markers for the new speed.
    ''' </summary>
    Private Sub cmdSelectSpeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectSpeed.Click
        SelectSpeed()
        ShowSwirlEffect(Me.cbSwirlEffect.Checked)

    End Sub

    ''' <summary>
    ''' Syncs the axis with the slider, draws the harmonics, and then zooms onto the 5th harmonic
    ''' using the scale index saved by the scale combo.
    ''' </summary>
    Private Sub btn5thHarmonic_Click(sender As Object, e As EventArgs) Handles btn5thHarmonic.Click
        Try
            _chartingRef.SliderScroll(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart)
            showHarmonics(True)
            RotEvalGraph.DisplayAndFocusOn5thHarmonic(chart, _chartingRef, atd, atd.RotEval.Spec.ScaleIndex)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while moving to the 5th Harmonic"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub btnLineFrequency_Click(sender As Object, e As EventArgs) Handles btnLineFrequency.Click
        Try
            ' Centres the view on the line peak frequency.
            RotEvalGraph.CenterOnPoint(chart, _chartingRef, atd, atd.RotEval.Spec.MaxAmpFreq1_Spectrum)
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while moving to the Line Frequency"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Always clears earlier swirl markers first. When show is True, it then marks up to three
    ''' swirl frequencies on the first checked phase with one red square each.
    ''' </summary>
    Private Sub ShowSwirlEffect(show As Boolean)
        ' swirl effect view in Rev Eval overlays low harmonics up the harmonic series
        Const pCount As Integer = 3 ' # harmonics displayed in swirls os effect

        Dim peak As Single
        Dim f As Long
        Dim cSeries As Integer

        Try
            ' If not showing whipe out any plot
            RotEvalGraph.RemoveSeriesWithTag(chart, SWIRL_TAG)
            If show = False Then Return

            ' set up the series to see if a spectrum or harmonic is selected so we can calc
            cSeries = -1  ' Set when the sereies is selected
            If chkI1.Checked Then
                cSeries = 0
            ElseIf chkI2.Checked Then
                cSeries = 1
            ElseIf chkI3.Checked Then
                cSeries = 2
            End If

            ' set up sought speed
            If atd.com.isAutoTest Then
                ' During auto-test setup an invalid speed only unchecks the box, silently.
                ' Unchecking raises CheckedChanged, which draws nothing until isFormInitialize is
                ' True; after setup the user is told instead.
                If isFormInitialize = False Then
                    If atd.RotEval.Speed_lc_status <> 0 Then
                        cbSwirlEffect.Checked = False
                        Return
                    End If
                End If
            End If
            If atd.RotEval.Speed_lc_status <> 0 Then
                InformUser.Info(MultiLang.Translate("The speed captured was not valid, as a result, the swirl effect cannot be displayed on the graph."),
                                    MultiLang.Translate("Invalid Speed"))
                cbSwirlEffect.Checked = False
                Return
            End If
            If atd.RotEval.Speed < 0 Then
                InformUser.Info(MultiLang.Translate("The speed selected is not valid, as a result, the swirl effect cannot be displayed on the graph."),
                                    MultiLang.Translate("Invalid Speed"))
                cbSwirlEffect.Checked = False
                Return
            End If

            If cSeries <> -1 Then 'if a spectrum or harmonic has been selected
                Dim xx As Integer

                ' setup to calc the items to be dislayed
                Dim dXInput As Double = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.MaxX
                Dim rec As Long = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(cSeries).X.Length
                ' Points per unit of X: the series length divided by the largest X. Example: 4096
                ' points up to 500 give 8.192, so a swirl frequency of 30 maps to index
                ' CLng(245.76) = 246.
                Dim rectoX As Single = rec / dXInput

                peak = atd.RotEval.Spec.MaxAmpFreq1_Spectrum
                ' Without a line peak no markers are drawn; the removal above has already run.
                If peak = 0 Then Exit Sub

                Dim seriesXLine(0) As Single
                Dim seriesYLine(0) As Single

                ' check for fit/flex
                Dim pq As Boolean = DataTechType.IsPSeries(atd.com, _refs.UI)

                Dim dMax0 As Double = 0.99785
                ' Below a sampling frequency of 1200 the correction factor is 1, so the computed
                ' indexes are left unchanged.
                If atd.RotEval.SampFreq < 1200 Then dMax0 = 1
                Dim peakLim As Single = atd.RotEval.Spec.MaxAmpFreq1_Spectrum * 5

                For xx = 1 To pCount Step 1
                    'Create the new series 
                    Dim newSeries As ChartDataSeries
                    newSeries = New ChartDataSeries
                    newSeries.Tag = SWIRL_TAG
                    newSeries.Display = SeriesDisplayEnum.Show
                    newSeries.LegendEntry = False
                    newSeries.SymbolStyle.Shape = SymbolShapeEnum.Square
                    newSeries.SymbolStyle.Size = 20
                    newSeries.SymbolStyle.Color = Color.Red

                    'Get index of peak
                    f = CLng(rotEval.CalcSwirlEffect(atd.RotEval.Spec.SynchSpeed, atd.RotEval.Speed, xx, atd.RotEval.Spec.MaxAmpFreq1_Spectrum) * rectoX)
                    ' little safety net for 60hz motors
                    If pq Then If peak >= 150 Then f = CLng(f * dMax0)
                    ' check to see if active
                    If f > chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(cSeries).X.Length - 1 Then Continue For
                    ' An index past the last point was skipped above, so X and Y here read an
                    ' existing point.
                    seriesXLine(0) = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(cSeries).X(f)
                    seriesYLine(0) = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(cSeries).Y(f)

                    newSeries.X.CopyDataIn(seriesXLine)
                    newSeries.Y.CopyDataIn(seriesYLine)

                    ' Markers go into the secondary group, where RemoveSeriesWithTag finds them by
                    ' SWIRL_TAG on the next call.
                    chart.ChartGroups(atd.RotEval.Spec.chGroup_Sec).ChartData.SeriesList.Add(newSeries)

                Next xx
            Else
                MessageBox.Show(MultiLang.Translate("You must first select a spectrum."),
                                MultiLang.Translate("Select Spectrum"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to display the pole pass frequency lines."),
                                MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Ignored during setup, so FormInitialize draws once; after that the markers follow the box.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles cbSwirlEffect.CheckedChanged
        If isFormInitialize Then ShowSwirlEffect(sender.checked)
    End Sub

#End Region
    ''' <summary>
    ''' Saves through SaveRotorEvaluationData and returns True whenever SaveTest returns without
    ''' throwing.
    ''' </summary>
    Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveRotorEvaluationData(atd))
        Return True
    End Function

    Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
        Close()
    End Sub

    Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
        MyBase.Show()
    End Sub
End Class
