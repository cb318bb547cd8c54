' Shows a current spectrum for the active test data as a chart with a legend, a spectrum grid, a
' test data grid and a nameplate panel. The constructor only wires the chart mouse events;
' FormInitialize builds the menus, draws the chart through DCGraphs, caches the five primary-group
' series and the legend I1 series, fills the grids and builds the chart dataset used by printing.
' Every later redraw, from a window function change or DisplayChanged, calls CurrentSpectrum again
' and re-caches the series before anything reads them. The vertical cursor line drives the cursor
' column of the spectrum grid, peak finding and speed selection, and isFormInitialize keeps the
' zoom and scroll handlers idle until setup ends.
Imports Emax.belmemex.emax.calculations
Imports ZenroLin.belmemex.emax
Imports C1.Win.C1Chart
Imports Emax.util.Intervals
Imports belmemex.util
Imports ZenroLin
Imports util.dataReduction

''' <summary>
''' Implements ISaveTestData through SaveTestData, which saves with a new SaveRotorEvaluationData
''' built on the current atd.
''' </summary>
Public Class FormDCCurrentSpectrum
	Implements ISaveTestData
	''' <summary>
	''' Set True only at the end of FormInitialize; the scale and scroll handlers check it, so
	''' setting cboScale during setup neither zooms nor writes ScaleIndex. It is also passed to
	''' DisplayUpdater.UpdateRotEval.
	''' </summary>
	Public isFormInitialize As Boolean
	''' <summary>
	''' Kept from the constructor and handed on to DCGraphs, every RotEval, FormCorrectionsDialog
	''' and the condition code control.
	''' </summary>
	Private _refs As ReferenceObjects
	Private _dcGraphs As DCGraphs
	Private _pdo As Object
	''' <summary>
	''' Late bound, so its members are resolved at run time. The constructor takes it from _refs and
	''' FormInitialize replaces it with UI.getComponentRef("Charting").
	''' </summary>
	Private _chartingRef As Object
	''' <summary>
	''' Late bound; supplies label definitions through getReportLabelDef and shows the printed
	''' report through showCurrentSpectrumReport.
	''' </summary>
	Private Report As Object
	Private TestSelection As Object

	Private vType As New ZenroLin.belmemex.emax.ActiveTestData
	''' <summary>
	''' Created in FormInitialize and used by WindowsFunctionChanged, so window function changes
	''' depend on FormInitialize having run.
	''' </summary>
	Private rotEvalCalc As RotEval
    ''' <summary>
    ''' Divisor in CalcRotorBars; while it is zero that function returns zero bars.
    ''' </summary>
    Private InputSpeed As Integer
	''' <summary>
	''' Copied from atd.com.m_NPBars in FormInitialize; EstimateBars prompts only when it is nonzero
	''' and overwrites it after the user confirms.
	''' </summary>
	Private NPBars As Single
	''' <summary>
	''' Written by setCursorName; after the cursor dialog returns OK the double-clicked header cell
	''' is rewritten from this field, so a renamed cursor reaches the grid only if it was stored
	''' here first.
	''' </summary>
	Private CursorName As String

    ''' <summary>
    ''' Index of the primary-group series that chart labels attach to: 0 while chkI1 is checked, -1
    ''' when no trace is shown. ClearTableLabel does nothing while it is -1.
    ''' </summary>
    Private firstAvailableSeries As Short
	''' <summary>
	''' Index into atd.RotEval.m_xPointData nearest the cursor X, used to read the I1 amplitude
	''' under the cursor.
	''' </summary>
	Private selectedPoint As Long

	Friend assemblyLocation As String
	''' <summary>
	''' First control of the panel built in InitializeNamePlateData; printing and EstimateBars read
	''' it.
	''' </summary>
	Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

	''' <summary>
	''' Cached series references. Every CurrentSpectrum call is followed by re-reading primary
	''' indexes 0 to 4 (I1, alarm, alert, blue, vertical cursor) and legend index 0, so these always
	''' point at the series of the latest redraw.
	''' </summary>
	Dim cLinelegend_I1 As ChartDataSeries
	Dim cLineChart_I1 As ChartDataSeries
	Dim cLineChart_Alarm As ChartDataSeries
	Dim cLineChart_Alert As ChartDataSeries
	Dim cLineChart_Blue As ChartDataSeries
	Dim cLineChart_VLine As ChartDataSeries

    ''' <summary>
    ''' Public and created in initMenu before isSaveDataEnabled(Me, atd) receives this form.
    ''' </summary>
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem

    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Private HarmonicsMenu As ToolStripMenuItem
    Private rawDataButton As ToolStripMenuItem

    Dim menuBar As New MenuStrip()
    ''' <summary>
    ''' Public window function items, with codes 1 to 13 in menu order; windowFunctionChange keeps
    ''' exactly one of them checked.
    ''' </summary>
    Public funcRectangleMenu As ToolStripMenuItem
    Public funcTriangularMenu As ToolStripMenuItem
    Public funcSineMenu As ToolStripMenuItem
    Public funcSineCubedMenu As ToolStripMenuItem
    Public funcSineFourthMenu As ToolStripMenuItem
    Public funcHammingMenu As ToolStripMenuItem
    Public funcHanningMenu As ToolStripMenuItem
    Public funcBlackmanMenu As ToolStripMenuItem
    Public funcBlackmanHarris3aMenu As ToolStripMenuItem
    Public funcBlackmanHarris3bMenu As ToolStripMenuItem
    Public funcBlackmanHarris4aMenu As ToolStripMenuItem
    Public funcBlackmanHarris4bMenu As ToolStripMenuItem
    Public funcGuassianMenu As ToolStripMenuItem

    ''' <summary>
    ''' Added to the menu bar before buildFormViewMenuButtons receives this form to fill it.
    ''' </summary>
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents ConditionCodeMenu As ToolStripMenuItem
    ''' <summary>
    ''' Filled by CreateSetBaseLineMenu, which is called after this item exists.
    ''' </summary>
    Public WithEvents BaselineMenu As ToolStripMenuItem

    ''' <summary>
    ''' Built in AddContextMenus and assigned as the form's context menu; its Popup brings the form
    ''' to the front.
    ''' </summary>
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Row of gridTestData that holds the total RMS value; set to 2 on initialize.
    ''' </summary>
    Dim gr_RMS_I1 As Short
    ''' <summary>
    ''' Win32 values: WM_NCLBUTTONDOWN is a left press outside the client area, HTCLOSE is the
    ''' hit-test code of the close button, WM_CLOSE is the close request.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCLOSE As Integer = 20
    Private Const WM_CLOSE As Integer = &H10
    Dim whatisit As String
    Dim _buttonX As Boolean = False
    Dim _altF4 As Boolean = False

    ''' <summary>
    ''' Only wiring happens here; drawing and filling the grids wait for FormInitialize, which needs
    ''' atd to be assigned first.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)

		MyBase.New(refs)
		_refs = refs
		' This call is required by the Windows Form Designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		_dcGraphs = New DCGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
    End Sub

	''' <summary>
	''' FormInitialize passes this to SetReportTitle and AddReportInfo passes it to
	''' ReportTitle.Generate, so it has to be set before FormInitialize.
	''' </summary>
	Public WriteOnly Property setLocation() As String
		Set(ByVal Value As String)
			assemblyLocation = Value
		End Set
	End Property


	Public Sub setpdoRef(ByRef pdo As Object)
		_pdo = pdo
	End Sub
	''' <summary>
	''' Must be set before FormInitialize for the report and graph info rows to be added;
	''' AddReportInfo and AddGraphInfo swallow errors, so without it those rows are silently left
	''' out.
	''' </summary>
	Public WriteOnly Property setReportRef() As Object
		Set(ByVal Value As Object)
			Report = Value
		End Set

	End Property

    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal Value As Object)
            TestSelection = Value
        End Set
    End Property

    Public WriteOnly Property setCursorName() As String
        Set(ByVal Value As String)
            CursorName = Value
        End Set
    End Property


	''' <summary>
	''' Records this form's hash code and the Emax group as the current selection whenever the form
	''' gets focus.
	''' </summary>
	Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
		UI.openFormData.selectedForm = Me.GetHashCode
		UI.activeFormSelectionGroup = Emax.name
	End Sub

	''' <summary>
	''' Builds the File, Edit, View, Options and Windows menus in that order. Several helpers read
	''' atd.RotEval.Spec.FormID(atd.com.m_TestTypeId), so atd must be set before this runs.
	''' </summary>
	Private Sub initMenu()
		Dim oFile As ToolStripMenuItem
        ' The leading ampersand makes the next letter the Alt mnemonic.
        oFile = menuBar.Items.Add("&" & MultiLang.Translate("File"))
		Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
        ' The Keys flags do not overlap, so adding them gives the same combination as Or, for
        ' example Ctrl+Shift+S.
        Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, CType(Keys.Control + Keys.Shift + Keys.S, Keys))
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, CType(Keys.Control + Keys.S, Keys))
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, CType(Keys.Control + Keys.Alt + Keys.S, Keys))
        Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
		Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
		Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
		Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)
		Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, CType(Keys.Control + Keys.X, Keys))
		Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, CType(Keys.Control + Keys.Shift + Keys.X, Keys))
		With oFile.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveChartDataAsMenu)
            .Add(saveBitmapMenu)
            .Add(New Windows.Forms.ToolStripSeparator)
            .Add(printPreviewMenu)
            .Add(printMenu)
            .Add(New Windows.Forms.ToolStripSeparator)
            .Add(closeMenu)
            .Add(closeAllMenu)
        End With
        ' Runs after the File items exist so that it can enable or disable the save entries on
        ' this form.
        isSaveDataEnabled(Me, atd)

        'edit (NOTES) menu
        Dim mnuEdit As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim mnuNotes = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, CType(Keys.Control + Keys.M, Keys))
		mnuEdit.DropDownItems.Add(mnuNotes)


		ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
		buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.RotEval.Spec.FormID(atd.com.m_TestTypeId))
		Dim mnuOptions As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
        HarmonicsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Harmonics"), Nothing, AddressOf HarmonicsMenu_click)
        mnuOptions.DropDownItems.Add(HarmonicsMenu)

        ' Add(String) returns a ToolStripItem, hence the cast to reach DropDownItems.
        Dim mnuWindows As ToolStripMenuItem = CType(mnuOptions.DropDownItems.Add("&" & MultiLang.Translate("Window Functions")), ToolStripMenuItem)
        funcRectangleMenu = New ToolStripMenuItem(MultiLang.Translate("Rectangle"), Nothing, AddressOf funcRectangleMenu_click)
        funcTriangularMenu = New ToolStripMenuItem(MultiLang.Translate("Triangular"), Nothing, AddressOf funcTriangularMenu_click)
        funcSineMenu = New ToolStripMenuItem(MultiLang.Translate("Sine"), Nothing, AddressOf funcSineMenu_click)
        funcSineCubedMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Cubed"), Nothing, AddressOf funcSineCubedMenu_click)
        funcSineFourthMenu = New ToolStripMenuItem(MultiLang.Translate("Sine Fourth"), Nothing, AddressOf funcSineFourthMenu_click)
        funcHammingMenu = New ToolStripMenuItem(MultiLang.Translate("Hamming"), Nothing, AddressOf funcHammingMenu_click)
        funcHanningMenu = New ToolStripMenuItem(MultiLang.Translate("Hanning"), Nothing, AddressOf funcHanningMenu_click)
        funcBlackmanMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman"), Nothing, AddressOf funcBlackmanMenu_click)
        funcBlackmanHarris3aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3a"), Nothing, AddressOf funcBlackmanHarris3aMenu_click)
        funcBlackmanHarris3bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 3b"), Nothing, AddressOf funcBlackmanHarris3bMenu_click)
        funcBlackmanHarris4aMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4a"), Nothing, AddressOf funcBlackmanHarris4aMenu_click)
        funcBlackmanHarris4bMenu = New ToolStripMenuItem(MultiLang.Translate("Blackman Harris 4b"), Nothing, AddressOf funcBlackmanHarris4bMenu_click)
        funcGuassianMenu = New ToolStripMenuItem(MultiLang.Translate("Guassian"), Nothing, AddressOf funcGuassianMenu_click)

        ' windowFunctionChange unchecks every item of this dropdown, so it must hold only
        ' ToolStripMenuItem entries; a separator here would fail the loop's cast.
        With mnuWindows.DropDownItems
            .Add(funcRectangleMenu)
            .Add(funcTriangularMenu)
            .Add(funcSineMenu)
            .Add(funcSineCubedMenu)
            .Add(funcSineFourthMenu)
            .Add(funcHammingMenu)
            .Add(funcHanningMenu)
            .Add(funcBlackmanMenu)
            .Add(funcBlackmanHarris3aMenu)
            .Add(funcBlackmanHarris3bMenu)
            .Add(funcBlackmanHarris4aMenu)
            .Add(funcBlackmanHarris4bMenu)
            .Add(funcGuassianMenu)
        End With

        Dim CorrectDisplayedDataMenuItem = New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)
        With mnuOptions.DropDownItems
            .Add(CorrectDisplayedDataMenuItem)
            CorrectDisplayedDataMenuItem.Enabled = True
            .Add(New Windows.Forms.ToolStripSeparator)
        End With
        ConditionCodeMenu = mnuOptions.DropDownItems.Add(MultiLang.Translate("Set Condition Code"))
        BaselineMenu = mnuOptions.DropDownItems.Add(MultiLang.Translate("Base Line"))

        ' Must follow the creation of BaselineMenu, which it fills for this form.
        CreateSetBaseLineMenu(Me, atd)

        Dim mnuLineOptions As ToolStripMenuItem = mnuOptions.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With mnuLineOptions
            .DropDownItems.Add(ShowPatternsMenu)
            .DropDownItems.Add(ShowMarkersMenu)
        End With
        
        menuBar.Items.Add(WindowsMenu)
        AddWindowItemToAll(Me, atd, CType(atd.RotEval.Spec.FormID(atd.com.m_TestTypeId), Int32))
        ' menuBar becomes visible only once it is added to Controls.
        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar
        MainMenuStrip = New MenuStrip()

    End Sub
    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        Me.Close()

	End Sub


	''' <summary>
	''' CloseAll is set before Close so Form_Closed sees it and calls ReleaseChildren.
	''' </summary>
	Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

		atd.com.CloseAll = True
		Me.Close()
	End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        SaveChangedData(Me, atd, False)

    End Sub
    ''' <summary>
    ''' Exports the primary chart group's series through ExportToExcel into a temporary FpSpread and
    ''' then writes that spread to the chosen file. The suggested name is "data_" plus a 14-digit
    ''' year-to-second stamp. A False return from SaveExcel shows a message, and any other exception
    ''' is rethrown.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xls As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread
            Dim saver As SaveFileDialog = New SaveFileDialog
            saver.DefaultExt = "xml"
            saver.CheckFileExists = False
            saver.InitialDirectory = UI.GetFileSaveLocation
            saver.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            saver.Title = MultiLang.Translate("Save Data")
            saver.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            If saver.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The chosen folder is remembered before saving, so it becomes the next default
                ' even if the save fails.
                UI.UpdateDefaultSaveLocation(saver.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, xls, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                If xls.SaveExcel(saver.FileName) = False Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Shows a header on the chart only while the image is saved and hides it again on both the
    ''' success and the error path.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim filename As String = Me.Text
            Dim aryInfo() As String = filename.Split("|")
            ' Only a title with exactly one "|" is shortened: "Pump 4 | Current Spectrum" gives
            ' "Current Spectrum", while a title with two bars is used whole.
            If aryInfo.Length = 2 Then
                filename = aryInfo(1).Trim
            End If
            chart.Header.Text = filename
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, filename)
            chart.Header.Visible = False
        Catch ex As Exception
            chart.Header.Visible = False

            MessageBox.Show(MultiLang.Translate("The following error occurred:") & Environment.NewLine & ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        print(True)
    End Sub
    ''' <summary>
    ''' UpdateGraphInfo runs first so the GraphInfo scale matches the current zoom. The chart,
    ''' legend and grids are passed through PrintingPreparation before the report gets them along
    ''' with dsChartXML.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        UpdateGraphInfo()
        Dim printChart As C1.Win.C1Chart.C1Chart
        Dim printLegend As C1.Win.C1Chart.C1Chart
        Dim printNamePlate As FarPoint.Win.Spread.FpSpread
        Dim printSpectrum As FarPoint.Win.Spread.FpSpread
        Dim printTestData As FarPoint.Win.Spread.FpSpread
        printChart = PrintingPreparation.PrepareChart(chart)
        printLegend = PrintingPreparation.PrepareChart(Me.ChartLegend)
        printNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        printSpectrum = PrintingPreparation.PrepareGrid(gridSpectrum, True, False)
        printTestData = PrintingPreparation.PrepareGrid(gridTestData, False, False)
        Report.showCurrentSpectrumReport(printChart, printLegend, printNamePlate, printSpectrum, printTestData, atd.RotEval.Spec.dsChartXML, IsPreview)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub
	''' <summary>
	''' Ignores the call when the health level is unchanged, and applies it only when both the asset
	''' UUID and the org site match this form's asset. Any exception is swallowed.
	''' </summary>
	Public Sub UpdateAssetHealth(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal HealthName As String, ByVal HealthRGBColor As String, ByVal HealthLevelID As String)
		Try

			If atd.com.m_HealthLevelID = HealthLevelID Then Exit Sub
			If atd.com.m_AssetUUID = asset_UUID And atd.com.m_AssetOrgSite = asset_org_site Then
				atd.com.m_HealthLevelID = HealthLevelID
				atd.com.m_HealthName = HealthName
				' The RGB string is converted to an integer for storage, while UpdatehealthLevel
				' receives the original string.
				atd.com.m_HealthColor = General.convertRGBStringToInteger(HealthRGBColor)
				UpdatehealthLevel(atd, False, HealthName, HealthRGBColor)
			End If

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Fills a composeDiagnosticMsg object with message type 1 and the asset's identifiers and
	''' passes it by name to the Messaging component's methodInterface; failures are ignored.
	''' </summary>
	Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim objComposeDiagnosticMsg As Object
        Dim InterfaceObjects As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg()
		Try
			objComposeDiagnosticMsg = UI.getComponentRef("Messaging")
			InterfaceObjects.AssetOrgSite = atd.com.m_AssetOrgSite
			InterfaceObjects.MsgTypeId = 1
			InterfaceObjects.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
			InterfaceObjects.TestTypeID = atd.com.m_TestTypeId
			InterfaceObjects.AssetName = atd.com.m_AssetName
			InterfaceObjects.AssetUUID = atd.com.m_AssetUUID
			objComposeDiagnosticMsg.methodInterface("composeDiagnosticMsg", InterfaceObjects)
		Catch ex As Exception
			'Continue
		End Try
	End Sub

    ''' <summary>
    ''' Each window function handler passes its menu item and its code, 1 for Rectangle up to 13 for
    ''' Guassian, following the menu order.
    ''' </summary>
    Private Sub funcRectangleMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcRectangleMenu, 1)
    End Sub
    Private Sub funcTriangularMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcTriangularMenu, 2)
    End Sub
    Private Sub funcSineMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcSineMenu, 3)
    End Sub
    Private Sub funcSineCubedMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcSineCubedMenu, 4)
    End Sub
    Private Sub funcSineFourthMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcSineFourthMenu, 5)
    End Sub
    Private Sub funcHammingMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcHammingMenu, 6)
    End Sub
    Private Sub funcHanningMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcHanningMenu, 7)
    End Sub
    Private Sub funcBlackmanMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcBlackmanMenu, 8)
    End Sub
    Private Sub funcBlackmanHarris3aMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcBlackmanHarris3aMenu, 9)
    End Sub
    Private Sub funcBlackmanHarris3bMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcBlackmanHarris3bMenu, 10)
    End Sub
    Private Sub funcBlackmanHarris4aMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcBlackmanHarris4aMenu, 11)
    End Sub
    Private Sub funcBlackmanHarris4bMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcBlackmanHarris4bMenu, 12)
    End Sub
    Private Sub funcGuassianMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        windowFunctionChange(funcGuassianMenu, 13)
    End Sub
    Private Sub SelectSpeedMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        SelectSpeed()
    End Sub
    ''' <summary>
    ''' Acts only while the vertical cursor is shown. Its X becomes FPFreq, clamped at zero.
    ''' SynchSpeed is computed before the comparison. Below synchronous speed the axis is centered
    ''' on the cursor, it snaps to the nearest peak within six points and speed and slip are
    ''' recalculated; otherwise slip is zeroed. Either way the test grid is refreshed, the change is
    ''' saved and the data is marked unsaved.
    ''' </summary>
    Public Sub SelectSpeed()
        Try
            If cLineChart_VLine.Display = SeriesDisplayEnum.Show Then
                atd.RotEval.FPFreq = CSng(cLineChart_VLine.X(0))
                atd.RotEval.Spec.SynchSpeed = SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)
                If atd.RotEval.FPFreq < 0 Then
                    atd.RotEval.FPFreq = 0.0
                End If
                If atd.RotEval.Speed < atd.RotEval.Spec.SynchSpeed Then
                    _chartingRef.CenterAxisOnPoint(chart, atd.RotEval.FPFreq, atd.RotEval.Spec.chGroup_Prm, 0)
                    _chartingRef.MoveToPeak(chart, atd.RotEval.Spec.chGroup_Prm, 6, atd.RotEval.FPFreq)
                    DisplayGridSpectrum(False)
                    ' A new RotEval over the same _refs and atd is built for this calculation
                    ' instead of reusing rotEvalCalc.
                    Dim speedRotEval = New RotEval(_refs, atd)
                    speedRotEval.calcSpeedAndSlip()
                Else
                    atd.RotEval.Slip = 0.0
                End If

                DisplayGridTestData(False)
                Dim SaveRotorEval As New SaveRotorEvaluationData(atd)
                SaveRotorEval.Update_RotEval_SpeedChanged()
                setDataSaved(atd, False)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Technology type 9 gets a notice instead of the dialog. Otherwise the corrections dialog is
    ''' given the test data, this form, the UI reference and the assembly location, then shown
    ''' modally and disposed once it closes.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)
        If (_refs.UI.activeselection.testHistory.tech_type_id = 9) Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim myForm As New FormCorrectionsDialog(_refs, Me)
            myForm.SetActiveTestData = atd
            myForm.SetParentForm = Me
            myForm.setUiRef(UI)
            myForm.SetAssemblyLocation = assemblyLocation
            myForm.FormInitialize()
            myForm.StartPosition = FormStartPosition.CenterParent
            myForm.ShowDialog(Me)
            myForm.Dispose()
        End If

    End Sub
    ''' <summary>
    ''' Redraws through DisplayUpdater.UpdateRotEval with mode 2 and marks the data unsaved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdateRotEval(atd, isFormInitialize, 2)
        setDataSaved(atd, False)
    End Sub
    Private Sub HarmonicsMenu_click(ByVal sender As Object, ByVal e As EventArgs)

        ' The check is flipped first, so showHarmonics receives the new state: drawing on check,
        ' clearing on uncheck.
        changeMenuButtonCheck(HarmonicsMenu)
        showHarmonics(HarmonicsMenu.Checked)
    End Sub
    ''' <summary>
    ''' Clicking the item that is already checked does nothing. The new code is stored before
    ''' recalculating because the calculation reads it; on failure the old code is restored and the
    ''' checks stay as they were. Example: Hanning (7) is checked and Blackman (8) is clicked; if
    ''' CalcSpectrum fails, WindowsFunction goes back to 7 and Hanning stays checked.
    ''' </summary>
    Private Sub windowFunctionChange(ByVal selection As Windows.Forms.ToolStripMenuItem, ByVal windowfunction As Integer)

        If selection.Checked = True Then


            Exit Sub

        End If

        Dim objWF As ToolStripMenuItem
        Dim prevWindowFunction As Integer = atd.RotEval.WindowsFunction
        atd.RotEval.WindowsFunction = windowfunction
        If WindowsFunctionChanged() Then
            For Each objWF In selection.Owner.Items
                objWF.Checked = False
            Next

            selection.Checked = True

            Dim SaveRotorEval As New SaveRotorEvaluationData(atd)
            SaveRotorEval.Update_RotEval_WinFunctions()
            setDataSaved(atd, False)
            ' The harmonics item is unchecked and the added cursor tables and labels are cleared
            ' after the spectrum is replaced.
            HarmonicsMenu.Checked = False
            ClearTableLabel(True, True)
        Else
            atd.RotEval.WindowsFunction = prevWindowFunction
        End If


    End Sub

    ''' <summary>
    ''' Applies the new check state to series 0 to 3 of the primary group on both the chart and the
    ''' legend, then refreshes both so they match.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.RotEval.Spec.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(Me.ChartLegend, atd.RotEval.Spec.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        Me.chart.Refresh()
        Me.ChartLegend.Refresh()

    End Sub
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.RotEval.Spec.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(Me.ChartLegend, atd.RotEval.Spec.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        Me.chart.Refresh()
        Me.ChartLegend.Refresh()

    End Sub
    ''' <summary>
    ''' Flips Checked: a checked item becomes unchecked and the other way round.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuButton As ToolStripMenuItem)

        With menuButton
            If .Checked Then .Checked = False Else .Checked = True
        End With

    End Sub
    ''' <summary>
    ''' Wraps atd, which every other member reads; it has to be assigned before FormInitialize.
    ''' </summary>
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get

    End Property
    Public Overrides Sub windowItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)

    End Sub
    ''' <summary>
    ''' The sender's checked state means its form is open: a checked item closes that form from the
    ''' form list, an unchecked one looks up the form name from XML, creates it and shows it. Sender
    ''' is late bound.
    ''' </summary>
    Public Sub formControlMenuButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ans As Boolean
        Dim frm As Object
        ans = sender.checked
        Dim formName As String

        If ans = True Then
            frm = GetFormObjectFromFormList(sender.Text, atd)
            If Not frm Is Nothing Then frm.Close()

        Else

            formName = GetNameFromXML(sender.text, atd)
            frm = FormInitializer.InitForm(atd, formName)
            If Not frm Is Nothing Then
                frm.show
                UI.refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Child forms are released only when Close All started the close.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If atd.com.CloseAll = True Then ReleaseChildren(atd)
    End Sub


    Public Sub showForm()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Order matters: grids are made read-only, menus are built before initWindowsFunction gets
    ''' this form, the chart is drawn and cached before the checkboxes and slider touch the series,
    ''' and dsChartXML is created before the info rows are added. Exceptions are rethrown to the
    ''' caller.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
			Spreads.defaultGridSetup(gridSpectrum, FarPoint.Win.Spread.OperationMode.ReadOnly)
            Spreads.defaultGridSetup(gridTestData, FarPoint.Win.Spread.OperationMode.ReadOnly)



            initMenu()
            AddContextMenus()
            SpectrumWindowSetup.initWindowsFunction(Me, atd.RotEval.WindowsFunction)

            _chartingRef = UI.getComponentRef("Charting")

            rotEvalCalc = New RotEval(_refs, atd)
			NPBars = atd.com.m_NPBars
            ' Draws the chart and legend, then caches the series that ChgSeriesStatus and the
            ' cursor code read.
            _dcGraphs.CurrentSpectrum(chart, Me.ChartLegend, atd)
            Dim dataGroups As ChartDataSeriesCollection = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            Me.cLineChart_I1 = dataGroups(0)
            Me.cLineChart_Alarm = dataGroups(1)
            Me.cLineChart_Alert = dataGroups(2)
            Me.cLineChart_Blue = dataGroups(3)
            Me.cLineChart_VLine = dataGroups(4)
            Dim dataGroupLegend As ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            Me.cLinelegend_I1 = dataGroupLegend(0)

			' Checking I1 and Alarms fires their handlers, which show those series through
			' ChgSeriesStatus.
			Me.chkI1.Checked = True
			Me.chkAlarms.Checked = True
			' True then False always fires at least one CheckStateChanged and ends at False, so
			' the cursor line is hidden and its six buttons are disabled whatever the designer
			' state was.
			chkVerticle.Checked = True 'vertical line default OFF
			chkVerticle.Checked = False
			' Items are "Full" followed by x 2 to x 128, so index 4 is x 16 (2 to the power 4).
			' The selection does not zoom yet because isFormInitialize is still False, so
			' SetSlider applies it directly.
			cboScale.Items.Add(MultiLang.Translate("Full"))

			For i As Short = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
			Next
			cboScale.SelectedIndex = 4
            _chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart, cboScale.SelectedIndex)
			For i As Short = 3 To 21
				With Me.cboTolerance.Items
                    .Add(i)
				End With
			Next
			' Items run from 3 to 21, so index 3 shows 6. Find Peak passes SelectedIndex + 3,
			' which is 6 at this default.
			Me.cboTolerance.SelectedIndex = 3

            InitializeNamePlateData()
            DisplayGridSpectrum(True)
			DisplayGridTestData(True)
            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting)
			SetReportTitle(assemblyLocation, atd.RotEval.Spec, atd)
            ' AddChartInfo, AddReportInfo and AddGraphInfo write into the tables of this dataset
            ' after CreateChartDataSet has set it up; print later hands the same dataset to the
            ' report.
            atd.RotEval.Spec.dsChartXML = New DataSet("RotEvalSpectrum")
            _chartingRef.CreateChartDataSet(atd.RotEval.Spec.dsChartXML)
            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()
            ' From here on zoom and scroll events take effect.
            isFormInitialize = True

            MultiLang.TranslateSpreadSheet(gridNamePlate)
            MultiLang.TranslateSpreadSheet(gridSpectrum)
            Me.ChartLegend.Header.Text = MultiLang.Translate("Legend")

            FormId = atd.RotEval.Spec.FormID(atd.com.m_TestTypeId)
            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

	''' <summary>
	''' Returns False without redrawing when CalcSpectrum fails, which makes windowFunctionChange
	''' restore the previous function. On success it redraws, re-caches the series, reapplies the
	''' slider at the current scale, reapplies the checkbox states, saves and refills both grids.
	''' </summary>
	Private Function WindowsFunctionChanged() As Boolean
        If rotEvalCalc.CalcSpectrum(False, True, 1) = False Then Return False

        _dcGraphs.CurrentSpectrum(chart, Me.ChartLegend, atd)
        Dim dataGroups As ChartDataSeriesCollection = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
        Me.cLineChart_I1 = dataGroups(0)
        Me.cLineChart_Alarm = dataGroups(1)
		Me.cLineChart_Alert = dataGroups(2)
		Me.cLineChart_Blue = dataGroups(3)
		Me.cLineChart_VLine = dataGroups(4)
		Dim dataGroupLegend As ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
		Me.cLinelegend_I1 = dataGroupLegend(0)

        _chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart, cboScale.SelectedIndex)
        setLinesToShow()
		Dim SaveRotorEval As New SaveRotorEvaluationData(atd)
		SaveRotorEval.Update_RotEval_WinFunctions()

		DisplayGridSpectrum(True)
		DisplayGridTestData(True)
		Return True

	End Function

	''' <summary>
	''' Like the window function redraw but resets the zoom to x 16 and updates the probe info in
	''' dsChartXML. Changing cboScale here also fires its handler once setup is done. Errors are
	''' swallowed.
	''' </summary>
	Public Sub DisplayChanged()
        Try

            _dcGraphs.CurrentSpectrum(chart, Me.ChartLegend, atd)
            Dim dataGroups As ChartDataSeriesCollection = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            Me.cLineChart_I1 = dataGroups(0)
			Me.cLineChart_Alarm = dataGroups(1)
			Me.cLineChart_Alert = dataGroups(2)
			Me.cLineChart_Blue = dataGroups(3)
			Me.cLineChart_VLine = dataGroups(4)
			Dim dataGroupLegend As ChartDataSeriesCollection = Me.ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
			Me.cLinelegend_I1 = dataGroupLegend(0)

			setLinesToShow()
			Me.cboScale.SelectedIndex = 4
            _chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart, cboScale.SelectedIndex)

            DisplayGridSpectrum(True)

			DisplayGridTestData(True)
            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting)

			_chartingRef.EditChartInfo(atd.RotEval.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
		Catch ex As Exception
		End Try

	End Sub
	''' <summary>
	''' Reapplies each checkbox's current state to the series cached after the latest redraw without
	''' changing any box.
	''' </summary>
	Private Sub setLinesToShow()
		Dim controlList() As CheckBox = {Me.chkAlarms, Me.chkI1}
		Dim cnt As Short
		For cnt = 0 To controlList.GetUpperBound(0)
			ChgSeriesStatus(controlList(cnt))
			ChgSeriesStatus(controlList(cnt))
		Next
	End Sub
    ''' <summary>
    ''' Builds the nameplate panel from the asset summary, keeps its first control as gridNamePlate
    ''' and docks the panel to fill PanelNamePlate.
    ''' </summary>
    Private Sub InitializeNamePlateData()

        Dim namePlatePanel As Panel
        Try

            namePlatePanel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, , True)
            gridNamePlate = namePlatePanel.Controls.Item(0)
            PanelNamePlate.Controls.Add(namePlatePanel)
            namePlatePanel.Dock = DockStyle.Fill
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' The "#.00" format gives no leading zero: 12.345 shows as "12.35" and 0.5 as ".50". Errors
    ''' are swallowed.
    ''' </summary>
    Private Sub DisplayGridTestData(ByVal initialize As Boolean)
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = gridTestData.ActiveSheet()
            If initialize Then
                gr_RMS_I1 = 2
            End If


            sh.Cells.Item(gr_RMS_I1, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS1_Spectrum, "#.00")
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Column 1 (peak frequency and amplitude) is written only on initialize; column 2 always
    ''' follows the cursor. Callers that pass Nothing get False, since Nothing converts to False for
    ''' a Boolean.
    ''' </summary>
    Private Sub DisplayGridSpectrum(ByVal initialize As Boolean)
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet()
            If initialize Then
                sh.Cells.Item(1, 1).Text = Format(atd.RotEval.Spec.MaxAmpFreq1_Spectrum, "#.000")
                sh.Cells.Item(2, 1).Text = Format(atd.RotEval.Spec.MaxAmp1_Spectrum, "#.00")
            End If

            ' The cursor X is mapped to the nearest data index for the current mode, and the I1
            ' amplitude there is stored in SpeedAmpA, so the saved amplitude follows the cursor.
            selectedPoint = ChartDataPoints.FindPoint(atd.RotEval.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
            sh.Cells.Item(1, 2).Text = Format(cLineChart_VLine.X(0), "#.000")
            atd.RotEval.SpeedAmpA = cLineChart_I1.Y(selectedPoint)
			sh.Cells.Item(2, 2).Text = Format(atd.RotEval.SpeedAmpA, "#.00")
		Catch
		End Try
	End Sub
	''' <summary>
	''' Makes every label visible and reattaches it to firstAvailableSeries. Each label's Name holds
	''' its point index: a label named "250" takes Y(250) of that series, so names must convert to
	''' numbers.
	''' </summary>
	Private Sub UpdateLabels()
		Dim ChartLabels As ChartLabels = Me.chart.ChartLabels
		Dim LabelsCnt As Int32 = ChartLabels.LabelsCollection.Count
		Dim counter As Int32
        Dim yvalue As Single
        Dim p As Long
		For counter = 0 To LabelsCnt - 1
			ChartLabels(counter).Visible = True
		Next
		For counter = 0 To LabelsCnt - 1
			p = ChartLabels(counter).Name
			yvalue = Me.chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(firstAvailableSeries).Y(p)
            ChartLabels(counter).AttachMethodData.SeriesIndex = firstAvailableSeries
            ChartLabels(counter).AttachMethodData.Y = yvalue
        Next

    End Sub
    ''' <summary>
    ''' Zooms the X axis to the chosen factor, resets the scroll bar and remembers the index in
    ''' ScaleIndex.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged

        If isFormInitialize Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.RotEval.Spec.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then _chartingRef.SliderScroll(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), Me.ScrollHChart)
    End Sub
    Private Sub chkI1_CheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI1.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI2_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI3_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkAlarms_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkAlarms.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkVerticle.CheckStateChanged
        ChgSeriesStatus(sender)
    End Sub

    ''' <summary>
    ''' Maps a checkbox to its series by control name and shows or hides them; I1 also hides grid
    ''' row 2, the alarm box covers alarm, alert and blue together, and the cursor box also enables
    ''' its six buttons. When labels exist they are reattached to I1 if it is visible, or hidden and
    ''' detached with -1 if not.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As System.Windows.Forms.CheckBox)
        Try
            Dim ss As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet()
            Dim mychecked As Boolean = c.Checked
            Dim changeit As C1.Win.C1Chart.SeriesDisplayEnum = SeriesDisplayEnum.Hide
            If mychecked Then
                changeit = SeriesDisplayEnum.Show
            End If

            Select Case c.Name
                Case "chkI1"
                    Me.cLineChart_I1.Display = changeit
                    Me.cLinelegend_I1.LegendEntry = mychecked
                    ss.Rows(2).Visible = mychecked 'when plot disabled, set row invisible in grid spectrum
                Case "chkAlarms"
                    Me.cLineChart_Alarm.Display = changeit
                    Me.cLineChart_Alert.Display = changeit
                    Me.cLineChart_Blue.Display = changeit
                Case "chkVerticle"
                    Me.cLineChart_VLine.Display = changeit
					cmdAddBoth.Enabled = mychecked
					cmdAddLabels.Enabled = mychecked
					cmdAddTables.Enabled = mychecked
					cmdLeft.Enabled = mychecked
					cmdRight.Enabled = mychecked
					cmdFindPeak.Enabled = mychecked
			End Select
            If Me.chart.ChartLabels.LabelsCollection.Count > 0 Then
                Dim foundValue As Int32 = chart.ChartLabels(0).AttachMethodData.SeriesIndex
                Dim mycase As Boolean
                mycase = True
                ' Select Case True runs the first Case whose value is True, so the I1 branch runs
                ' only while chkI1 is checked.
                Select Case mycase
                    Case Me.chkI1.Checked
                        firstAvailableSeries = 0
                        ' Reattaches only when the labels point somewhere else, for example -1
                        ' after I1 was hidden.
                        If foundValue <> 0 Then
                            UpdateLabels()
                        End If
                    Case Else
                        firstAvailableSeries = -1
                        For i As Int32 = 0 To Me.chart.ChartLabels.LabelsCollection.Count - 1
                            Me.chart.ChartLabels(i).Visible = False
                            Me.chart.ChartLabels(i).AttachMethodData.SeriesIndex = -1
                        Next
                End Select
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub
    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click

        MoveCursor("right")
    End Sub
    ''' <summary>
    ''' Up and down do nothing; left and right move the cursor one step along X and refresh the
    ''' cursor column. Errors are swallowed.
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
            DisplayGridSpectrum(Nothing)
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' The tolerance is SelectedIndex + 3, the same number the list shows. The peak is searched on
    ''' series 0 (I1) around the cursor, the cursor moves to the returned X and the grid follows.
    ''' </summary>
    Private Sub cmdFindPeak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        Dim counter As Double
        Dim series As ChartDataSeriesCollection = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList

        counter = _chartingRef.GetPeakAtX(series(0), cLineChart_VLine.X(0), cboTolerance.SelectedIndex + 3)
        _chartingRef.MoveVerticle(cLineChart_VLine, counter)
        DisplayGridSpectrum(Nothing)
    End Sub
    ''' <summary>
    ''' Clears the secondary group first, so unchecking only removes the markers. With I1 shown, it
    ''' walks multiples of the peak frequency across the visible X range and gives each harmonic its
    ''' own one-point series with a green vertical marker placed on the I1 trace.
    ''' </summary>
    Private Sub showHarmonics(ByVal showLines As Boolean)
        Dim cnt As Long
        Dim start As Double
        Dim stopit As Double
        Dim xValues(0) As Single
        Dim yValues(0) As Single

        Dim pointIndex As Long
        Dim xScale As Single
        Dim dataGroups As ChartDataSeriesCollection = chart.ChartGroups(atd.RotEval.Spec.chGroup_Sec).ChartData.SeriesList
        dataGroups.RemoveAll()
        If showLines = False Then Exit Sub

        Dim whichline As Integer = -1
        If Me.chkI1.Checked = True Then
            whichline = 0
        End If
        If whichline <> -1 Then

            start = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.MinX
            stopit = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.MaxX
            Dim xlen As Long
            xlen = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(whichline).X.Length()
            ' Points per frequency unit: 4096 points with a maximum X of 512 gives 8, so 120 maps
            ' to index 960.
            xScale = CSng(xlen / stopit)
            ' Assigning the Double to Long rounds to the nearest whole number, so a peak at 59.6
            ' steps through 60, 120, 180 and so on.
            cnt = atd.RotEval.Spec.MaxAmpFreq1_Spectrum
            Dim index As Long
            index = 0
            ' A zero fundamental would leave cnt at zero and the loop would never advance.
            If cnt = 0 Then Exit Sub
            Dim PIsBeingUsed As Boolean = IsPSeries(atd.com, UI)
            Dim divResults As Single = 0.99785
            ' The correction factor is 0.99785 except when the P check holds and the sampling
            ' frequency is under 12000, which uses 1.0.
            If PIsBeingUsed = True And atd.RotEval.SampFreq < 12000 Then divResults = 1.0

            While cnt <= stopit
                If cnt >= start Then
                    dataGroups.AddNewSeries()
                    dataGroups(CInt(index)).Display = SeriesDisplayEnum.Show
                    dataGroups(CInt(index)).LegendEntry = False
                    dataGroups(CInt(index)).SymbolStyle.Color = Color.LimeGreen
                    dataGroups(CInt(index)).SymbolStyle.Size = 8
                    dataGroups(CInt(index)).SymbolStyle.Shape = SymbolShapeEnum.VerticalLine

                    pointIndex = CLng(cnt * xScale)

                    ' The factor applies only to harmonics of 150 and above, and only when the P
                    ' check holds: index 1600 becomes CLng(1596.56) = 1597.
                    If PIsBeingUsed = True Then
                        If cnt >= 150 Then
                            pointIndex = CLng(pointIndex * divResults)
                        End If
                    End If
                    ' Clamped to the last point so rounding can never index past the data.
                    If pointIndex > xlen - 1 Then pointIndex = xlen - 1

                    xValues(0) = CSng(chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(whichline).X(pointIndex))
                    yValues(0) = CSng(chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(whichline).Y(pointIndex))

                    dataGroups(CInt(index)).X.CopyDataIn(xValues)
                    dataGroups(CInt(index)).Y.CopyDataIn(yValues)
                    index = index + 1
                End If
                cnt = CLng(cnt + atd.RotEval.Spec.MaxAmpFreq1_Spectrum)
            End While
        End If

    End Sub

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
    Private Sub cmdClearBoth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClearBoth.Click

        ClearTableLabel(True, True)
    End Sub

    ''' <summary>
    ''' Does nothing while no trace is visible. Tables keeps columns 0 to 2, the ones
    ''' DisplayGridSpectrum writes, and removes the rest: 7 columns lose 4 starting at column 3.
    ''' Labels are removed from the end backward so the remaining indexes stay valid. Errors are
    ''' swallowed.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
        Try
            If firstAvailableSeries = -1 Then Exit Sub
            If ClearTable Then
                Dim columns As FarPoint.Win.Spread.Columns = gridSpectrum.ActiveSheet.Columns
                Dim totcolumns As Int16 = columns.Count
                Dim removeCnt As Int32 = totcolumns - 3
                If removeCnt <> 0 Then
                    columns.Remove(3, removeCnt)
                End If
            End If
            If ClearLabel Then
                Dim labels As LabelsCollection = chart.ChartLabels.LabelsCollection
                Dim LabelsCnt As Int16 = labels.Count
                Dim indx As Int32
                For indx = LabelsCnt - 1 To 0 Step -1
                    labels.RemoveAt(indx)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Estimates a bar count from the peak frequency in the spectrum grid. With a known count it
    ''' asks before replacing NPBars and writes the new value into the first nameplate row labelled
    ''' "Bars", searching from row 1.
    ''' </summary>
    Private Sub EstimateBars()
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = gridNamePlate.ActiveSheet()
            Dim sh1 As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet
            Dim newNumBars As Int32 = CalcRotorBars(sh1.Cells.Item(1, 1).Value)
            Dim MsgTxt As String
            If NPBars <> 0 Then
                MsgTxt = MultiLang.TranslateFormat("Are you sure you want to change the number of rotor bars for this motor from {0} to {1}?", NPBars, newNumBars)


                If MessageBox.Show(MsgTxt, MultiLang.Translate("Change Bar Number"), MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then

                Else
                    Dim cnt As Int32
                    NPBars = newNumBars
                    For cnt = 1 To sh.Rows.Count - 1
                        If sh.Cells(cnt, 0).Text = "Bars" Then
                            sh.Cells(cnt, 1).Text = CStr(NPBars)
                            Exit For
                        End If

                    Next
                End If
            End If

        Catch
        End Try
    End Sub


    ''' <summary>
    ''' bars = (frequency + fundamental) * 60 / InputSpeed, rounded when stored as Int32: 1140 plus
    ''' 60 at 1800 gives 1200 * 60 / 1800 = 40.
    ''' </summary>
    Private Function CalcRotorBars(ByVal frequency As Double) As Int32

        Dim bars As Int32 = 0
        Dim cycles As Int32 = 60

        If InputSpeed <> 0 Then
            bars = (frequency + atd.RotEval.Spec.MaxAmpFreq1_Spectrum) * cycles / InputSpeed
        End If

        Return bars


    End Function
    ''' <summary>
    ''' Adds seven name, display name and value rows to ReportInfo, taking the display names from
    ''' row 0 of DataAnalysis_Header. The title value is "&lt;short title&gt; (&lt;asset&gt; -
    ''' &lt;test time&gt;)", and CreatedDate uses today's date as MM/dd/yyyy. A failure stops the
    ''' remaining rows but keeps those already added.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim reporttbl As DataTable = atd.RotEval.Spec.dsChartXML.Tables("ReportInfo")
            Dim rpt As DataRow

            Dim ds As DataSet = Report.getReportLabelDef()
            rpt = reporttbl.NewRow
            rpt("Name") = "Title"
            rpt("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim shortTitle As String = ReportTitle.Generate(assemblyLocation, CType(atd.RotEval.Spec.FormID(atd.com.m_TestTypeId), Int32), "ShortTitle")
            rpt("Value") = shortTitle & " " & "(" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            reporttbl.Rows.Add(rpt)

            rpt = reporttbl.NewRow
            rpt("Name") = "TestName"
            rpt("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            rpt("Value") = ReportTitle.Generate(assemblyLocation, CType(atd.RotEval.Spec.FormID(atd.com.m_TestTypeId), Int32), "FullTitle")
            reporttbl.Rows.Add(rpt)

            rpt = reporttbl.NewRow
            rpt("Name") = "Reporter"
            rpt("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")

            rpt("Value") = atd.com.m_AgentName
            reporttbl.Rows.Add(rpt)

            rpt = reporttbl.NewRow
            rpt("Name") = "CreatedDate"
            rpt("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            rpt("Value") = Format(Now(), "MM/dd/yyyy")
            reporttbl.Rows.Add(rpt)

            rpt = reporttbl.NewRow
            rpt("Name") = "TestDate"
            rpt("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            rpt("Value") = atd.com.m_GMTDisplayTestDateTime
            reporttbl.Rows.Add(rpt)

            rpt = reporttbl.NewRow
            rpt("Name") = "AssetName"
            rpt("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            rpt("Value") = atd.com.m_AssetName
            reporttbl.Rows.Add(rpt)

            rpt = reporttbl.NewRow
            rpt("Name") = "AssetLocation"
            rpt("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            rpt("Value") = atd.com.m_AssetLocation
            reporttbl.Rows.Add(rpt)

        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Records the probe label and value pair in the chart dataset for the report.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.RotEval.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Adds the single GraphInfo row with an empty scale; UpdateGraphInfo later writes row 0's
    ''' scale, so this row must exist.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try

            Dim graphtbl As DataTable = atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")
            Dim graphinfo As DataRow
            Dim ds As DataSet = Report.getReportLabelDef()
            graphinfo = graphtbl.NewRow
            graphinfo("ShowGraph") = "True"
            graphinfo("Name") = "Current Spectrum"
            graphinfo("Type") = "XYPlot"
            graphinfo("Displayed_Data") = ""
            graphinfo("Scale_Display_Name") = ds.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            graphinfo("Scale") = ""
            graphtbl.Rows.Add(graphinfo)

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 ("Full") stores an empty scale; any other index stores the item text, for example "x
    ''' 16".
    ''' </summary>
    Private Sub UpdateGraphInfo()

        Try

            Dim graphtbl As DataTable = atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")

            If cboScale.SelectedIndex = 0 Then
                graphtbl.Rows(0).Item("Scale") = ""
            Else
                graphtbl.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If
        Catch

        End Try
    End Sub


    ''' <summary>
    ''' The initial state is Show All checked, matching the panels being visible.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False

            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            Me.showGraphMenu = New ContextMenu
            Me.showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            Me.showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing if already in this mode. It shows the panels and grows the form by their sizes
    ''' so the chart area keeps its size; MenuShowGraphOnly below is its exact inverse.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked = True Then Return

        Me.PanelTop.Visible = True
        Me.PanelBottom.Visible = True
        Me.PanelRight.Visible = True

        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Checked = True

        'resize the form
        Me.Width += PanelRight.Width
        Me.Height += PanelTop.Height + PanelBottom.Height
    End Sub

    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked = True Then Return

        Me.PanelTop.Visible = False
        Me.PanelBottom.Visible = False
        Me.PanelRight.Visible = False

        Me.ctxtMenuShowGraphOnly.Checked = True
        Me.ctxtMenuShowAll.Checked = False

        'resize the form
        Me.Width -= PanelRight.Width
        Me.Height -= PanelTop.Height + PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chart.Click
        Me.BringToFront()
	End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub
    Private Sub gridSpectrum_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridSpectrum.MouseEnter
        gridSpectrum.Select()
	End Sub

	''' <summary>
	''' Only a left double-click on an added cursor column (index above 2) opens the rename dialog;
	''' row 0 of that column holds the cursor name.
	''' </summary>
	Private Sub gridSpectrum_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellDoubleClick
		Try

			If e.Button = Windows.Forms.MouseButtons.Left And e.Column > 2 Then
				Dim md As formCursorInterface
				Dim selectedColumn As Int16 = e.Column
				Dim sh As FarPoint.Win.Spread.SheetView = gridSpectrum.ActiveSheet()
				CursorName = sh.Cells(0, selectedColumn).Text
				md = New formCursorInterface
				md.FormInitialize(Me, CursorName)

				md.ShowDialog()
				If md.DialogResult = Windows.Forms.DialogResult.OK Then
					sh.Cells(0, selectedColumn).Text = CursorName
				End If
				md.Dispose()
				md = Nothing
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Private Sub gridSpectrum_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellClick
		Try
			changeBandAlarmBGColor(e.Column)

		Catch ex As Exception
			Throw ex
		End Try
	End Sub


	Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Integer = -1)
	End Sub

	Private Sub grpShowLines_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles grpShowLines.Enter

	End Sub

	''' <summary>
	''' The configured left and right keys move the cursor; Handled stops the key from being
	''' processed further.
	''' </summary>
	Private Sub FormDCCurrentSpectrum_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim leftKey As Windows.Forms.Keys = MoveCursorLeftKey
		Dim rightKey As Windows.Forms.Keys = MoveCursortRightKey
		If e.KeyCode = rightKey Or e.KeyCode = leftKey Then
			e.Handled = True
			If e.KeyCode = rightKey Then
				MoveCursor("right")
			ElseIf (e.KeyCode = leftKey) Then
				MoveCursor("left")
			End If
		End If
	End Sub
    ''' <summary>
    ''' Always returns True after handing the save to SaveTest.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveRotorEvaluationData(atd))
        Return True
    End Function
    ''' <summary>
    ''' Starts at Minimized so the first Resize records the real state without saving any axis
    ''' values.
    ''' </summary>
    Private LastWindowState As System.Windows.Forms.FormWindowState = Windows.Forms.FormWindowState.Minimized
    Private prevXMajor, prevXMinor, prevYMajor, prevYMinor, prevY2Major, prevY2Minor As Double

    ''' <summary>
    ''' On Normal to Maximized it saves the axis units; on Maximized to Normal it restores them and
    ''' turns auto scaling back on. A Maximized to Minimized to Normal sequence restores nothing,
    ''' because the last state seen is then Minimized.
    ''' </summary>
    Private Sub FormDCCurrentSpectrum_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState <> Me.LastWindowState Then
            If Me.WindowState = Windows.Forms.FormWindowState.Maximized AndAlso Me.LastWindowState = Windows.Forms.FormWindowState.Normal Then
                If chart IsNot Nothing Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If
            End If
            If Me.WindowState = Windows.Forms.FormWindowState.Normal AndAlso Me.LastWindowState = Windows.Forms.FormWindowState.Maximized Then
                If chart IsNot Nothing Then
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
            Me.LastWindowState = Me.WindowState
        End If
    End Sub
End Class
