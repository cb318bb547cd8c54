' Shows one test's three current series in a chart with a matching legend, a grid of RMS values, a
' name plate panel, and menus for saving, printing, correcting and changing the layout. Callers
' construct the form, supply the assembly location, report reference and ActiveTestData, then call
' FormInitialize. FormInitialize builds the menus, runs the calculation, draws the chart, caches
' its first three series and fills the report DataSet that print later passes on. DisplayChanged
' repeats the calculation and redraw after data changes. isFormInitialize keeps the slider and
' zoom handlers idle until setup finishes, and the Resize handler saves and restores axis units
' around maximizing.
Option Explicit On
Option Compare Binary

Imports ZenroLin.belmemex.emax
Imports belmemex.util

Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread

Partial Public Class FormCurrentTD
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Used to generate report titles and handed to the corrections dialog, so it must be set
    ''' through setLocation before FormInitialize.
    ''' </summary>
    Friend assemblyLocation As String
    ''' <summary>
    ''' Assigned in InitializeNamePlateData as the first control of the generated name plate panel;
    ''' print and translation read it afterwards.
    ''' </summary>
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' Becomes True only near the end of a successful FormInitialize, after cboScale has been
    ''' filled and given its first index. While it is False, the scroll and zoom handlers do
    ''' nothing.
    ''' </summary>
    Public isFormInitialize As Boolean

    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem

    ''' <summary>
    ''' Created in FormInitialize, so DisplayChanged depends on FormInitialize having run first.
    ''' </summary>
    Private _rotEvalCalculations As calculations.RotEval
    Private _refs As ReferenceObjects
    Private _rotEvalGraphs As RotorEvaluationGraphs
    Private _pdo As Object
    ''' <summary>
    ''' Late bound, so getReportLabelDef and showCurrrentTimeDomainReport are resolved at run time.
    ''' It must be set before FormInitialize because AddReportInfo and AddGraphInfo call it there.
    ''' </summary>
    Private _reportRef As Object
    ''' <summary>
    ''' Filled by the constructor from the reference objects, then replaced in FormInitialize by the
    ''' UI's "Charting" component. All its calls are late bound.
    ''' </summary>
    Private _chartingRef As Object

    ''' <summary>
    ''' Series 0, 1 and 2 of the primary chart group in the main chart. They are re-read after every
    ''' TimeDomain redraw, so ChgSeriesStatus always acts on the current series list.
    ''' </summary>
    Private _chartLineChart_I1 As ChartDataSeries
    Private _chartLineChart_I2 As ChartDataSeries
    Private _chartLineChart_I3 As ChartDataSeries

    ''' <summary>
    ''' The matching series of the legend chart. Their LegendEntry flag follows the checkboxes.
    ''' </summary>
    Private _chartLinelegend_I1 As ChartDataSeries
    Private _chartLinelegend_I2 As ChartDataSeries
    Private _chartLinelegend_I3 As ChartDataSeries

    Private _showPatternsMenu As ToolStripMenuItem
    Private _showMarkersMenu As ToolStripMenuItem

    Private _menuBar As New MenuStrip
    ''' <summary>
    ''' Starts as Minimized so the first Resize into Normal or Maximized counts as a change. Because
    ''' the previous state is Minimized at that point, that first change neither saves nor restores
    ''' axis units.
    ''' </summary>
    Private _lastWindowState As FormWindowState = FormWindowState.Minimized

    ''' <summary>
    ''' Axis units captured when the window goes from Normal to Maximized, and written back on the
    ''' return to Normal.
    ''' </summary>
    Private _prevXMajor As Double
    Private _prevXMinor As Double
    Private _prevYMajor As Double
    Private _prevYMinor As Double
    Private _prevY2Major As Double
    Private _prevY2Minor As Double

    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem

    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu

    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem

    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' MyBase.New runs first so the base form holds the references before designer controls and the
    ''' graph helper are created.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        InitializeComponent()
        _rotEvalGraphs = New RotorEvaluationGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property
    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            _reportRef = value
        End Set
    End Property
    ''' <summary>
    ''' Wraps the atd field that the rest of the form reads directly. Setting either one changes
    ''' what both read.
    ''' </summary>
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed True; the form does not vary it.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean   'PWM:007
        Get
            Return True
        End Get
    End Property   'PWM:007

    ''' <summary>
    ''' Records this form's hash code as the selected form and marks the group as Emax whenever the
    ''' form gains focus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus on _menuBar. Several helpers read
    ''' atd, so ActiveTestData must be assigned before this runs.
    ''' </summary>
    Private Sub initMenu()
        Dim menuFile As ToolStripMenuItem = _menuBar.Items.Add("&" & MultiLang.Translate("File"))
        Dim saveDataBitmap As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveBitmap As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim prePrint As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim print As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim closeMenuItem As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.Control Or Keys.X)
        Dim closeAll As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X)

        With menuFile.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveDataBitmap)
            .Add(saveBitmap)
            .Add(New ToolStripSeparator)
            .Add(prePrint)
            .Add(print)
            .Add(New ToolStripSeparator)
            .Add(closeMenuItem)
            .Add(closeAll)
        End With

        ' Runs after the two public save items exist and have been added to the File menu, so the
        ' helper that receives Me can reach them.
        isSaveDataEnabled(Me, atd)

        Dim menuEdit As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim compose As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf Me.NotesMenu_Click, Keys.Control Or Keys.M)
        With menuEdit.DropDownItems
            .Add(compose)
        End With

        ' ViewMenu is assigned before the helper receives Me, so the helper can add its buttons
        ' under it.
        ViewMenu = _menuBar.Items.Add(MultiLang.Translate("View"))
        buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.RotEval.TD.FormID(atd.com.m_TestTypeId))

        Dim menuOptions As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Options"))
        Dim bitmapCorrection As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)
        With menuOptions.DropDownItems
            .Add(bitmapCorrection)
            .Add(New ToolStripSeparator)
        End With
        ' BaselineMenu is assigned first for the same reason before CreateSetBaseLineMenu receives
        ' the form.
        BaselineMenu = menuOptions.DropDownItems.Add(MultiLang.Translate("Base Line"))
        CreateSetBaseLineMenu(Me, atd)

        Dim graphOptions As ToolStripMenuItem = menuOptions.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
        _showPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        _showMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With graphOptions
            .DropDownItems.Add(_showPatternsMenu)
            .DropDownItems.Add(_showMarkersMenu)
        End With

        _menuBar.Items.Add(WindowsMenu)
        ' The same form ID expression is used for the view buttons and the window list.
        AddWindowItemToAll(Me, atd, atd.RotEval.TD.FormID(atd.com.m_TestTypeId))

        Me.Controls.Add(_menuBar)
        Me.MainMenuStrip = _menuBar
        MainMenuStrip = New MenuStrip
    End Sub

    ''' <summary>
    ''' Brings the GraphInfo scale up to the current zoom first, so the report shows the selected
    ''' scale. It then prepares print copies of both charts and both grids and passes them to the
    ''' report component with the chart DataSet. The name plate grid and the RMS grid get different
    ''' first flags.
    ''' </summary>
    Private Sub print(ByVal is_preview As Boolean)
        UpdateGraphInfo()
        Dim printChart As C1Chart
        printChart = PrintingPreparation.PrepareChart(Me.chart)
        Dim printLegend As C1Chart
        printLegend = PrintingPreparation.PrepareChart(Me.ChartLegend)

        Dim gridNP As FarPoint.Win.Spread.FpSpread
        gridNP = PrintingPreparation.PrepareGrid(Me.gridNamePlate, False, False)
        Dim grid As FarPoint.Win.Spread.FpSpread
        grid = PrintingPreparation.PrepareGrid(Me.gridRMS, True, False)

        _reportRef.showCurrrentTimeDomainReport(printChart, printLegend, gridNP, grid,
                                                Me.ActiveTestData.RotEval.TD.dsChartXML, is_preview)
    End Sub

    ''' <summary>
    ''' Asks DisplayUpdater to refresh the evaluation using mode 2 and the current initialization
    ''' flag. It then marks the data as unsaved so the save items treat it as changed.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        ''--correct the displayed data
        DisplayUpdater.UpdateRotEval(atd, Me.isFormInitialize, 2)
        setDataSaved(atd, False)
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub
    ''' <summary>
    ''' Returns False and stops as soon as CalcTimeDomain(1) fails. The menus and context menus are
    ''' already built at that point, but isFormInitialize stays False. The steps after that point
    ''' depend on their order: the chart is drawn before its series are cached, and the labels are
    ''' filled before AddChartInfo copies their text.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Spreads.defaultGridSetup(Me.gridRMS, FarPoint.Win.Spread.OperationMode.ReadOnly)

        initMenu()

        AddContextMenus()

        _chartingRef = UI.getComponentRef("Charting")
        _rotEvalCalculations = New calculations.RotEval(ReferenceObjects.CreateReferenceObject(UI), atd)
        If _rotEvalCalculations.CalcTimeDomain(1) = False Then
            Return False
        End If

        ' Draws the chart before the series are cached, because the cache reads the series list
        ' the drawing produces.
        _rotEvalGraphs.TimeDomain(Me.chart, Me.ChartLegend, Me.ActiveTestData.RotEval)
        GetResultsArrayData()
        InitGridSpectrum()

        ' //--Start: PWM:153 modify Charting for C1NamespaceConversion

        _chartLineChart_I1 = Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(0)
        _chartLineChart_I2 = Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(1)
        _chartLineChart_I3 = Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(2)

        _chartLinelegend_I1 = Me.ChartLegend.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(0)
        _chartLinelegend_I2 = Me.ChartLegend.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(1)
        _chartLinelegend_I3 = Me.ChartLegend.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(2)

        ' //--End:  PWM:153 modify Charting for C1NamespaceConversion

        cboScale.Items.Add(MultiLang.Translate("Full"))
        ' Fills the scale list with "Full" at index 0 and multipliers 2^i at indexes 1 to 8. For
        ' example, i = 3 gives index 3 "x 8" and i = 8 gives index 8 "x 256".
        For i As Integer = 1 To 8
            cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
        Next

        ' Index 7 is "x 128". isFormInitialize is still False here, so the change handler skips
        ' ChartZoom and does not record ScaleIndex. The slider is set up directly on the next line
        ' instead.
        cboScale.SelectedIndex = 7

        _chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm), Me.ScrollHChart, Me.cboScale.SelectedIndex)

        InitializeNamePlateData()

        ' The series are already cached, so any CheckedChanged this causes can safely update them.
        ' A box that is already checked raises no event and its series keeps its drawn state.
        chkI1.Checked = True
        chkI2.Checked = True
        chkI3.Checked = True
        lblValProbeSetting.Text = Me.GetProbeIdDisplay(Me.ActiveTestData.RotEval.ProbeSetting, Me.UI.activeSelection.dsServerProbes)

        lblValCond.Text = ActiveTestData.com.m_HealthName
        lblValCond.BackColor = System.Drawing.ColorTranslator.FromWin32(ActiveTestData.com.m_HealthColor)

        SetReportTitle(assemblyLocation, atd.RotEval.TD, atd)
        ' A fresh DataSet replaces any earlier one. CreateChartDataSet must build its tables
        ' before AddChartInfo, AddReportInfo and AddGraphInfo write rows into them.
        Me.ActiveTestData.RotEval.TD.dsChartXML = New DataSet("CurrentTimeDomain")
        ' //--Start: PWM:153 modify Charting for C1NamespaceConversion

        _chartingRef.CreateChartDataSet(Me.ActiveTestData.RotEval.TD.dsChartXML)

        ' //--End: PWM:153 modify Charting for C1NamespaceConversion

        ' //--Add chart properties to the chart

        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()


        ' Setting the flag here lets slider and zoom events from the user take effect from now on.
        Me.isFormInitialize = True

        MultiLang.TranslateSpreadSheet(gridNamePlate)
        MultiLang.TranslateSpreadSheet(gridRMS)
        ChartLegend.Header.Text = MultiLang.Translate("Legend")
        ' The same FormID lookup is used for menus, report titles and drag and drop.
        Me.FormId = Me.ActiveTestData.RotEval.TD.FormID(ActiveTestData.com.m_TestTypeId)   'PWM:003

        Return True
    End Function
    ''' <summary>
    ''' Silently returns if the recalculation fails and leaves the old chart and grid as they are.
    ''' Unlike FormInitialize, it fills the grid before redrawing, then re-caches the series and
    ''' reapplies the checkbox states.
    ''' </summary>
    Public Sub DisplayChanged()
        If _rotEvalCalculations.CalcTimeDomain(1) = False Then
            Return
        End If
        GetResultsArrayData()
        InitGridSpectrum()
        _rotEvalGraphs.TimeDomain(Me.chart, Me.ChartLegend, Me.ActiveTestData.RotEval)

        ' //--Start: PWM:153 modify Charting for C1NamespaceConversion

        _chartLineChart_I1 = Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(0)
        _chartLineChart_I2 = Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(1)
        _chartLineChart_I3 = Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(2)

        _chartLinelegend_I1 = Me.ChartLegend.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(0)
        _chartLinelegend_I2 = Me.ChartLegend.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(1)
        _chartLinelegend_I3 = Me.ChartLegend.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList(2)

        ' A redraw brings the series back with their default display state, and this step hides
        ' again any series whose box is unchecked.
        setLinesToShow()

        ' //--End:  PWM:153 modify Charting for C1NamespaceConversion

        cboScale.SelectedIndex = 7

        ' //--Start: PWM:153 modify Charting for C1NamespaceConversion
        _chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm), Me.ScrollHChart, Me.cboScale.SelectedIndex)
        ' //--End:  PWM:153 modify Charting for C1NamespaceConversion

        lblValProbeSetting.Text = Me.GetProbeIdDisplay(Me.ActiveTestData.RotEval.ProbeSetting)
        ' Edits the existing probe row in the chart DataSet instead of adding another one, so
        ' repeated calls do not multiply rows.
        _chartingRef.EditChartInfo(Me.ActiveTestData.RotEval.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
    End Sub


    ''' <summary>
    ''' Copies each checkbox's state onto its chart and legend series. Each call only mirrors the
    ''' current Checked value, so the second call per box leaves the same result as the first.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim chkboxes As CheckBox() = New CheckBox() {chkI1, chkI2, chkI3}
        Dim i As Int16
        For i = 0 To chkboxes.GetUpperBound(0)
            ChgSeriesStatus(chkboxes(i))
            ChgSeriesStatus(chkboxes(i))
        Next
    End Sub

    ''' <summary>
    ''' Relies on the spread being the first control of the panel built by
    ''' Spreads.CreateNamePlatePanel. It must run before gridNamePlate is translated or printed.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Dim npPanel As System.Windows.Forms.Panel
        ' //--Add plant name plate controls
        npPanel = Spreads.CreateNamePlatePanel(Me.UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
        gridNamePlate = npPanel.Controls(0)

        PanelNP.Controls.Add(npPanel)
        npPanel.Dock = DockStyle.Fill

    End Sub
    ''' <summary>
    ''' Adds seven rows (Title, TestName, Reporter, CreatedDate, TestDate, AssetName, AssetLocation)
    ''' to ReportInfo. Each display name comes from the first row of the DataAnalysis_Header label
    ''' table.
    ''' </summary>
    Private Sub AddReportInfo()
        Dim dt As DataTable = Me.ActiveTestData.RotEval.TD.dsChartXML.Tables("ReportInfo")

        Dim reportLabels As DataSet = _reportRef.getReportLabelDef()
        Dim dr As DataRow

        dr = dt.NewRow()
        dr.Item("Name") = "Title"
        dr.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("Title")
        Dim title As String = ReportTitle.Generate(assemblyLocation, Me.ActiveTestData.RotEval.TD.FormID(ActiveTestData.com.m_TestTypeId), "ShortTitle")
        ' Combines the short title with the asset name and display test time, for example
        ' "ShortTitle (Pump 4 - display time)".
        dr.Item("Value") = title & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr.Item("Name") = "TestName"
        dr.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
        dr.Item("Value") = ReportTitle.Generate(assemblyLocation, Me.ActiveTestData.RotEval.TD.FormID(ActiveTestData.com.m_TestTypeId), "FullTitle")
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr.Item("Name") = "Reporter"
        dr.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
        dr.Item("Value") = atd.com.m_AgentName
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr.Item("Name") = "CreatedDate"
        dr.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
        ' Uses the current local time at initialization, with month first, then day, then
        ' four-digit year. It is not the test time.
        dr.Item("Value") = Format(Now(), "MM/dd/yyyy")
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr.Item("Name") = "TestDate"
        dr.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
        ' Stores the raw GMT test time, while the title above uses the display form.
        dr.Item("Value") = atd.com.m_GMTTestDateTime
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr.Item("Name") = "AssetName"
        dr.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
        dr.Item("Value") = atd.com.m_AssetName
        dt.Rows.Add(dr)

        dr = dt.NewRow()
        dr.Item("Name") = "AssetLocation"
        dr.Item("Display_Name") = reportLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
        dr.Item("Value") = atd.com.m_AssetLocation
        dt.Rows.Add(dr)
    End Sub
    ''' <summary>
    ''' Always adds a probe row. The condition row carries the health colour only when
    ''' m_HealthLevelID is not -1, and the two cases pass different flags.
    ''' </summary>
    Private Sub AddChartInfo()
        ' //--Updating chart infomation
        ' //--Loading Data
        _chartingRef.AddChartInfo(Me.ActiveTestData.RotEval.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        If Me.ActiveTestData.com.m_HealthLevelID <> -1 Then
            _chartingRef.AddChartInfo(Me.ActiveTestData.RotEval.TD.dsChartXML, lblCond.Text, lblValCond.Text, "", False, Me.ActiveTestData.com.m_HealthColor)
        Else

            _chartingRef.AddChartInfo(Me.ActiveTestData.RotEval.TD.dsChartXML, lblCond.Text, lblValCond.Text, "", True)
        End If

    End Sub
    ''' <summary>
    ''' Adds a single GraphInfo row whose Scale is left empty. UpdateGraphInfo later writes into
    ''' Rows(0), so this row must stay the first one.
    ''' </summary>
    Private Sub AddGraphInfo()

        Dim dt As DataTable = Me.ActiveTestData.RotEval.TD.dsChartXML.Tables("GraphInfo")

        Dim reportLabels As DataSet = _reportRef.getReportLabelDef()
        Dim dr As DataRow

        dr = dt.NewRow()
        dr.Item("ShowGraph") = "True"
        dr.Item("Name") = "Current Time Domain"
        dr.Item("Type") = "XYPlot"
        dr.Item("Displayed_Data") = ""
        dr.Item("Scale_Display_Name") = reportLabels.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
        dr.Item("Scale") = ""

        dt.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Index 0 ("Full") stores an empty scale. Any other index stores the list text, for example "x
    ''' 128" for index 7.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Dim dt As DataTable = Me.ActiveTestData.RotEval.TD.dsChartXML.Tables("GraphInfo")
        If cboScale.SelectedIndex = 0 Then
            dt.Rows(0)("Scale") = ""
        Else
            dt.Rows(0)("Scale") = cboScale.SelectedItem
        End If

    End Sub
    ''' <summary>
    ''' Chooses the series by the checkbox's Name string. A checkbox with any other name changes
    ''' nothing. Unchecked hides the chart series and removes its legend entry, and checked restores
    ''' both.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim bV As Boolean = c.Checked
        Dim status As C1.Win.C1Chart.SeriesDisplayEnum = SeriesDisplayEnum.Hide
        If bV Then
            status = SeriesDisplayEnum.Show
        End If

        ' //--Start:   PWM:007 changes the checkbox to the name of the chart series in the data set

        Select Case c.Name
            Case "chkI1"
                ' //--Start: PWM:153 modify Charting for C1NamespaceConversion
                _chartLineChart_I1.Display = status

                _chartLinelegend_I1.LegendEntry = bV
                ' //--End:  PWM:153 modify Charting for C1NamespaceConversion

            Case "chkI2"
                ' //--Start: PWM:153 modify Charting for C1NamespaceConversion
                _chartLineChart_I2.Display = status

                _chartLinelegend_I2.LegendEntry = bV

            Case "chkI3"
                ' //--Start: PWM:153 modify Charting for C1NamespaceConversion
                _chartLineChart_I3.Display = status

                _chartLinelegend_I3.LegendEntry = bV

                ' //--End:  PWM:007 changed the translation and name of the checkbox to the chart series in the data set

        End Select

    End Sub
    ''' <summary>
    ''' Copies the five total RMS results from the test's vType values into the fields that
    ''' InitGridSpectrum and the report read.
    ''' </summary>
    Private Sub GetResultsArrayData()
        Me.ActiveTestData.RotEval.TD.CurrentTotRMS1_TimeDomain = Me.ActiveTestData.com.vType.CurrentTotRMS1_32
        Me.ActiveTestData.RotEval.TD.CurrentTotRMS2_TimeDomain = Me.ActiveTestData.com.vType.CurrentTotRMS2_36
        Me.ActiveTestData.RotEval.TD.CurrentTotRMS3_TimeDomain = Me.ActiveTestData.com.vType.CurrentTotRMS3_40
        Me.ActiveTestData.RotEval.TD.CurrentTotRMSAvg_TimeDomain = Me.ActiveTestData.com.vType.CurrentTotRMSavg_44
        Me.ActiveTestData.RotEval.TD.CurrentTotRMSImbal_TimeDomain = Me.ActiveTestData.com.vType.CurrentTotRMSImbal_106

    End Sub
    ''' <summary>
    ''' Writes the five values into column 1, rows 1 to 5, formatted to two decimals with culture
    ''' grouping. For example, 1234.5 becomes "1,234.50" under a culture that uses a comma for
    ''' grouping.
    ''' </summary>
    Private Sub InitGridSpectrum()
        Dim sv As SheetView = gridRMS.ActiveSheet
        With sv
            ' //--Start: PWM:092 replaces FormatNumber(data.Value, 2)
            .Cells(1, 1).Text = FormatNumber(Me.ActiveTestData.RotEval.TD.CurrentTotRMS1_TimeDomain, 2)
            .Cells(2, 1).Text = FormatNumber(Me.ActiveTestData.RotEval.TD.CurrentTotRMS2_TimeDomain, 2)
            .Cells(3, 1).Text = FormatNumber(Me.ActiveTestData.RotEval.TD.CurrentTotRMS3_TimeDomain, 2)
            .Cells(4, 1).Text = FormatNumber(Me.ActiveTestData.RotEval.TD.CurrentTotRMSAvg_TimeDomain, 2)
            .Cells(5, 1).Text = FormatNumber(Me.ActiveTestData.RotEval.TD.CurrentTotRMSImbal_TimeDomain, 2)
        End With
    End Sub

    ''' <summary>
    ''' The starting check marks (Show All on, Graph Only off) match the panels being visible when
    ''' the form opens.
    ''' </summary>
    Sub AddContextMenus()
        ' //--Create context menues for the background of the form
        ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
        ctxtMenuShowAll.Checked = True

        showGraphMenu = New ContextMenu

        ' //--Add menu items
        showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
        showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

        ' //--Assign to chart
        Me.ContextMenu = showGraphMenu
    End Sub

    ''' <summary>
    ''' The early return stops the form from growing twice. Otherwise the panels are shown again and
    ''' the form grows by their sizes; for example, a 200-pixel right panel adds 200 to the width.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked = True Then
            Return
        End If

        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True

        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True

        Me.Width += PanelRight.Width
        Me.Height += PanelTop.Height + PanelBottom.Height
    End Sub
    ''' <summary>
    ''' Mirrors MenuShowAll. The panel sizes still hold after hiding, so the form shrinks by exactly
    ''' the amount MenuShowAll later adds back.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked = True Then
            Return
        End If

        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False

        Me.Width -= PanelRight.Width
        Me.Height -= PanelTop.Height + PanelBottom.Height
    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' The flag is set before Close so Form_Closed releases the child forms.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.ActiveTestData.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub
    ''' <summary>
    ''' Exports the primary group's series into a new, unseen spread and saves it as Excel. The
    ''' default name is stamped with the current time as yyyyMMddHHmmss. Cancelling the dialog
    ''' returns without exporting.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' //--Save data to excel
        Dim grid As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread
        Dim saveDiag As New SaveFileDialog
        saveDiag.DefaultExt = "xml"
        saveDiag.CheckFileExists = False
        saveDiag.InitialDirectory = UI.GetFileSaveLocation
        saveDiag.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        saveDiag.Title = MultiLang.Translate("Save Data")

        saveDiag.FileName = "data_" & Format(Now(), "yyyyMMddHHmmss") & ".xls"

        If saveDiag.ShowDialog = DialogResult.OK Then
            UI.UpdateDefaultSaveLocation(saveDiag.FileName)

            ' The UI's default save location is updated before export, so it changes even if the
            ' Excel save fails afterwards.
            ExportToExcel.SaveChartDataToExcel(atd, Text, grid, Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)

            If Not grid.SaveExcel(saveDiag.FileName) Then
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If
        Else
            Return
        End If
    End Sub
    ''' <summary>
    ''' Uses the text after "|" when the caption splits into exactly two parts; "Motor | Graph"
    ''' gives "Graph". With no bar or with several bars, the full caption is used. The header is
    ''' shown only while the image is saved.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' //--Save bitmap to file
        Dim defaultFileName As String = Text
        Dim vals As String()
        vals = defaultFileName.Split(New Char() {"|"c})
        If vals.Length = 2 Then
            defaultFileName = vals(1).Trim
        End If

        chart.Header.Text = defaultFileName
        chart.Header.Visible = True
        _chartingRef.saveChartToFileDialog(chart, defaultFileName)
        chart.Header.Visible = False
    End Sub
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' //--printing the report
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' //--print preview
        print(True)
    End Sub
    ''' <summary>
    ''' Fills a compose message with the asset and test identifiers and message type 1, then passes
    ''' it to the late-bound Messaging component by method name.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim objComposeMsg = New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Dim objMessaging As Object = UI.getComponentRef("Messaging")
        objComposeMsg.AssetOrgSite = Me.ActiveTestData.com.m_AssetOrgSite
        objComposeMsg.MsgTypeId = 1
        objComposeMsg.BelmemexAssetSectionId = Me.ActiveTestData.com.m_BelmemexAssetSectionId
        objComposeMsg.TestTypeID = Me.ActiveTestData.com.m_TestTypeId
        objComposeMsg.AssetName = Me.ActiveTestData.com.m_AssetName
        objComposeMsg.AssetUUID = Me.ActiveTestData.com.m_AssetUUID
        objMessaging.methodInterface("composeDiagnosticMsg", objComposeMsg)

    End Sub
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        ' When the tech type id of the active test history is 9, the correction dialog is not
        ' opened.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            ' //--Start: Pass AD handler to correct data dialog to save data when a majority of changes are detected
            Dim correctDataDialog As New FormCorrectionsDialog(_refs, Me)

            ' The dialog receives the test data, this form as parent, the UI and the location
            ' before FormInitialize. It is shown modally over this form and disposed once it
            ' closes.
            With correctDataDialog
                .SetActiveTestData = atd
                .SetParentForm = Me
                .setUiRef(Me.UI)
                .SetAssemblyLocation = assemblyLocation
                .FormInitialize()
                .StartPosition = FormStartPosition.CenterParent
                .ShowDialog(Me)
            End With
            correctDataDialog.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Flips the item's check mark. The callers then read the new state.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If (.Checked = True) Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' The check mark is toggled first, so the new state is what gets applied to both the chart and
    ''' the legend before they are redrawn.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' //--Turn on or off patterns depending on the current state
        changeMenuButtonCheck(_showPatternsMenu)

        _chartingRef.SetPatternUse(chart, Me.ActiveTestData.RotEval.TD.chGroup_Prm, 0, 3, _showPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, Me.ActiveTestData.RotEval.TD.chGroup_Prm, 0, 3, _showPatternsMenu.Checked)

        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' //--Turn on or off markers depending on the current state
        changeMenuButtonCheck(_showMarkersMenu)

        _chartingRef.SetMarkerUse(chart, Me.ActiveTestData.RotEval.TD.chGroup_Prm, 0, 3, _showMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, Me.ActiveTestData.RotEval.TD.chGroup_Prm, 0, 3, _showMarkersMenu.Checked)

        chart.Refresh()
        ChartLegend.Refresh()
    End Sub


    ''' <summary>
    ''' sender.text is late bound and names the form to bring to the front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        SendFormToFront(atd, sender.text)

    End Sub
    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub
    ''' <summary>
    ''' Children are released only when Close All set the flag. A plain Close leaves them open.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        If atd.com.CloseAll = True Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub
    'Slider control
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollHChart.ValueChanged
        ' Ignored until initialization completes, so the scroll bar's own setup does not move the
        ' axis.
        If Me.isFormInitialize Then
            _chartingRef.SliderScroll(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm), Me.ScrollHChart)
        End If
    End Sub
    ''' <summary>
    ''' After initialization, zooms the X axis to the chosen scale, resets the slider, and records
    ''' the index in ScaleIndex.
    ''' </summary>
    Private Sub CboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged
        If Me.isFormInitialize Then
            ' //--Start: PWM:153 modify Charting for C1NamespaceConversion
            _chartingRef.ChartZoom(Me.chart.ChartArea.AxisX,
                                   Me.chart.ChartGroups(Me.ActiveTestData.RotEval.TD.chGroup_Prm),
                                   Me.cboScale.SelectedIndex, Me.ScrollHChart)
            ' //--End:  PWM:153 modify Charting for C1NamespaceConversion

            Me.ActiveTestData.RotEval.TD.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    ''' <summary>
    ''' All three checkbox handlers pass the sender to ChgSeriesStatus, which selects the series by
    ''' the checkbox name.
    ''' </summary>
    Private Sub chkI1_CheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI2_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI3_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Brings the form forward whenever the background context menu opens, as clicking the chart
    ''' does.
    ''' </summary>
    Private Sub showGraphMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        ' Starts a drag only with the left button held and either Ctrl pressed or the pointer in
        ' the plot area. Or evaluates both operands, so the region lookup always runs.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control _
                    Or chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.PlotArea Then
                PerformChartDoDragDrop(atd, chart, Me.ActiveTestData.RotEval.TD.FormID(ActiveTestData.com.m_TestTypeId), Me.ActiveTestData.RotEval.TD.FormID(ActiveTestData.com.m_TestTypeId), Me.cboScale.SelectedIndex, Me) 'PWM:047
            End If
        End If
    End Sub

    ' //--Start:  PWM:122 save data function
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' Hands a new save object built from the current test data to SaveTest. The function
        ' returns True whatever SaveTest does.
        Dim savedata As New SaveRotorEvaluationData(Me.atd)           ' //--Start:  PWM:215 changes for multi threading
        SaveTest(savedata)                                            ' //--Start:  PWM:215 changes for multi threading
        Return True
    End Function

    ' //--End:  PWM:122 save data function

#Region "Window state saving and restore"

    Private Sub FormCurrentTD_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Acts only on real state changes. Going from Maximized through Minimized to Normal skips
        ' the restore, because the previous state is then Minimized.
        If WindowState = _lastWindowState Then
            Return
        End If
        If WindowState = Windows.Forms.FormWindowState.Maximized AndAlso _lastWindowState = Windows.Forms.FormWindowState.Normal Then
            If chart IsNot Nothing Then
                _prevXMajor = chart.ChartArea.AxisX.UnitMajor
                _prevXMinor = chart.ChartArea.AxisX.UnitMinor
                _prevYMajor = chart.ChartArea.AxisY.UnitMajor
                _prevYMinor = chart.ChartArea.AxisY.UnitMinor
                _prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                _prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
            End If
        End If
        ' Writes the saved units back, then switches the axes to automatic scaling and repaints,
        ' so the chart recalculates its axes for the smaller size.
        If WindowState = Windows.Forms.FormWindowState.Normal AndAlso _lastWindowState = Windows.Forms.FormWindowState.Maximized Then
            If chart IsNot Nothing Then
                'restore the default values of auto and the units we saved
                chart.ChartArea.AxisX.UnitMajor = _prevXMajor
                chart.ChartArea.AxisX.UnitMinor = _prevXMinor
                chart.ChartArea.AxisY.UnitMajor = _prevYMajor
                chart.ChartArea.AxisY.UnitMinor = _prevYMinor
                chart.ChartArea.AxisY2.UnitMajor = _prevY2Major
                chart.ChartArea.AxisY2.UnitMinor = _prevY2Minor
                chart.ChartArea.AxisX.AutoMajor = True
                chart.ChartArea.AxisX.AutoMinor = True
                chart.ChartArea.AxisX.AutoOrigin = True
                chart.ChartArea.AxisY.AutoMajor = True
                chart.ChartArea.AxisY.AutoMinor = True
                chart.ChartArea.AxisY.AutoOrigin = True
                chart.ChartArea.AxisY2.AutoMajor = True
                chart.ChartArea.AxisY2.AutoMinor = True
                chart.ChartArea.AxisY2.AutoOrigin = True
                Me.Update()
                Me.Refresh()
            End If
        End If
        ' Recorded on every state change so the next Resize can compare against it.
        _lastWindowState = WindowState
    End Sub
#End Region
End Class
