' The form computes a power FFT for the active test, plots it in a main chart and a legend chart,
' and drives a vertical cursor line whose values appear in a cursor grid. FormInitialize must run
' once before the user works with the form. It builds the menus, runs Power.Calc_pw_FFT, plots
' through PowerGraphs.FFT, caches the first four series and three grid rows, and only then sets
' isFormInitialize, which the zoom and scroll handlers check. The checkboxes, the phase toggle
' buttons, cursor movement and Find Peak all work through those cached references. The Linear and
' dB options re-plot through PowerFFTChartPlotting, using PlotMode to avoid converting the data
' twice, and DisplayChanged repeats the calculation and plotting after corrections. Printing
' rebuilds the dsChartXML tables and passes prepared copies of the charts and grids to the report
' component.
Imports belmemex.util
Imports Emax.belmemex.emax.calculations
Imports ZenroLin
Imports belmemex.util.Clipboard
Imports belmemex.util.methodInterfaceObjects


Partial Public Class FormPowerFFT
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Set True at the end of FormInitialize. The zoom and scroll handlers do nothing while it is
    ''' False, so setup can set cboScale.SelectedIndex without zooming. It is also passed to the
    ''' ConvertAndPlot calls, and DisplayChanged switches it off and on around them.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    Private _powerGraphs As PowerGraphs
    Private _pdo
    ''' <summary>
    ''' These are declared without a type, so they are Object and every call on them is late-bound.
    ''' _chartingRef is first set in the constructor from _refs and set again in FormInitialize from
    ''' UI.
    ''' </summary>
    Private _chartingRef, Report, TestSelection
    Private DialogInputResult As String
    Private _power As calculations.Power
    Private CursorName As String
    ''' <summary>
    ''' ClearTableLabel returns at once while this holds -1.
    ''' </summary>
    Private firstAvailableSeries As Int16
    ''' <summary>
    ''' This is the data-point index under the vertical cursor line. UpdateCursorGrid recomputes it
    ''' from the line's X position on each refresh.
    ''' </summary>
    Private selectedPoint As Int64
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Series 3 of the primary chart group is the vertical cursor line, and its X(0) is the cursor
    ''' position. Zooming, Find Peak, the arrow keys and the cursor grid all read or move it.
    ''' </summary>
    Private cLineChart_VLine As C1.Win.C1Chart.ChartDataSeries
    Private cLine_VLine As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_2 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_3 As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' These are series 0 to 2 of the primary group. They are fetched again after every plot
    ''' because PowerGraphs.FFT rebuilds the series list.
    ''' </summary>
    Private cLine_1 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_2 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_3 As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' These are rows 2 to 4 of the cursor grid, one per plotted line. ChgSeriesStatus hides or
    ''' shows each row together with its line.
    ''' </summary>
    Private cRow_1 As FarPoint.Win.Spread.Row
    Private cRow_2 As FarPoint.Win.Spread.Row
    Private cRow_3 As FarPoint.Win.Spread.Row
    ''' <summary>
    ''' Holds LinearPlot (1) or dBPlot (2), and 0 before any option handler has run. The guards in
    ''' optLinear_Checked and SelectOptDB compare against it so that the conversion to the mode
    ''' already shown is skipped.
    ''' </summary>
    Private PlotMode As Integer
    Private Const LinearPlot As Int16 = 1
    Private Const dBPlot As Int16 = 2


    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem, ShowMarkersMenu As ToolStripMenuItem
    Private HarmonicsMenu As ToolStripMenuItem
    Private rawDataButton As ToolStripMenuItem
    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem


    Private gr_RMS_I1, gr_RMS_I2, gr_RMS_I3 As Short
    Private gr_FLA_I1, gr_FLA_I2, gr_FLA_I3 As Short
    Private gr_Speed As Short
    Private gr_EccFreq As Short

    ''' <summary>
    ''' _refs is assigned before InitializeComponent. The chart mouse handlers are attached here
    ''' with AddHandler rather than with Handles clauses.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)

        ' This call is required by the Windows Form Designer.
        _refs = refs
        InitializeComponent()

        ' PowerGraphs is created once per form and reused by FormInitialize and DisplayChanged to
        ' redraw both charts.
        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
    End Sub

    ''' <summary>
    ''' assemblyLocation feeds SetReportTitle, ReportTitle.Generate and the corrections dialog, so
    ''' it needs to be set before FormInitialize or printing.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property


    Public Sub setpdoRef(ByRef pdo As Object)

        _pdo = pdo

    End Sub
    Public WriteOnly Property setReportRef() As Object
        Set(value As Object)
            Report = value
        End Set
    End Property

    Public WriteOnly Property setTestSelectionRef() As Object
        Set(value As Object)
            TestSelection = value
        End Set
    End Property

    ''' <summary>
    ''' atd must be set before FormInitialize, because initMenu, the calculation and the plotting
    ''' all read it.
    ''' </summary>
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData

        Get
            Return atd
        End Get
        Set(value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set

    End Property

    ''' <summary>
    ''' Always True for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean

        Get
            Return True
        End Get

    End Property

    Public WriteOnly Property setCursorName() As String

        Set(value As String)
            CursorName = value

        End Set

    End Property
    ''' <summary>
    ''' Records this form's hash code as the selected form and the Emax group as the active
    ''' selection group whenever the form gains focus.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)

        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name

    End Sub
#Region "Menu and Windows Item"


    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus, with every caption passed through
    ''' MultiLang.Translate. It reads atd to pick the form ID for the test type, so atd must already
    ''' be set.
    ''' </summary>
    Private Sub initMenu()
        'file menu
        Dim fileMenu As ToolStripMenuItem = menuBar.Items.Add("&" + MultiLang.Translate("File"))
        Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
        Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim PrintPreview As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim saveAsExcel As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)
        Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.Control Or Keys.X)
        Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X)
        With fileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveChartDataAsMenu)
            .Add(saveBitmapMenu)
            .Add(New ToolStripSeparator)
            .Add(PrintPreview)
            .Add(printMenu)
            .Add(New ToolStripSeparator)
            .Add(closeMenu)
            .Add(closeAllMenu)
        End With
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)
        Dim editMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim NotesMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)
        With editMenu.DropDownItems
            .Add(NotesMenu)
        End With

        ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
        ' The View entries come from the form ID looked up by the current test type ID.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId))

        Dim OptionsMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
        Dim CorrectDisplayedDataMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)
        With OptionsMenu.DropDownItems
            .Add(CorrectDisplayedDataMenu)
        End With
        OptionsMenu.DropDownItems.Add(New ToolStripSeparator)
        BaselineMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
        CreateSetBaseLineMenu(Me, atd)
        Dim GraphLineStyleMenu As ToolStripMenuItem
        GraphLineStyleMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With GraphLineStyleMenu.DropDownItems
            .Add(ShowPatternsMenu)
            .Add(ShowMarkersMenu)
        End With
        menuBar.Items.Add(WindowsMenu)
        AddWindowItemToAll(Me, atd, atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId))


        ' When the test type produces no View entries, both View and Windows are hidden instead of
        ' showing empty menus.
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If

        Me.Controls.Add(menuBar)
        MainMenuStrip = menuBar

        MainMenuStrip = New MenuStrip

    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Form_Closed reads this flag and releases the child forms only when the close came from
        ' Close All.
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Exports series 0 to 3 of the primary group into a grid that is never shown, then writes that
    ''' grid as an Excel file. When SaveExcel returns False, an error message is shown instead of an
    ''' exception being thrown. The default file name carries a yyyyMMddHHmmss timestamp.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        Try
            Dim grid As New FarPoint.Win.Spread.FpSpread
            Dim saveDialog As New SaveFileDialog

            saveDialog.DefaultExt = "xml"
            saveDialog.CheckFileExists = False
            saveDialog.InitialDirectory = UI.GetFileSaveLocation
            saveDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            saveDialog.Title = MultiLang.Translate("Save Data")
            saveDialog.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            If saveDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The chosen folder becomes the default save location before the export runs, even
                ' if the export then fails.
                UI.UpdateDefaultSaveLocation(saveDialog.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Text, grid, chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                If Not grid.SaveExcel(saveDialog.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As EventArgs)
        Dim ChartTitle As String
        Try
            ChartTitle = Me.Text
            ' A title with exactly one "|" keeps only its trimmed right part, so "Pump A | Power
            ' FFT" becomes "Power FFT". Text with zero or two or more "|" is used whole.
            Dim HeaderStr() As String = ChartTitle.Split("|")
            If HeaderStr.Length = 2 Then
                ChartTitle = HeaderStr(1).Trim
            End If
            chart.Header.Text = ChartTitle
            ' The header is shown only while the image is saved and is hidden again on both the
            ' success path and the error path, so the on-screen chart never keeps it.
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, ChartTitle)
            chart.Header.Visible = False

        Catch ex As Exception
            chart.Header.Visible = False
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save the graph image"))
        End Try
    End Sub
    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' Rebuilds the report dataset from scratch on every print or preview. Clear empties every
    ''' table but keeps the schema created in FormInitialize.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        atd.power.Pw_FFT.dsChartXML.Clear()
        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()
        ' This must follow AddGraphInfo, because it writes into the row that AddGraphInfo has just
        ' added at index 0.
        UpdateGraphInfo()
        ' The report receives prepared copies of the charts and grids, not the live controls.
        Dim cChart As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(chart)
        Dim legendChart As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(ChartLegend)
        Dim gridNP As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Dim cursorGrid As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(GridCursor, True, False)
        Report.showPowerFFTReport(cChart, legendChart, gridNP, cursorGrid, Me.atd.power.Pw_FFT.dsChartXML, IsPreview)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


    End Sub
    ''' <summary>
    ''' Passes the asset and test identity to the Messaging component, which is called by method
    ''' name. MsgTypeId is fixed at 1, and any failure is shown through Debug.DisplayError rather
    ''' than thrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim msgRef As Object
        Dim methodObject As New composeDiagnosticMsg
        Try
            msgRef = UI.getComponentRef("Messaging")
            methodObject.AssetOrgSite = atd.com.m_AssetOrgSite
            methodObject.MsgTypeId = 1
            methodObject.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            methodObject.TestTypeID = CStr(atd.com.m_TestTypeId)
            methodObject.AssetName = atd.com.m_AssetName
            methodObject.AssetUUID = atd.com.m_AssetUUID
            msgRef.methodInterface("composeDiagnosticMsg", methodObject)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' For tech type 9 the corrections dialog is not offered at all.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The dialog receives this form as ISaveTestData. It is shown modally and disposed as soon
        ' as it closes.
        Dim frmCorrectionsDialog As New FormCorrectionsDialog(_refs, CType(Me, ISaveTestData))
        frmCorrectionsDialog.SetActiveTestData = atd
        frmCorrectionsDialog.SetParentForm = Me
        frmCorrectionsDialog.setUiRef(UI)
        frmCorrectionsDialog.SetAssemblyLocation = assemblyLocation
        frmCorrectionsDialog.FormInitialize()
        frmCorrectionsDialog.StartPosition = FormStartPosition.CenterParent
        frmCorrectionsDialog.ShowDialog(Me)
        frmCorrectionsDialog.Dispose()
    End Sub
    ''' <summary>
    ''' Refreshes the display for the corrected data and marks the data as unsaved, so the save
    ''' commands treat it as changed.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub
    ''' <summary>
    ''' The new checked state is applied to both the chart and the legend in the same group, so the
    ''' legend samples keep matching the plotted lines.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.power.Pw_FFT.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.power.Pw_FFT.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub
    Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.power.Pw_FFT.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.power.Pw_FFT.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub
    ''' <summary>
    ''' Flips the item's Checked state. The handlers read the new value right after this call.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Public WriteOnly Property ReturnDialogInput() As String
        Set(value As String)
            Me.DialogInputResult = value
        End Set
    End Property

    ''' <summary>
    ''' The clicked Windows item's text identifies the form to bring to the front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)

    End Sub

    Private Sub Form_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed

        ' CloseAll is set only by Close All, so a plain Close leaves the child forms open.
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If

    End Sub

    Public Sub showForm()

        Me.Show()

    End Sub

    ''' <summary>
    ''' The order of steps matters here. The series and grid rows must be cached before chk1 to chk3
    ''' are checked, because each change raises CheckedChanged and ChgSeriesStatus then uses them.
    ''' If the calculation fails, the function returns False with isFormInitialize still False, so
    ''' the zoom and scroll handlers stay inert.
    ''' </summary>
    Public Function FormInitialize() As Boolean

        Try
            Dim result As Boolean
            Dim chartDataSeries As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim chartData As C1.Win.C1Chart.ChartDataSeriesCollection
            Spreads.defaultGridSetup(GridCursor, FarPoint.Win.Spread.OperationMode.[ReadOnly])
            initMenu()
            AddContextMenus()
            _chartingRef = UI.getComponentRef("Charting")
            _power = New belmemex.emax.calculations.Power(ReferenceObjects.CreateReferenceObject(UI), atd)
            result = _power.Calc_pw_FFT()

            If Not result Then
                Return False
            End If

            ' This creates the chart series that the following lines index. Index 3 is expected to
            ' be the cursor line.
            _powerGraphs.FFT(chart, ChartLegend, atd)

            chartDataSeries = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList
            cLine_1 = chartDataSeries(0)
            cLine_2 = chartDataSeries(1)
            cLine_3 = chartDataSeries(2)
            cLineChart_VLine = chartDataSeries(3)

            chartData = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList
            cLinelegend_1 = chartData(0)
            cLinelegend_2 = chartData(1)
            cLinelegend_3 = chartData(2)


            ' This fills the cursor grid's live column from the cursor line's current X, then
            ' caches rows 2 to 4.
            InitializeGridCursor()
            'graph the charts:
            InitializeNamePlateData()
            ' These assignments raise CheckedChanged wherever the value changes, which shows each
            ' line, legend entry and grid row and sets the state of the toggle buttons.
            chk1.Checked = True
            chk2.Checked = True
            chk3.Checked = True
            chkVerticle.Checked = True
            ' The entries are "Full" and then "x 2", "x 4" up to "x 128" (2^1 to 2^7), so index 0
            ' always means no zoom.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            For i As Short = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
            Next

            ' Because isFormInitialize is still False, this does not run the zoom handler.
            ' SetSlider is therefore called directly afterwards.
            cboScale.SelectedIndex = 0

            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            ' The entries are the numbers 3 to 21, so each index is 3 less than its value. That is
            ' why Find Peak passes SelectedIndex + 3.
            For i As Integer = 3 To 21
                cboTol.Items.Add(i)
            Next

            ' Index 3 selects a tolerance of 6.
            cboTol.SelectedIndex = 3
            ' Checking this raises optLinear_Checked while PlotMode is still 0, so the linear
            ' plotting and the table refresh run once here.
            optLinear.Checked = True

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, UI.activeSelection.dsServerProbes)
            SetReportTitle(assemblyLocation, atd.power.Pw_FFT, atd)
            ' A new dataset is created, and CreateChartDataSet defines the ReportInfo, GraphInfo
            ' and chart info tables that print later fills.
            atd.power.Pw_FFT.dsChartXML = New DataSet("PowerFFT")
            _chartingRef.CreateChartDataSet(atd.power.Pw_FFT.dsChartXML)
            ' From here on, scale and scroll changes act on the chart.
            isFormInitialize = True
            MultiLang.TranslateSpreadSheet(GridCursor)
            MultiLang.TranslateSpreadSheet(gridNamePlate)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId)
            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)


            Return True

        Catch ex As Exception
            Throw ex

        End Try

    End Function
    ''' <summary>
    ''' Runs the calculation and plotting again with the current test data. If the calculation fails
    ''' it returns silently and leaves the old plot, and any exception is swallowed.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            Dim PowerFFT As New belmemex.emax.calculations.Power(_refs, atd)
            Dim result As Boolean
            Dim chartDataSeries As C1.Win.C1Chart.ChartDataSeriesCollection
            Dim chartData As C1.Win.C1Chart.ChartDataSeriesCollection


            result = PowerFFT.Calc_pw_FFT()

            If Not result Then
                Return
            End If

            ' The redraw replaces the series, so every cached series reference is refreshed right
            ' after it.
            _powerGraphs.FFT(chart, ChartLegend, atd)
            chartDataSeries = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList
            cLine_1 = chartDataSeries(0)
            cLine_2 = chartDataSeries(1)
            cLine_3 = chartDataSeries(2)
            cLineChart_VLine = chartDataSeries(3)

            chartData = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList
            cLinelegend_1 = chartData(0)
            cLinelegend_2 = chartData(1)
            cLinelegend_3 = chartData(2)

            ' The replot shows every series, so the user's current checkbox choices are applied
            ' again to the new series.
            setLinesToShow()
            InitializeGridCursor()

            ' With isFormInitialize True, this runs the zoom handler if the index actually
            ' changes.
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            ' SelectOptLinear first resets PlotMode to LinearPlot. Without it, PlotMode would
            ' still be dBPlot here, so SelectOptDB would return on its guard and leave the freshly
            ' calculated data unconverted. The fresh data is linear, so it runs as before
            ' initialization (no conversion from dB).
            isFormInitialize = False
            If optLinear.Checked Then
                SelectOptLinear()
            Else
                SelectOptLinear()
                ' SelectOptLinear has already run with the flag False, so its reset of the scale
                ' index did not zoom. Only the dB conversion below sees the flag as True.
                isFormInitialize = True
                SelectOptDB()
            End If
            isFormInitialize = True

            ' Unlike FormInitialize, no server probe set is passed here. The existing chart info
            ' entry is then edited in place rather than added again.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
            _chartingRef.EditChartInfo(atd.power.Pw_FFT.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies each checkbox's current state to the newly fetched lines, legend entries and grid
    ''' rows, without changing the checkboxes themselves.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim checkBoxes As CheckBox() = New CheckBox() {chk1, chk2, chk3}
        For i As Short = 0 To checkBoxes.GetUpperBound(0)
            ChgSeriesStatus(checkBoxes(i))
            ChgSeriesStatus(checkBoxes(i))
        Next

    End Sub
#End Region

#Region "Initialize"

    ''' <summary>
    ''' The panel's first control is taken as the nameplate grid. Printing and translation both use
    ''' this reference later.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Try
            Dim Panel As Panel
            Panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
            gridNamePlate = Panel.Controls(0)
            PanelNP.Controls.Add(Panel)
            Panel.Dock = DockStyle.Fill
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Row 1 of the grid holds the cursor X value and rows 2 to 4 hold the three line values. Those
    ''' three rows are cached for ChgSeriesStatus.
    ''' </summary>
    Private Sub InitializeGridCursor()
        UpdateCursorGrid()
        With GridCursor.ActiveSheet
            cRow_1 = .Rows(2)
            cRow_2 = .Rows(3)
            cRow_3 = .Rows(4)

        End With

    End Sub
#End Region

#Region "Chart Scalling"

    ''' <summary>
    ''' After zooming, the chart is centred on the data point nearest the cursor line, so the cursor
    ''' stays in view at the new zoom level. The chosen index is also kept in ScaleIndex.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        If Not isFormInitialize Then Exit Sub
        Dim viewPortGroup As Byte
        Dim viewPortX, LineVX As Single
        _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
        atd.power.Pw_FFT.ScaleIndex = sender.SelectedIndex
        viewPortGroup = atd.power.Pw_FFT.chGroup_Prm
        ' FindPoint maps the cursor line's X to an index in the FFT X data. The X of series 0 at
        ' that index is then used as the centre.
        LineVX = ChartDataPoints.FindPoint(atd.power.Pw_FFT.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
        viewPortX = chart.ChartGroups(viewPortGroup).ChartData.SeriesList(0).X(CInt(LineVX))
        _chartingRef.CenterAxisOnPoint(chart, viewPortX, viewPortGroup, 0)

    End Sub

    ''' <summary>
    ''' Scrolling is ignored until FormInitialize has finished.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged

        If isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm), ScrollHChart)
        End If

    End Sub
#End Region

#Region "Chart Selection"

    ''' <summary>
    ''' Every toggle button goes through PhaseSelection, which decides between on and off from the
    ''' button's name alone.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdToggleIOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdToggleVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdToggleVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdToggleVVOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdToggleVVOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdTogglePhase1Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleOff.Click
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdTogglePhase1On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToggleOn.Click
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdTogglePhase2Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdTogglePhase2On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdTogglePhase3Off_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub

    Private Sub cmdTogglePhase3On_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        PhaseSelection(CType(sender, Control))
    End Sub
#End Region

#Region "Channel Selection"

    Private Sub chkI3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkI2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV23_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkV13_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub

    ''' <summary>
    ''' A control name containing "off", in any case, clears chk1 to chk3, and any other name checks
    ''' them all. Each changed box then raises its own CheckedChanged.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        Dim check As Boolean = True
        If c.Name.ToLower.Contains("off") Then check = False
        chk1.Checked = check
        chk2.Checked = check
        chk3.Checked = check

    End Sub

    ''' <summary>
    ''' The checkbox name picks which line, legend entry and grid row to show or hide. A name other
    ''' than chk1 to chk3 returns before the toggle buttons are updated.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim status As Boolean = c.Checked
        Dim displayState As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        If status = True Then displayState = C1.Win.C1Chart.SeriesDisplayEnum.Show

        Select Case c.Name
            Case "chk1"
                cLine_1.Display = displayState
                cLinelegend_1.LegendEntry = status
                cRow_1.Visible = status
            Case "chk2"
                cLine_2.Display = displayState
                cLinelegend_2.LegendEntry = status
                cRow_2.Visible = status
            Case "chk3"
                cLine_3.Display = displayState
                cLinelegend_3.LegendEntry = status
                cRow_3.Visible = status

            Case Else
                Exit Sub
        End Select
        cmdButtonDisplay(c.Name)
    End Sub


    Private Sub cmdButtonDisplay(ByVal name As String)
        Dim IAxisTitle As String = MultiLang.Translate("On")
        ' Val turns True into -1 and False into 0. All three checked gives -3, so only Off is
        ' enabled; none checked gives 0, so only On is enabled; two checked gives -2, so both are
        ' enabled.
        Select Case CInt(Val(chk1.Checked) + Val(chk2.Checked) + Val(chk3.Checked))

            Case -3
                cmdToggleOff.Enabled = True
                cmdToggleOn.Enabled = False
            Case 0
                cmdToggleOff.Enabled = False
                cmdToggleOn.Enabled = True
            Case Else
                cmdToggleOff.Enabled = True
                cmdToggleOn.Enabled = True
        End Select

    End Sub
#End Region

#Region "Chart Layout"

    Private Sub cmdAddTables_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddTables.Click
        AddTableLabel(True, False)
    End Sub

    Private Sub cmdAddLabels_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)
    End Sub

    Private Sub cmdClearLabels_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClearLabels.Click
        ClearTableLabel(False, True)
    End Sub

    Private Sub cmdClearTables_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClearTables.Click
        ClearTableLabel(True, False)
    End Sub

    Private Sub cmdClearBoth_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClearBoth.Click
        ClearTableLabel(True, True)
    End Sub

    ''' <summary>
    ''' Grid columns 0 and 1 are fixed, holding the row captions and the live cursor values. Stored
    ''' cursor columns start at index 2.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
        'IN:    ClearTabke [I] (Boolean)
        ' If the cursor is going to be cleared then this Boolean must be True
        '       ClearLabel [I] (Boolean)
        ' If the cursor label is going to be cleared this variable must be True
        If firstAvailableSeries = -1 Then Return
        If ClearTable Then
            Dim columns As FarPoint.Win.Spread.Columns = GridCursor.ActiveSheet.Columns
            Dim columnCount As Int16 = CType(columns.Count, Int16)
            ' With 5 columns this removes 3, starting at column 2. With only the two fixed columns
            ' nothing is removed.
            Dim columnsToRemove As Integer = columnCount - 2
            If columnsToRemove <> 0 Then
                columns.Remove(2, columnsToRemove)
            End If
        End If
        If ClearLabel Then
            Dim labels As C1.Win.C1Chart.LabelsCollection = chart.ChartLabels.LabelsCollection
            Dim labelCount As Int16 = CShort(labels.Count)

            ' Labels are removed from the last one to the first, so the remaining indexes stay
            ' valid while the collection shrinks.
            For i As Integer = labelCount - 1 To 0 Step -1
                labels.RemoveAt(i)
            Next
        End If

    End Sub
#End Region

#Region "Printing, Bitmap Saving, Excel Saving"

    ''' <summary>
    ''' Adds seven Name, Display_Name and Value rows. Each display name comes from row 0 of the
    ''' DataAnalysis_Header label table. A failure part way through is swallowed and leaves only the
    ''' rows added so far.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim reportTable As DataTable = atd.power.Pw_FFT.dsChartXML.Tables("ReportInfo")
            Dim row As DataRow
            Dim localDs As DataSet = Report.getReportLabelDef

            row = reportTable.NewRow
            row("Name") = "Title"
            row("Display_Name") = localDs.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim title As String = ReportTitle.Generate(assemblyLocation, atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' The title value combines the short title with the asset name and the test date, for
            ' example "Short Title (Asset - test date)".
            row("Value") = title & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            reportTable.Rows.Add(row)
            row = reportTable.NewRow
            row("Name") = "TestName"
            row("Display_Name") = localDs.Tables("DataAnalysis_Header").Rows(0)("TestName")
            row("Value") = ReportTitle.Generate(assemblyLocation, atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId), "FullTitle")
            reportTable.Rows.Add(row)
            row = reportTable.NewRow
            row("Name") = "Reporter"
            row("Display_Name") = localDs.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            row("Value") = atd.com.m_AgentName
            reportTable.Rows.Add(row)
            row = reportTable.NewRow
            row("Name") = "CreatedDate"
            row("Display_Name") = localDs.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' The created date is the local time of printing, in MM/dd/yyyy format.
            row("Value") = Format(Now, "MM/dd/yyyy")
            reportTable.Rows.Add(row)
            row = reportTable.NewRow
            row("Name") = "TestDate"
            row("Display_Name") = localDs.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            row("Value") = atd.com.m_GMTDisplayTestDateTime
            reportTable.Rows.Add(row)
            row = reportTable.NewRow
            row("Name") = "AssetName"
            row("Display_Name") = localDs.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            row("Value") = atd.com.m_AssetName
            reportTable.Rows.Add(row)
            row = reportTable.NewRow
            row("Name") = "AssetLocation"
            row("Display_Name") = localDs.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            row("Value") = atd.com.m_AssetLocation
            reportTable.Rows.Add(row)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds the probe setting and the health level to the chart info. Any error is swallowed, so
    ''' the report is still produced without them.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.power.Pw_FFT.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

            ' When the test's health level ID is set (not -1), the health name is added with its
            ' color. Otherwise the condition control's HealthLevelID value is used without a
            ' color.
            If atd.com.m_HealthLevelID <> -1 Then
                _chartingRef.AddChartInfo(atd.power.Pw_FFT.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
            Else
                _chartingRef.AddChartInfo(atd.power.Pw_FFT.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthLevelID, "", True)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Adds one GraphInfo row with an empty Scale, which UpdateGraphInfo fills in right afterwards.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim graphTable As DataTable = atd.power.Pw_FFT.dsChartXML.Tables("GraphInfo")
            Dim row As DataRow
            Dim localDs As DataSet = Report.getReportLabelDef
            row = graphTable.NewRow

            row("ShowGraph") = "True"
            row("Name") = "Power FFT"
            row("Type") = "XYPlot"
            row("Displayed_Data") = ""
            row("Scale_Display_Name") = localDs.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            row("Scale") = ""
            graphTable.Rows.Add(row)


        Catch ex As Exception
        End Try
    End Sub
    Private Sub UpdateGraphInfo()
        Try
            Dim graphTable As DataTable = atd.power.Pw_FFT.dsChartXML.Tables("GraphInfo")
            ' Full zoom prints as an empty scale. Any other choice prints its entry text, such as
            ' "x 4".
            If cboScale.SelectedIndex = 0 Then
                graphTable.Rows(0)("Scale") = ""
            Else
                graphTable.Rows(0)("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' CheckedChanged fires both when the option is checked and when it is unchecked.
    ''' </summary>
    Private Sub optLinear_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLinear.CheckedChanged

        ' The handler returns when the option is being unchecked or the plot is already linear, so
        ' linear data is never converted again.
        If PlotMode = LinearPlot Or optLinear.Checked = False Then Return

        SelectOptLinear()
        ConvertTablesAndLabels()

    End Sub

    ''' <summary>
    ''' After re-plotting in linear mode, this records the mode, refreshes the live cursor column
    ''' and resets the zoom to Full.
    ''' </summary>
    Private Sub SelectOptLinear()
        PowerFFTChartPlotting.ConvertAndPlotLinear(atd, chart, isFormInitialize)
        PlotMode = LinearPlot
        UpdateCursorGrid()
        cboScale.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' This runs on both the check and the uncheck of optDB. SelectOptDB filters out the uncheck,
    ''' but the table refresh still runs then and simply re-reads the values currently plotted.
    ''' </summary>
    Private Sub optDB_Checked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDB.CheckedChanged

        SelectOptDB()
        ConvertTablesAndLabels()
    End Sub

    Private Sub SelectOptDB()
        ' The guard skips the conversion when dB is already shown or optDB is not checked, which
        ' keeps the dB conversion from running twice.
        If PlotMode = dBPlot Or optDB.Checked = False Then Return

        PowerFFTChartPlotting.ConvertAndPlotDB(atd, chart, isFormInitialize)
        PlotMode = dBPlot
        cboScale.SelectedIndex = 0
    End Sub

    '    FUNCTION: ConvertTablesAndLabels()
    '-----------------------------------------------
    '        DESCRIPTION: BECAUSE THE TABLE LABELS RETAIN THE ORIGINAL DATA, IF THE USER
    '        HAS CHANGED THOSE VALUES BY LOG10 OR 20*LOG10, AFTER SELECTING NEW VALUE
    '        THE MARKER OR VERTICLE LINE, BOTH THE CHART AND TABLE DATA NEED TO BE UPDATED
    Private Sub ConvertTablesAndLabels()

        ' Each stored cursor column keeps its data-point index in the Tag of row 0. Rows 2 to 4
        ' are rewritten from the current line values at that index, so the stored cursors follow a
        ' Linear or dB switch. The "#.00" format shows 0.5 as ".50".
        Try

            With GridCursor.ActiveSheet
                For i As Short = 2 To CShort(.ColumnCount - 1)
                    Dim pointNumber As Integer = .Cells(0, i).Tag
                    .Cells(2, i).Text = Format(cLine_1.Y(pointNumber), "#.00")
                    .Cells(3, i).Text = Format(cLine_2.Y(pointNumber), "#.00")
                    .Cells(4, i).Text = Format(cLine_3.Y(pointNumber), "#.00")
                Next
            End With

        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Form Controls"


    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub

    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub


    Private Sub MoveCursor(ByVal Direction As String)
        Try
            ' "up" and "down" do nothing. Left and right move the cursor line one step along X,
            ' and the grid is refreshed in every case. Any exception here is swallowed.
            Select Case Direction.ToLower
                Case "up"
                Case "down"
                Case "left"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.Pw_FFT.chGroup_Prm, "X", -1)
                Case "right"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.Pw_FFT.chGroup_Prm, "X", 1)
            End Select
            UpdateCursorGrid()

        Catch ex As Exception

        End Try
    End Sub


    Private Sub updateLegend()

        Try
        Catch ex As Exception
        End Try

    End Sub
    Private Sub UpdateCursorGrid()
        Try
            With GridCursor.ActiveSheet
                ' The nearest data index is looked up from the cursor line's X, and column 1 then
                ' shows that X and the three line values at that index.
                selectedPoint = ChartDataPoints.FindPoint(atd.power.Pw_FFT.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
                .Cells(1, 1).Text = Format(cLineChart_VLine.X(0), "#.00")
                .Cells(2, 1).Text = Format(cLine_1.Y(CInt(selectedPoint)), "#.00")
                .Cells(3, 1).Text = Format(cLine_2.Y(CInt(selectedPoint)), "#.00")
                .Cells(4, 1).Text = Format(cLine_3.Y(CInt(selectedPoint)), "#.00")
            End With

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub cmdFindPeak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        Dim peak As Double
        Dim chartDataSeries As C1.Win.C1Chart.ChartDataSeriesCollection
        chartDataSeries = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList

        ' Only series 0 is searched, around the cursor X, within the tolerance chosen in cboTol;
        ' index 3 gives a tolerance of 6. The cursor line then moves to the returned peak.
        peak = _chartingRef.GetPeakAtX(chartDataSeries(0), cLineChart_VLine.X(0), cboTol.SelectedIndex + 3)
        _chartingRef.MoveVerticle(cLineChart_VLine, peak)
        UpdateCursorGrid()

    End Sub

#End Region

    ''' <summary>
    ''' The form starts in Show All mode, and both menu items are placed on the form's context menu.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True
            showGraphMenu = New System.Windows.Forms.ContextMenu()
            showGraphMenu.MenuItems.Add(Me.ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(Me.ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overrides Sub MenuShowAll()

        ' The method returns if Show All is already active, so the size is never added twice.
        If ctxtMenuShowAll.Checked Then Exit Sub
        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        ' The form grows by the sizes of the panels being shown, so the chart area keeps its size.
        ' A 200-pixel right panel widens the form by 200 pixels.
        Width += PanelRight.Width
        Height += PanelTop.Height + PanelBottom.Height

    End Sub

    Public Overrides Sub MenuShowGraphOnly()

        ' The method returns if Graph Only is already active, so the panels' sizes are not
        ' subtracted twice.
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub
        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        ' The form shrinks by the sizes of the hidden panels, which reverses MenuShowAll.
        Width -= PanelRight.Width
        Height -= PanelTop.Height + PanelBottom.Height

    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub
    Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub gridSpectrum_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridCursor.MouseEnter
        GridCursor.Select()
    End Sub

    Private Sub gridSpectrum_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridCursor.CellDoubleClick
        Try
            Dim frm As formCursorInterface
            Dim selectedIndex As Int16

            ' Only stored cursor columns, from index 2 on, open the rename dialog.
            If e.Button = Windows.Forms.MouseButtons.Left And e.Column >= 2 Then
                selectedIndex = e.Column
                With GridCursor.ActiveSheet()
                    ' Double-clicking a stored cursor column takes its row 0 text as the current
                    ' name for the rename dialog.
                    CursorName = .Cells(0, selectedIndex).Text
                    frm = New formCursorInterface
                    frm.FormInitialize(Me, CursorName)
                    frm.ShowDialog()
                    ' On OK, the cell takes whatever CursorName holds at that point. From outside
                    ' this class, that value can change only through setCursorName.
                    If frm.DialogResult = DialogResult.OK Then
                        .Cells(0, selectedIndex).Text = CursorName
                    End If
                    frm = Nothing
                End With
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

    End Sub

    ''' <summary>
    ''' Hiding the cursor line also disables every button that adds, moves or peak-searches with it.
    ''' </summary>
    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        Dim check As Boolean = CType(sender.Checked, Boolean)
        Dim status As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        If check Then status = C1.Win.C1Chart.SeriesDisplayEnum.Show
        cLineChart_VLine.Display = status
        cmdAddBoth.Enabled = check
        cmdAddLabels.Enabled = check
        cmdAddTables.Enabled = check
        cmdLeft.Enabled = check
        cmdRight.Enabled = check
        cmdFindPeak.Enabled = check
    End Sub
    Private Sub FormPowerFFT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim leftKey As Keys = MoveCursorLeftKey
        Dim rightKey As Keys = MoveCursortRightKey

        ' Only the configured left and right keys are handled here. Marking them Handled stops
        ' further default processing of those keys.
        If e.KeyCode = rightKey Or e.KeyCode = leftKey Then

            e.Handled = True

            If e.KeyCode = rightKey Then
                MoveCursor("right")
            Else
                If e.KeyCode = leftKey Then
                    MoveCursor("left")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Always reports True once SaveTest has been called with the power data.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData

        SaveTest(New SavePowerData(atd))
        Return True

    End Function

    ''' <summary>
    ''' This starts as Minimized, so the first Resize always differs from it and records the real
    ''' window state.
    ''' </summary>
    Private LastWindowState As System.Windows.Forms.FormWindowState = FormWindowState.Minimized
    ''' <summary>
    ''' These hold the axis grid units from before maximizing, for the restore back to Normal.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double


    Private Sub FormPowerFFT_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Not Me.WindowState = LastWindowState Then
            ' Axis units are saved only on a change from Normal to Maximized.
            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                If Not chart Is Nothing Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor

                End If
            End If
            ' On a change from Maximized back to Normal, the saved units are restored and every
            ' axis is switched back to automatic major, minor and origin. Other changes, such as
            ' from Minimized to Normal, only update LastWindowState.
            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                If Not chart Is Nothing Then
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor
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
            ' The current state is recorded so that the next Resize can detect the transition.
            LastWindowState = Me.WindowState

        End If

    End Sub


End Class
