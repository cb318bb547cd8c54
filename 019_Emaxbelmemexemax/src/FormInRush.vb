' Shows an inrush/start-up test as a chart with a vertical cursor, next to a spectrum grid, a
' duration grid and a nameplate panel, and lets the user mark start and end times, zoom, print and
' save. The caller creates the form, sets the active test data and location, then calls
' FormInitialize. FormInitialize builds the menus, draws the chart through InRushGraphs and caches
' series 0 and 1. It then fills the grids, and only after that sets isFormInitialize, so the zoom
' and scroll handlers start acting. The Start and End buttons, peak search and the spectrum cursor
' cells all read the cursor time from series 1, turn it into a point index with
' ChartDataPoints.FindPoint, and write results into the grids and atd.inrush. Printing clears and
' refills the shared atd.inrush.Spec.dsChartXML dataset before passing it to the report object.
Imports belmemex.util.Spreads
Imports belmemex.util
Imports belmemex.util.General
Imports ZenroLin

Public Class FormInRush
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Set only at the end of a successful FormInitialize. Until then, cboScale and ScrollHChart
    ''' changes are ignored, including the ones made while the combos are being filled.
    ''' </summary>
    Public isFormInitialize As Boolean
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Dim _refs As ReferenceObjects
    Dim _inrushGraphs As InRushGraphs
    Dim _pdo As Object
    Dim _chartingRef As Object
    ''' <summary>
    ''' Report object set through setReportRef. print, AddReportInfo and AddGraphInfo call it
    ''' late-bound, so it must be set before printing.
    ''' </summary>
    Dim _report As Object
    Dim _inrushCalcs As calculations.InRush
    Dim child As Object
    Dim _cursorName As String

    ''' <summary>
    ''' Data index under the vertical cursor. FindPoint recomputes it from the cursor's X before
    ''' each use, so it is never read stale.
    ''' </summary>
    Dim _selectedPoint As Long
    ''' <summary>
    ''' _cLineChartVLine is series 1 of the primary chart group, the cursor line, and its X(0) is
    ''' the cursor time. _cLineChartI1 is series 0, whose Y values give the amplitude at the cursor.
    ''' Both are fetched again after every chart rebuild.
    ''' </summary>
    Dim _cLineChartVLine As C1.Win.C1Chart.ChartDataSeries
    Dim _cLineChartI1 As C1.Win.C1Chart.ChartDataSeries

    Dim _showPatternsMenu As ToolStripMenuItem
    Dim _showMarkersMenu As ToolStripMenuItem
    Dim _rawDataButton As ToolStripMenuItem

    Dim _menuBar As New MenuStrip

    'Form Controls Menu
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem

    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem

    Public WithEvents ctxtMenuShowAll As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' Starts as Minimized, so the first Resize only records the real state. Axis units are saved
    ''' and restored only on Normal-to-Maximized and Maximized-to-Normal changes.
    ''' </summary>
    Dim LastWindowState As FormWindowState = FormWindowState.Minimized
    ''' <summary>
    ''' Major and minor units of the X, Y and Y2 axes, saved when the window is maximized and
    ''' written back when it returns to Normal.
    ''' </summary>
    Dim prevXMajor As Double
    Dim prevXMinor As Double
    Dim prevYMajor As Double
    Dim prevYMinor As Double
    Dim prevY2Major As Double
    Dim prevY2Minor As Double

    ''' <summary>
    ''' InitializeComponent must run before the mouse handlers are attached, because chart is one of
    ''' the designer's controls. The _chartingRef taken here from refs is replaced in FormInitialize
    ''' by the UI's Charting component.
    ''' </summary>
    Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs


        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _inrushGraphs = New InRushGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
        'Add any initialization after the InitializeComponent() call.
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
    End Sub

    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property

    Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            _report = Value
        End Set
    End Property

    Public WriteOnly Property setCursorName() As String
        Set(ByVal value As String)
            _cursorName = value
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' The selected form is this one, by its hash code (the colour change marks the active form).
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = belmemex.emax.name
    End Sub

    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus on _menuBar. It reads atd and
    ''' atd.inrush.Spec, so the active test data must be set before FormInitialize calls this.
    ''' </summary>
    Private Sub initMenu()
        Dim FileMenu As ToolStripMenuItem = _menuBar.Items.Add("&" & MultiLang.Translate("File"))

        'Save Chart Data
        Dim saveChartDataMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)

        '**Save Test Data function here
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)

        '**Save Changed Data function here
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)

        'Save Bitmap
        Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))

        'Print Preview
        Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))

        'Print
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))

        'close
        Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)

        'close all
        Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)

        With FileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveChartDataMenu)
            .Add(saveBitmapMenu)
            .Add(New ToolStripSeparator)
            .Add(printPreviewMenu)
            .Add(printMenu)
            .Add(New ToolStripSeparator)
            .Add(closeMenu)
            .Add(closeAllMenu)
        End With

        ' Runs only after SaveTestDataMenu and SaveChangedDataMenu exist and sit in the File menu;
        ' both are public fields reachable through the form passed in.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)

        'Add Edit menu
        Dim EditMenu As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Edit"))

        'Add Compose Message to edit Menu
        Dim composeMessageMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)
        With EditMenu.DropDownItems
            .Add(composeMessageMenu)
        End With

        'Add "View" menu
        ViewMenu = _menuBar.Items.Add(MultiLang.Translate("View"))

        'Add Control Buttons
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.inrush.Spec.FormID(atd.com.m_TestTypeId))

        'Add Options Menu
        Dim OptionsMenu As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Options"))

        'Correct Displayed Data
        Dim correctDisplayedDataMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))
        With OptionsMenu.DropDownItems
            .Add(correctDisplayedDataMenu)
            .Add(New ToolStripSeparator)
        End With

        'Add Base Line Section
        BaselineMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
        ' BaselineMenu is assigned first because CreateSetBaseLineMenu receives the form, not the
        ' menu item.
        CreateSetBaseLineMenu(Me, atd)


        'Add Graph Line Style Menu
        Dim GraphLineStyleMenu As ToolStripMenuItem = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
        _showPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
        _showMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))
        With GraphLineStyleMenu.DropDownItems
            .Add(_showPatternsMenu)
            .Add(_showMarkersMenu)
        End With

        'Add Windows Menu
        _menuBar.Items.Add(WindowsMenu)
        ' The Windows menu is added to the bar before this call, and the same FormID used for the
        ' View buttons is passed.
        AddWindowItemToAll(Me, atd, atd.inrush.Spec.FormID(atd.com.m_TestTypeId))

        'Hide View and windows menus if no items added
        If ViewMenu.DropDownItems.Count = 0 Then
            ' An empty View menu means the form definition supplied no view buttons. The Windows
            ' menu is then hidden along with it.
            Me.ViewMenu.Visible = False
            Me.WindowsMenu.Visible = False
        End If

        'Create menubar
        Me.Controls.Add(_menuBar)
        Me.MainMenuStrip = _menuBar

        Me.MainMenuStrip = New MenuStrip

    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub

    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' CloseAll is set before Close so that Form_Closed also releases the child forms.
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
    ''' Writes the primary group's series into a new, unshown FpSpread and saves that as an Excel
    ''' file. The suggested name is data_ followed by fourteen digits of year, month, day, hour,
    ''' minute and second, then .xls. Cancel writes nothing; a False return from SaveExcel shows a
    ''' message; any exception is shown and then rethrown.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim Spread As New FarPoint.Win.Spread.FpSpread
            Dim SFD As New SaveFileDialog
            SFD.DefaultExt = "xml"
            SFD.CheckFileExists = False
            SFD.InitialDirectory = UI.GetFileSaveLocation
            SFD.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            SFD.Title = MultiLang.Translate("Save Data")
            SFD.FileName = "data_" & Format((Now), "yyyyMMddHHmmss") & ".xls"
            Dim response As DialogResult
            response = SFD.ShowDialog()
            If response = DialogResult.OK Then
                ' The chosen folder is remembered before the export, so it is kept even if the
                ' save then fails.
                UI.UpdateDefaultSaveLocation(SFD.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, Spread, chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList, 0, 1, Nothing, -1, 0)


                If Not Spread.SaveExcel(SFD.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The chart header carries the file title only while the image is saved. It is shown before
    ''' the save dialog and hidden afterwards, on success and in the Catch alike.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim strBitmapFilename As String = Me.Text
            ' A title with exactly one '|' uses the trimmed text after it, with illegal path
            ' characters removed, so 'A | B' gives 'B'. A title with no '|' or with two or more is
            ' used whole and unchanged.
            Dim arrBitmap As String() = strBitmapFilename.Split("|"c)
            If arrBitmap.Length = 2 Then
                strBitmapFilename = arrBitmap(1).Trim
                strBitmapFilename = General.RemoveIllegalFilePaths(strBitmapFilename)
            End If
            Me.chart.Header.Text = strBitmapFilename
            Me.chart.Header.Visible = True

            _chartingRef.saveChartToFileDialog(chart, strBitmapFilename)
            Me.chart.Header.Visible = False
        Catch ex As Exception
            Me.chart.Header.Visible = False
            Debug.DisplayError(ex, "")
        End Try


    End Sub

    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' dsChartXML is cleared first and then refilled in this order. UpdateGraphInfo writes into row
    ''' 0 of GraphInfo, which AddGraphInfo has just added, so the two calls cannot swap. What
    ''' PrintingPreparation returns for the chart and the three grids goes to the report together
    ''' with the dataset.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        atd.inrush.Spec.dsChartXML.Clear()
        'Add the chart information for printing
        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()
        UpdateGraphInfo()

        Dim printChart As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(chart)
        Dim printNamePlate As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Dim printSpectrum As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridSpectrum, True, False)
        Dim printDuration As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridDuration, False, False)
        _report.showInRushStartUpReport(printChart, printNamePlate, printSpectrum, printDuration, atd.inrush.Spec.dsChartXML, IsPreview)
    End Sub

    ''' <summary>
    ''' Fills a compose-message request with the test's site, section, test type and asset details,
    ''' then hands it to the Messaging component by method name. Failures are shown, not rethrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim msgObj As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Dim msgComponentRef As Object
        Try
            msgComponentRef = UI.getComponentRef("Messaging")
            msgObj.AssetOrgSite = atd.com.m_AssetOrgSite
            msgObj.MsgTypeId = CStr(MsgTypeEnum.note)
            msgObj.BelmemexAssetSectionId = CStr(atd.com.m_BelmemexAssetSectionId)
            msgObj.TestTypeID = CStr(atd.com.m_TestTypeId)
            msgObj.AssetName = atd.com.m_AssetName
            msgObj.AssetUUID = atd.com.m_AssetUUID
            msgComponentRef.methodInterface("composeDiagnosticMsg", msgObj)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Tech type 9 of the active test history only gets a message. Every other type opens the
        ' corrections dialog modally, with this form as both its ISaveTestData and its parent.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else


            Dim f As New FormCorrectionsDialog(_refs, CType(Me, ISaveTestData))
            f.SetActiveTestData = atd
            f.SetParentForm = Me
            f.setUiRef(UI)
            f.SetAssemblyLocation = assemblyLocation
            f.FormInitialize()

            f.StartPosition = FormStartPosition.CenterParent
            f.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the inrush display through DisplayUpdater, then marks the test data as unsaved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()

        DisplayUpdater.UpdateInRush(atd, assemblyLocation)
        FormControlSharedMethods.setDataSaved(atd, False)

    End Sub

    ''' <summary>
    ''' Flips the item's check mark. The callers then read the new state and pass it to the charting
    ''' component.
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

    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(_showPatternsMenu)

        ' The state read here is the one just flipped. A new ToolStripMenuItem starts unchecked,
        ' so the first click turns patterns on for the primary group; markers behave the same way.
        _chartingRef.SetPatternUse(chart, atd.inrush.Spec.chGroup_Prm, 0, 3, _showPatternsMenu.Checked)
        chart.Refresh()

    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(_showMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.inrush.Spec.chGroup_Prm, 0, 3, _showMarkersMenu.Checked)
        chart.Refresh()

    End Sub


#Region "   ISaveTestData   "

    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            ActiveTestData = atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property

    ''' <summary>
    ''' Always True, whatever the form's current state.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region
   

    ''' <summary>
    ''' sender.text is read late-bound, so the sender must expose a Text member; that text goes with
    ''' atd to SendFormToFront.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    ''' <summary>
    ''' Children are released only when Close All started the close; a plain Close leaves them.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If atd.com.CloseAll Then

            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        Me.Show()

    End Sub


    ''' <summary>
    ''' Returns False only when InRushGraphs.InRush fails to build the chart. The menus exist by
    ''' then, but the series, grids and isFormInitialize set later stay unset. Any exception is
    ''' shown and rethrown.
    ''' </summary>
    Public Function FormInitialize() As Boolean

        Try

            'Initialize Graph Grid
            Spreads.defaultGridSetup(Me.gridSpectrum, FarPoint.Win.Spread.OperationMode.ReadOnly)

            'Add windows and view menus
            initMenu()

            'add context menu to trend
            AddContextMenus()

            ' The charting reference is replaced by the UI's component before any chart call below
            ' uses it.
            _chartingRef = UI.getComponentRef("Charting")
            _inrushCalcs = New calculations.InRush(_refs, atd)
            ' The selected channel starts as the channel the test recorded.
            atd.inrush.SelectedChannel = atd.inrush.Channel

            'Create Graphs
            If _inrushGraphs.InRush(chart, ChartLegend, atd) = False Then
                Return False
            End If

            'Get Increment Chart Data Line
            _cLineChartI1 = chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList(0)
            ' Series 1 is the cursor line, as in DisplayChanged.
            _cLineChartVLine = chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList(1)

            'Setup Scale and Scroll
            cboScale.Items.Add(MultiLang.Translate("Full"))
            Dim i As Integer
            ' Index 0 is Full, and indexes 1 to 4 are x 2, x 4, x 8 and x 16 (2 to the power i).
            ' ChartZoom and SetSlider receive the selected index, not the text.
            For i = 1 To 4
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))

            Next i
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.inrush.Spec.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)


            'populate Tolerance Combobox
            For i = 3 To 21
                ' Nineteen values, 3 to 21, so the item at index i is i + 3.
                cboTolerance.Items.Add(i)

            Next i
            cboTolerance.SelectedIndex = 3

            'Fill NamePlate Data
            InitializeNamePlateData()

            'Initialize Grid Data
            InitializeGridSpectrum()

            'Set ValProbeSetting
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CType(atd.inrush.ProbeSetting, Short), Nothing)


            ' Shows the cursor line and, through chkVerticle_CheckStateChanged, enables the cursor
            ' buttons whenever this changes the state. This runs before the start-up estimate and
            ' duration grid below, which use the cursor series.
            chkVerticle.Checked = True

            'Calc Start Up
            If atd.inrush.StartTime < 0 Or atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.Remote Then EstimateStartUp()

            'Init Grid Duration
            If atd.inrush.StartTime <> -1 Then InitGridDuration()

            'set time on Header
            _selectedPoint = ChartDataPoints.FindPoint(atd.inrush.m_xPointData, _cLineChartVLine.X(0), atd.com.m_Mode)

            SetReportTitle(assemblyLocation, atd.inrush.Spec, atd)

            ' A fresh dataset replaces any earlier one. print later clears and refills it and
            ' reads its ReportInfo and GraphInfo tables.
            atd.inrush.Spec.dsChartXML = New DataSet("InRushStartUp")
            _chartingRef.CreateChartDataSet(atd.inrush.Spec.dsChartXML)

            isFormInitialize = True

            MultiLang.TranslateSpreadSheet(gridDuration)
            MultiLang.TranslateSpreadSheet(gridNamePlate)
            MultiLang.TranslateSpreadSheet(gridSpectrum)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")

            ' The form ID is the same test-type key used for the View buttons and the Windows
            ' menu.
            FormId = atd.inrush.Spec.FormID(atd.com.m_TestTypeId)
            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)

            Return True

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' The nameplate grid is the first control of the created panel. gridNamePlate keeps that grid
    ''' so print can prepare it.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Try
            Dim pnl As Panel = CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, Nothing)
            gridNamePlate = pnl.Controls(0)
            PanelNP.Controls.Add(pnl)
            pnl.Dock = DockStyle.Fill
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the spectrum, redraws the chart and refreshes the grids, in the same order as
    ''' FormInitialize but without rebuilding menus. Either failed step returns before the grids are
    ''' touched. Exceptions are shown, not rethrown.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            If _inrushCalcs.CalcSpectrum(False, 1, False, Nothing, False) = False Then Return
            If _inrushGraphs.InRush(chart, ChartLegend, atd) = False Then Return

            'Get Increment Chart Data Line
            _cLineChartI1 = chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList(0)

            'Get Vline Chart Data Line.
            _cLineChartVLine = chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList(1)

            ' Back to Full. isFormInitialize is already True here, so a change of index runs the
            ' zoom handler.
            cboScale.SelectedIndex = 0

            'Initialize Grid Data
            InitializeGridSpectrum()

            'Calc Start Up
            If atd.inrush.StartTime < 0 Or atd.com.m_Mode = ZenroLin.belmemex.emax.Mode.Remote Then EstimateStartUp()

            'Init Grid Duration
            If atd.inrush.StartTime <> -1 Then InitGridDuration()

            'Set ValProbeSetting
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CType(atd.inrush.ProbeSetting, Short), Nothing)

            ' EditChartInfo, not AddChartInfo, updates the probe entry in the existing dataset
            ' rather than adding another.
            _chartingRef.EditChartInfo(atd.inrush.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try

    End Sub

    ''' <summary>
    ''' Column 1 holds the test's peak time and amplitude from atd, and column 2 holds the values at
    ''' the cursor; rows 1 and 2 are time and amplitude. With #.00, 12.5 shows as 12.50 and 0.456 as
    ''' .46, with no leading zero.
    ''' </summary>
    Private Sub InitializeGridSpectrum()

        Dim sheet As FarPoint.Win.Spread.SheetView
        sheet = gridSpectrum.ActiveSheet
        sheet.Cells(1, 1).Text = Format(atd.inrush.m_PeakTime, "#.00")
        sheet.Cells(2, 1).Text = Format(atd.inrush.m_PeakAmp, "#.00")
        UpdateGridSpectrumCursor()

    End Sub

    ''' <summary>
    ''' After zooming, the view is centred on the cursor. The cursor's X gives a point index, and
    ''' series 0's X at that index is the time the axis is centred on.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        If isFormInitialize = True Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.inrush.Spec.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)

            'change to view the new graph
            atd.inrush.Spec.ScaleIndex = sender.SelectedIndex
            'Find the current Index for tbTime as it is displayed
            Dim chGroup As Byte = atd.inrush.Spec.chGroup_Prm
            Dim i As Single = ChartDataPoints.FindPoint(atd.inrush.m_xPointData, _cLineChartVLine.X(0), atd.com.m_Mode)
            Dim time As Single = chart.ChartGroups(chGroup).ChartData.SeriesList(0).X(i)
            _chartingRef.CenterAxisOnPoint(chart, time, chGroup, 0) 'Center on I1
        End If
    End Sub


    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged

        If isFormInitialize = True Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.inrush.Spec.chGroup_Prm), ScrollHChart)
        End If

    End Sub


    Private Sub cmdLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveRMSCursor(inrush.MoveDirection.Left)
    End Sub

    Private Sub cmdRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveRMSCursor(inrush.MoveDirection.Right)
    End Sub

    ''' <summary>
    ''' Recomputes _selectedPoint from the cursor's X and uses it to index series 0's Y. The
    ''' amplitude shown is therefore that of the data point FindPoint picks for the cursor time, not
    ''' an interpolated value.
    ''' </summary>
    Private Sub UpdateGridSpectrumCursor()

        Dim sheet As FarPoint.Win.Spread.SheetView


        _selectedPoint = ChartDataPoints.FindPoint(atd.inrush.m_xPointData, _cLineChartVLine.X(0), atd.com.m_Mode)

        sheet = gridSpectrum.ActiveSheet
        sheet.Cells(1, 2).Text = Format((_cLineChartVLine.X(0)), "#.00") 'Time
        sheet.Cells(2, 2).Text = Format((_cLineChartI1.Y(_selectedPoint)), "#.00") 'Amp

    End Sub

    ''' <summary>
    ''' Moves the cursor to the peak that the charting component finds on series 0 near the cursor,
    ''' then refreshes the cursor cells.
    ''' </summary>
    Private Sub cmdFindPeak_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        Dim LineData1 = chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList
        ' The tolerance list holds 3 to 21 at indexes 0 to 18, and SelectedIndex + 3, the value
        ' shown, is passed as the peak-search width. So the default index 3 passes 6.
        Dim time As Double = _chartingRef.GetPeakAtX(LineData1(0), _cLineChartVLine.X(0), cboTolerance.SelectedIndex + 3)
        _chartingRef.MoveVerticle(_cLineChartVLine, time)
        UpdateGridSpectrumCursor()

    End Sub

    ''' <summary>
    ''' The Add and Clear buttons differ only in the table and label flags they pass: tables only,
    ''' labels only, or both.
    ''' </summary>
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
    ''' Tables are the spectrum grid columns from index 3 up; the first three columns, headers, peak
    ''' and cursor, are always kept. With 5 columns, col is 2 and columns 3 and 4 are removed. With
    ''' 3 columns, col is 0 and nothing is removed.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
        Dim col As Integer
        Dim ColCount As Short
        Dim i As Integer

        If ClearTable Then
            '********Clear Spectrum Grid
            With gridSpectrum.ActiveSheet.Columns
                ColCount = .Count
                col = ColCount - 3
                If col Then
                    .Remove(3, col)
                End If
            End With
        End If
        If ClearLabel Then
            '*******Clear charts
            With chart.ChartLabels.LabelsCollection
                ColCount = .Count
                ' Labels are removed from the last index down, so each RemoveAt index is still
                ' valid after the earlier removals.
                For i = ColCount - 1 To 0 Step -1
                    .RemoveAt(i)
                Next i
            End With
        End If
    End Sub
    ''' <summary>
    ''' Adds seven Name, Display_Name and Value rows to ReportInfo. The display names come from the
    ''' first row of the report's DataAnalysis_Header table. An error is shown and leaves in place
    ''' any rows already added.
    ''' </summary>
    Private Sub AddReportInfo()
        Try


            With atd.inrush.Spec.dsChartXML.Tables("ReportInfo")
                Dim rowXML As DataRow
                Dim dsLabels As DataSet = _report.getReportLabelDef()

                'Report Title
                rowXML = .NewRow
                rowXML("Name") = "Title"
                rowXML("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("Title")
                Dim strTitle As String = ReportTitle.Generate(assemblyLocation, atd.inrush.Spec.FormID(atd.com.m_TestTypeId), "ShortTitle")
                ' The value is the short title followed by the asset name and test date in
                ' brackets, as in ShortTitle (AssetName - TestDate).
                rowXML("Value") = strTitle + " (" + atd.com.m_AssetName + " - " + atd.com.m_GMTDisplayTestDateTime + ")"
                .Rows.Add(rowXML)

                'Full Title
                rowXML = .NewRow
                rowXML("Name") = "TestName"
                rowXML("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("TestName")
                rowXML("Value") = ReportTitle.Generate(assemblyLocation, atd.inrush.Spec.FormID(atd.com.m_TestTypeId), "FullTitle")
                .Rows.Add(rowXML)

                'Reporter Name
                rowXML = .NewRow
                rowXML("Name") = "Reporter"
                rowXML("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("Reporter")
                rowXML("Value") = atd.com.m_AgentName
                .Rows.Add(rowXML)

                'created Date
                rowXML = .NewRow
                rowXML("Name") = "CreatedDate"
                rowXML("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
                ' The created date is today's date in MM/dd/yyyy. The test date below uses the
                ' stored display string instead.
                rowXML("Value") = Format(Now.Date, "MM/dd/yyyy")
                .Rows.Add(rowXML)

                'Test Date
                rowXML = .NewRow
                rowXML("Name") = "TestDate"
                rowXML("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("TestDate")
                rowXML("Value") = atd.com.m_GMTDisplayTestDateTime
                .Rows.Add(rowXML)

                'Asset Name
                rowXML = .NewRow
                rowXML("Name") = "AssetName"
                rowXML("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("AssetName")
                rowXML("Value") = atd.com.m_AssetName
                .Rows.Add(rowXML)

                'Asset Location
                rowXML = .NewRow
                rowXML("Name") = "AssetLocation"
                rowXML("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
                rowXML("Value") = atd.com.m_AssetLocation
                .Rows.Add(rowXML)

            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Adds the probe setting, then exactly one Health Level entry. When a health level is set, its
    ''' name and colour are passed with False; when the level is -1, the control's HealthLevelID is
    ''' passed with True.
    ''' </summary>
    Private Sub AddChartInfo()
        Try


            'Add Probe Setting
            _chartingRef.AddChartInfo(atd.inrush.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

            If atd.com.m_HealthLevelID <> -1 Then
                With ConditionCodeControl1
                    _chartingRef.AddChartInfo(atd.inrush.Spec.dsChartXML, MultiLang.Translate("Health Level"), .HealthName, "", False, atd.com.m_HealthColor)
                End With
            Else
                With ConditionCodeControl1
                    _chartingRef.AddChartInfo(atd.inrush.Spec.dsChartXML, MultiLang.Translate("Health Level"), .HealthLevelID, "", True)
                End With
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try


    End Sub

    ''' <summary>
    ''' Adds the single GraphInfo row that UpdateGraphInfo later edits as row 0. Scale starts empty.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            With atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
                Dim rowXML As DataRow
                Dim dsLabels As DataSet = _report.getReportLabelDef()

                'Cursor Name
                rowXML = .NewRow
                rowXML("ShowGraph") = "True"
                rowXML("Name") = "InRush/Startup"
                rowXML("Type") = "XYPlot"
                rowXML("Displayed_Data") = ""
                rowXML("Scale_Display_Name") = dsLabels.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
                rowXML("Scale") = ""
                .Rows.Add(rowXML)

            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try


    End Sub

    Private Sub UpdateGraphInfo()
        Try
            With atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
                ' Full zoom is stored as an empty scale. Any other index stores the item's text,
                ' such as x 4.
                If cboScale.SelectedIndex = 0 Then
                    .Rows(0)("Scale") = ""
                Else
                    .Rows(0)("Scale") = cboScale.SelectedItem
                End If

            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' The two items are fields created with the form, so their WithEvents Click handlers are
    ''' already attached. Show All starts checked to match the panels being visible.
    ''' </summary>
    Sub AddContextMenus()
        Try


            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True
            Me.showGraphMenu = New System.Windows.Forms.ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' The check guard stops a second click from growing the form again. The size grows by the
    ''' panels just shown: a 200-wide right panel and top and bottom panels of 100 and 150 add 200
    ''' to the width and 250 to the height.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then Return
        Me.PanelTop.Visible = True
        Me.PanelBottom.Visible = True
        Me.PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width += Me.PanelRight.Width
        Me.Height += Me.PanelTop.Height + Me.PanelBottom.Height
    End Sub

    ''' <summary>
    ''' Mirror of MenuShowAll. It shrinks by the same panel sizes, so the two calls cancel out.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Return
        Me.PanelTop.Visible = False
        Me.PanelBottom.Visible = False
        Me.PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width -= Me.PanelRight.Width
        Me.Height -= Me.PanelTop.Height + Me.PanelBottom.Height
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

    ''' <summary>
    ''' Hiding the cursor line disables every button that acts at the cursor, including Start, End
    ''' and peak search, and showing it enables them again.
    ''' </summary>
    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        Dim IsChecked As Boolean = sender.Checked
        Dim displayValue As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
        If IsChecked Then
            displayValue = C1.Win.C1Chart.SeriesDisplayEnum.Normal
        End If

        _cLineChartVLine.Display = displayValue
        cmdAddBoth.Enabled = IsChecked
        cmdAddLabels.Enabled = IsChecked
        cmdAddTables.Enabled = IsChecked
        cmdLeft.Enabled = IsChecked
        cmdRight.Enabled = IsChecked
        cmdFindPeak.Enabled = IsChecked
        cmdStart.Enabled = IsChecked
        cmdEnd.Enabled = IsChecked

    End Sub

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        SetStartUpDuration(True)

    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        SetStartUpDuration(False)
    End Sub

    ''' <summary>
    ''' gridDuration rows are 0 start time, 1 start amplitude, 2 end time and 3 duration. Start sets
    ''' atd's start time and amplitude from the cursor, and moves the end up to the start when the
    ''' end is empty or earlier. End writes the cursor time into row 2 only. The duration is then
    ''' recomputed, saved through SaveInRushData and marked unsaved; any error is shown in a message
    ''' box.
    ''' </summary>
    Private Sub SetStartUpDuration(ByVal isStart As Boolean)


        Try
            _selectedPoint = ChartDataPoints.FindPoint(atd.inrush.m_xPointData, _cLineChartVLine.X(0), atd.com.m_Mode)

            With gridDuration.ActiveSheet
                If isStart Then
                    'Switched order so that the key framework will capture the start time update before the AMP update
                    atd.inrush.StartTime = _cLineChartVLine.X(0)
                    .Cells(0, 1).Text = Format(atd.inrush.StartTime, "#.00")
                    atd.inrush.StartAmp = _cLineChartI1.Y(_selectedPoint)
                    .Cells(1, 1).Text = Format(atd.inrush.StartAmp, "#.00")
                    If .Cells(2, 1).Text = "" Then
                        .Cells(2, 1).Text = .Cells(0, 1).Text
                    Else
                        Dim runTime As Double = MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text)
                        Dim startTime As Double = MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text)
                        If runTime < startTime Then
                            .Cells(2, 1).Text = .Cells(0, 1).Text
                        End If
                    End If
                Else
                    .Cells(2, 1).Text = Format(_cLineChartVLine.X(0), "#.00")
                    ' Only the start text is moved back, while atd.inrush.StartTime keeps its
                    ' value. With start text 1.23 and the cursor at 0.80, the start cell also
                    ' becomes 0.80 and the duration becomes 0.
                    If MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text) < MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text) Then
                        .Cells(0, 1).Text = .Cells(2, 1).Text
                    End If
                End If
                ' The two-decimal text is read rather than the raw times, using the current
                ' culture's decimal separator. For example, a start of 1.234 shown as "1.23" and an end
                ' shown as "2.50" give 1.27.
                atd.inrush.Duration = MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text) - MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text)
                ' 0.## drops trailing zeros, so 1.50 shows as 1.5, 2 shows as 2 and 1.27 stays
                ' 1.27.
                .Cells(3, 1).Text = Format(atd.inrush.Duration, "0.##")

            End With


            Dim si As New SaveInRushData(atd)
            si.Update_InRush_StartUp_Duration()
            FormControlSharedMethods.setDataSaved(atd, False)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred: ") & ex.Message, _
                            MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Saves and marks unsaved only when calcEstimateStartUp, working on series 0, returns True.
    ''' </summary>
    Private Sub EstimateStartUp()

        If _inrushCalcs.calcEstimateStartUp(_cLineChartI1) Then
            'Update db
            Dim si As New SaveInRushData(atd)
            si.Update_InRush_StartUp_Duration()
            FormControlSharedMethods.setDataSaved(atd, False)
        End If

    End Sub

    ''' <summary>
    ''' The end time shown is start plus duration, so a start of 1.2 and a duration of 0.5 give
    ''' 1.70; #.00 writes values below 1 without a leading zero, such as .50. The cursor is then
    ''' placed at the start time and the cursor cells refreshed.
    ''' </summary>
    Private Sub InitGridDuration()

        Try
            With gridDuration.ActiveSheet
                .Cells(0, 1).Text = Format(atd.inrush.StartTime, "#.00")
                .Cells(1, 1).Text = Format(atd.inrush.StartAmp, "#.00")
                .Cells(2, 1).Text = Format(atd.inrush.StartTime + atd.inrush.Duration, "#.00")
                .Cells(3, 1).Text = Format(atd.inrush.Duration, "0.##")
                _chartingRef.MoveVerticle(_cLineChartVLine, atd.inrush.StartTime)
                UpdateGridSpectrumCursor()

            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try

    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub gridSpectrum_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridSpectrum.MouseEnter
        gridSpectrum.Select()
    End Sub

    ''' <summary>
    ''' Only left double-clicks on added table columns, index 3 and up, are handled; row 0 holds the
    ''' column's cursor name. The dialog receives this form and the current name. On OK, _cursorName
    ''' is written back to the cell; apart from this handler, only setCursorName assigns that field.
    ''' </summary>
    Private Sub gridSpectrum_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellDoubleClick

        Try

            If e.Button = Windows.Forms.MouseButtons.Left And e.Column > 2 Then
                Dim col As Short = e.Column
                With gridSpectrum.ActiveSheet
                    _cursorName = .Cells(0, col).Text
                    Dim f As New formCursorInterface
                    f.FormInitialize(Me, _cursorName)
                    f.ShowDialog()
                    If f.DialogResult = Windows.Forms.DialogResult.OK Then
                        .Cells(0, col).Text = _cursorName
                    End If
                    f = Nothing

                End With
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Sub


    ''' <summary>
    ''' The keys come from MoveCursorLeftKey and MoveCursortRightKey. A matching key is marked
    ''' handled before the cursor moves.
    ''' </summary>
    Private Sub FormInRush_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim moveLeftKey As Keys = MoveCursorLeftKey
        Dim moveRightKey As Keys = MoveCursortRightKey
        If e.KeyCode = moveRightKey Or e.KeyCode = moveLeftKey Then
            e.Handled = True
            If e.KeyCode = moveRightKey Then
                MoveRMSCursor(inrush.MoveDirection.Right)
            ElseIf e.KeyCode = moveLeftKey Then
                MoveRMSCursor(inrush.MoveDirection.Left)
            End If
        End If
    End Sub
    Private Sub btnCurrent1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(1)
    End Sub
    Private Sub btnVoltage1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(4)
    End Sub

    Private Sub btnCurrent2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(2)
    End Sub

    Private Sub btnVoltage2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(5)
    End Sub

    Private Sub btnCurrent3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(3)
    End Sub

    Private Sub btnVoltage3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(6)
    End Sub

    ''' <summary>
    ''' Hides series 0 of the secondary group, then toggles primary series channelNumber - 1 between
    ''' Normal and Hidden. For example, the Voltage1 button passes 4 and flips series 3. An
    ''' exception leaves the display as it stood when it was raised.
    ''' </summary>
    Private Sub ToggleChannelDisplay(ByVal channelNumber As Integer)
        Try
            Dim prmCount As Integer = chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList.Count
            Dim secCount As Integer = chart.ChartGroups(atd.inrush.Spec.chGroup_Sec).ChartData.SeriesList.Count
            chart.ChartGroups(atd.inrush.Spec.chGroup_Sec).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
            With chart.ChartGroups(atd.inrush.Spec.chGroup_Prm).ChartData.SeriesList(channelNumber - 1)
                If .Display = C1.Win.C1Chart.SeriesDisplayEnum.Normal Then
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
                Else
                    .Display = C1.Win.C1Chart.SeriesDisplayEnum.Normal
                End If
            End With
        Catch ex As Exception

        End Try


    End Sub

#Region "   Save Test Data  "


#Region "   ISaveTestData   "

    ''' <summary>
    ''' Saves through SaveInRushData for the current atd and returns True whatever SaveTest does.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        Dim isave As New SaveInRushData(atd)
        SaveTest(isave)
        Return True
    End Function


#End Region

#End Region

    Private Sub FormInRush_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Only changes of window state count; resizing within one state does nothing here.
        If Me.WindowState <> LastWindowState Then
            If Me.WindowState = FormWindowState.Maximized AndAlso
                LastWindowState = FormWindowState.Normal Then
                If chart IsNot Nothing Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If
            End If
            If Me.WindowState = FormWindowState.Normal AndAlso
                LastWindowState = FormWindowState.Maximized Then
                If chart IsNot Nothing Then
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor
                    ' After the saved units are written back, all three axes return to automatic
                    ' major, minor and origin, and the form is repainted.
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

            LastWindowState = Me.WindowState
        End If

    End Sub
End Class
