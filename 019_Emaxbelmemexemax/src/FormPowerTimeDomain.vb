' Displays the power test data in atd on a chart with two series groups (three primary series and
' six secondary series), mirrored in a separate legend chart, with an RMS grid and a name plate
' panel beside it. FormInitialize builds the menus and lets PowerGraphs draw both charts. It then
' caches each series by index and sets the checkboxes; DisplayChanged repeats the drawing and
' caching when the data changes. Checkboxes drive series visibility through ChgSeriesStatus, which
' also enables the group and phase toggle buttons and re-centres the secondary Y axis, while the
' toggle buttons only set checkboxes. Printing clears and refills atd.power.TD.dsChartXML from
' chart, report and graph info before passing the prepared charts and grids to the report object.
' Flags such as isFormInitialize, the Changing...Size guards and the ...VScrollOn states keep
' handlers idle until setup is done and stop them re-entering while the code resizes panels
' itself.
Option Strict Off
Option Explicit On

Imports belmemex.udt
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util.selection
Imports System.Xml
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.FpSpread
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Data.SqlClient
Public Class FormPowerTimeDomain
	Implements ISaveTestData

#Region "Variables and Properties"

	''' <summary>
	''' Stays False until FormInitialize has finished; the scale combo and scroll bar handlers check
	''' it so the selection changes made during setup do not zoom or scroll the chart.
	''' </summary>
	Public isFormInitialize As Boolean
	Private _pdo As Object
	''' <summary>
	''' Late-bound report object set through setReportRef; print and the label lookups in
	''' AddReportInfo and AddGraphInfo call into it, so it has to be set before printing.
	''' </summary>
	Private Report As Object
	''' <summary>
	''' Late-bound charting component fetched once in the constructor; every zoom, slider, pattern,
	''' marker, axis-centring and chart-info call goes through it.
	''' </summary>
	Private _chartingRef As Object
	Private _refs As ReferenceObjects
	Private _powerGraphs As PowerGraphs
	Friend assemblyLocation As String
	Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

	''' <summary>
	''' Cached references to the main chart's series, filled by index after PowerGraphs draws the
	''' chart; ChgSeriesStatus switches their Display, so they must point at the series currently in
	''' the chart.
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
	''' Matching series in ChartLegend at the same indexes; only their LegendEntry is toggled, so
	''' the legend lists just the lines that are shown.
	''' </summary>
	Private cLineLegend_I1 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_I2 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_I3 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_V1 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_V2 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_V3 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_V12 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_V23 As C1.Win.C1Chart.ChartDataSeries
	Private cLineLegend_V13 As C1.Win.C1Chart.ChartDataSeries
	''' <summary>
	''' Set while CheckPanelRightSize changes the panel width itself, so the Resize event raised by
	''' that change returns at once instead of re-running the check.
	''' </summary>
	Private ChangingPanelRightSize As Boolean = False
	''' <summary>
	''' Scroll state of PanelRight: 0 means no added scroll bar, 1 means scrolling was switched on
	''' and the panel widened by 18. While it is still 2, neither branch in CheckPanelRightSize
	''' matches, so resize checks do nothing until FormInitialize sets it to 0.
	''' </summary>
	Private PanelRightVScrollOn As Byte = 2
	'if 2 then this is the first time checking whether scroll bars are on
	Private ChangingPanelBottomSize As Boolean = False
	''' <summary>
	''' Same three-state scheme for PanelBottom, used by CheckpanelbottomSize, where the 18 pixels
	''' go onto the height.
	''' </summary>
	Private PanelBottomVScrollOn As Byte = 2
	'if 2 then this is the first time checking whether scroll bars are on
	Public SaveTestDataMenu As ToolStripMenuItem
	Public SaveChangedDataMenu As ToolStripMenuItem
	Private ShowPatternsMenu As ToolStripMenuItem
	Private ShowMarkersMenu As ToolStripMenuItem
	Private menuBar As New MenuStrip

	Public WithEvents ViewMenu As ToolStripMenuItem
	Public WithEvents BaselineMenu As ToolStripMenuItem
	Public WithEvents showGraphMenu As ContextMenu
	Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
	Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

	''' <summary>
	''' Previous window state, compared in the Resize handler to catch Normal/Maximized transitions;
	''' starting at Minimized means the first change to Normal neither saves nor restores axis
	''' units.
	''' </summary>
	Dim LastWindowState As System.Windows.Forms.FormWindowState = FormWindowState.Minimized
	''' <summary>
	''' Axis major and minor tick units saved when the form is maximized from Normal and written
	''' back when it returns to Normal.
	''' </summary>
	Dim prevXMajor, prevXMinor, prevYMajor, prevYMinor, prevY2Major, prevY2Minor As Double

#End Region

	'*********************************************************************************
	'*
	'* Class:			FormPowerTimeDomain
	'*
	'* Description:	NOTE: Since there could be more than one Power Time Domain form running at time, 
	'*						the caller needs to call the setpdoref function to pass a unique PowerTD object
	'*						to the form after the form has been created. That way everything that is used within the form
	'*						can be accessed via Pdo.PowerDomainData...
	'*
	'* Parameters: Begin date/time, End date/time, Id, Select multi-Asset ID button
	'*
	'*********************************************************************************

	Public Sub New(ByRef refs As ReferenceObjects)
		' The base form gets the shared references; the PowerGraphs helper and the charting
		' component are created once here and kept for the life of the form.
		MyBase.New(refs)

		_refs = refs
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		_powerGraphs = New PowerGraphs(_refs)
		_chartingRef = _refs.GetComponentRef("Charting")
	End Sub

	''' <summary>
	''' Builds the File, Edit, View, Options and window menus on a new MenuStrip; it reads atd
	''' throughout, so atd must be assigned before FormInitialize calls it.
	''' </summary>
	Private Sub initMenu()

		'Build Main Menu
		'File

		Dim FileMenu As ToolStripMenuItem
		FileMenu = menuBar.Items.Add("&" + MultiLang.Translate("File"))

		Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf Me.saveChartDataAsMenu_Click), Keys.S Or Keys.Control)
		' Kept in public fields rather than locals; the form is handed to
		' FormControlSharedMethods.isSaveDataEnabled once they are in the File menu.
		SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf Me.SaveTestDataMenu_Click), Keys.S Or Keys.Control)
		SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf Me.SaveChangedDataMenu_Click), Keys.S Or Keys.Control)

		FileMenu.DropDownItems.AddRange(New ToolStripItem() {
			SaveTestDataMenu,
			SaveChangedDataMenu,
			saveChartDataAsMenu,
			New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf Me.saveBitmapMenu_Click)),
			New ToolStripSeparator(),
			New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf Me.printPreviewMenu_Click)),
			New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf Me.printMenu_Click)),
			New ToolStripSeparator(),
			New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf Me.closeMenu_Click), Keys.X Or Keys.Control),
			New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf Me.closeAllMenu_Click), Keys.X Or Keys.Control)
		})

		'SaveChangedDataMenu
		FormControlSharedMethods.isSaveDataEnabled(Me, atd)

		'Edit
		Dim EditMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))
		EditMenu.DropDownItems.AddRange(
			New ToolStripMenuItem() {New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf Me.NotesMenu_Click), Keys.M Or Keys.Control)})

		ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
		' View items are generated by the shared GUI helper from the test's control definition and
		' this form's FormID for the current test type; if it adds none, both the View and window
		' menus are hidden below.
		FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.TD.FormID(atd.com.m_TestTypeId))

		'Options
		Dim OptionsMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
		OptionsMenu.DropDownItems.AddRange(New ToolStripMenuItem() _
			{New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf Me.CorrectDisplayedDataMenu_click))})

		OptionsMenu.DropDownItems.Add(New ToolStripSeparator)

		BaselineMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
		' BaselineMenu has to exist in the Options menu before CreateSetBaseLineMenu is called
		' with the form.
		CreateSetBaseLineMenu(Me, atd)

		'Graph Line Style
		Dim GraphLineStyleMenu As ToolStripMenuItem = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
		ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))

		ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))
		With GraphLineStyleMenu
			.DropDownItems.Add(ShowPatternsMenu)
			.DropDownItems.Add(ShowMarkersMenu)
		End With

		' The window menu goes after Options; AddWindowItemToAll receives the same FormID that was
		' used to build the View menu.
		menuBar.Items.Add(WindowsMenu)
		AddWindowItemToAll(Me, atd, atd.power.TD.FormID(atd.com.m_TestTypeId))

		'Hide View/Window Menu if no items Inside
		If ViewMenu.DropDownItems.Count = 0 Then ViewMenu.Visible = False : WindowsMenu.Visible = False

		Me.Controls.Add(menuBar)
		Me.MainMenuStrip = menuBar
		Me.MainMenuStrip = New MenuStrip

	End Sub
	Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

	End Sub
	Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		Me.Close()
	End Sub
	Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Sets the shared CloseAll flag before closing; Form_Closed sees it and releases the child
		' forms through ReleaseChildren.
		atd.com.CloseAll = True
		Me.Close()
	End Sub

	Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		SaveTestData()
	End Sub
	Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		SaveChangedData(Me, atd, False)
	End Sub
	Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		Try
			' A temporary spread control acts as the export buffer: SaveChartDataToExcel fills it
			' from the primary series with range 0 to 3 and the secondary series with range 0 to
			' 6, then SaveExcel writes it to the chosen path.
			Dim fpSpd As New FarPoint.Win.Spread.FpSpread
			Dim saveDialog As New SaveFileDialog
			saveDialog.DefaultExt = "xml"
			saveDialog.CheckFileExists = False
			saveDialog.InitialDirectory = CStr(UI.GetFileSaveLocation())
			saveDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
			saveDialog.Title = MultiLang.Translate("Save Data")
			' The default name is "data_" plus the current time down to the second, so repeated
			' saves suggest distinct names; the chosen folder is remembered through
			' UpdateDefaultSaveLocation.
			saveDialog.FileName = "data_" + Format(Now, "yyyyMMddHHmmss") + ".xls"
			If saveDialog.ShowDialog() = DialogResult.OK Then
				UI.UpdateDefaultSaveLocation(saveDialog.FileName)
				ExportToExcel.SaveChartDataToExcel(atd, Me.Text, fpSpd, Me.chart.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Me.chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList, 0, 6)
				' A False result from SaveExcel only shows a message; any exception in the block
				' is rethrown to the caller.
				If Not fpSpd.SaveExcel(saveDialog.FileName) Then
					MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel?"))
				End If
			End If
		Catch ex As Exception
			Throw (ex)
		End Try
	End Sub
	Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

		Try
			Dim FileLabel As String = Me.Text
			' Titles of the form "prefix | label" are cut to the part after the bar, e.g. "Asset |
			' Time" gives "Time"; any other title, including one with two bars, is used whole.
			Dim Temp As String() = FileLabel.Split("|")
			If Temp.Length = 2 Then FileLabel = Temp(1).Trim
			' The header is shown only while the image is saved and is hidden again on both the
			' normal and the error path, so the on-screen chart never keeps it.
			chart.Header.Text = FileLabel
			chart.Header.Visible = True
			_chartingRef.saveChartToFileDialog(chart, FileLabel)
			chart.Header.Visible = False
		Catch ex As Exception
			chart.Header.Visible = False
			Debug.DisplayError(ex, "")
			MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save the graph image"))
		End Try


	End Sub

	Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		print(False)
	End Sub

	Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		print(True)
	End Sub
	''' <summary>
	''' Builds the report in a fixed order: dsChartXML is cleared, chart, report and graph info rows
	''' are added, and UpdateGraphInfo then edits the GraphInfo row that AddGraphInfo just created,
	''' so it cannot run earlier. The dataset itself is created in FormInitialize.
	''' </summary>
	Private Sub print(ByVal IsPreview As Boolean)
		Dim xmlChart As C1.Win.C1Chart.C1Chart
		Dim xmlLegend As C1.Win.C1Chart.C1Chart
		Dim xmlgridNamePlate As FarPoint.Win.Spread.FpSpread
		Dim xmlRMSdata As FarPoint.Win.Spread.FpSpread

		atd.power.TD.dsChartXML.Clear()
		AddChartInfo()
		AddReportInfo()
		AddGraphInfo()
		UpdateGraphInfo()
		' The report receives the objects PrintingPreparation returns for each chart and grid
		' rather than the controls themselves; the two grids are prepared with different first
		' flags.
		xmlChart = PrintingPreparation.PrepareChart(chart)
		xmlLegend = PrintingPreparation.PrepareChart(ChartLegend)
		xmlgridNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
		xmlRMSdata = PrintingPreparation.PrepareGrid(gridRMSData, True, False)
		Report.showPowerTimeDomainReport(xmlChart, xmlLegend, xmlgridNamePlate, xmlRMSdata, atd.power.TD.dsChartXML, IsPreview)
	End Sub
	Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
	End Sub

	Private Sub Close_Click(ByVal sender As Object, ByVal e As EventArgs)
		Me.Close()
	End Sub

	Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
		Dim msgRef As Object
		Dim msg As New composeDiagnosticMsg
		Try
			msgRef = UI.getComponentRef("Messaging")

			' Set up the message so that it contains the correct information about
			' This turbine and form that was clicked upon 
			msg.AssetOrgSite = atd.com.m_AssetOrgSite
			msg.MsgTypeId = 1 ' Hard Coded, Diagnostic Comments
			msg.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
			msg.TestTypeID = atd.com.m_TestTypeId
			msg.AssetName = atd.com.m_AssetName
			msg.AssetUUID = atd.com.m_AssetUUID
			msgRef.methodInterface("composeDiagnosticMsg", msg)
		Catch ex As Exception
			' Failures are reported through Debug.DisplayError and not thrown, so the form stays
			' usable if composing fails.
			Debug.DisplayError(ex, "")
		End Try
	End Sub

	Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As EventArgs)

		' For test history entries with tech_type_id 9 the dialog is not offered; otherwise it
		' gets the refs, this form as the ISaveTestData target, atd, the parent, UI and the
		' assembly location, and its FormInitialize runs before ShowDialog.
		If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
			MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			Dim FormDialog As FormCorrectionsDialog
			FormDialog = New FormCorrectionsDialog(_refs, CType(Me, ISaveTestData))
			FormDialog.SetActiveTestData = atd
			FormDialog.SetParentForm = Me
			FormDialog.setUiRef(UI)
			FormDialog.SetAssemblyLocation = Me.assemblyLocation
			FormDialog.FormInitialize()
			FormDialog.StartPosition = FormStartPosition.CenterParent
			FormDialog.ShowDialog(Me)
		End If
	End Sub

	''' <summary>
	''' Redraws the display from atd through DisplayUpdater.UpdatePower, then marks atd's data as
	''' not saved.
	''' </summary>
	Public Sub CorrectDisplayUpdated()
		DisplayUpdater.UpdatePower(atd, 1)
		FormControlSharedMethods.setDataSaved(atd, False)
	End Sub

	Private Sub ShowPatternsMenu_Click(sender As Object, e As EventArgs)
		' The check is flipped first so the calls below use the new state: ranges 0 to 3 of the
		' primary group and 0 to 6 of the secondary group on the chart, and 0 to 9 on the legend's
		' primary group.
		changeMenuButtonCheck(CType(ShowPatternsMenu, ToolStripMenuItem))
		_chartingRef.SetPatternUse(chart, atd.power.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
		_chartingRef.SetPatternUse(chart, atd.power.TD.chGroup_Sec, 0, 6, ShowPatternsMenu.Checked, 3)
		_chartingRef.SetPatternUse(ChartLegend, atd.power.TD.chGroup_Prm, 0, 9, ShowPatternsMenu.Checked)
		chart.Refresh()
		ChartLegend.Refresh()

	End Sub

	Private Sub ShowMarkersMenu_Click(sender As Object, e As EventArgs)
		' Same pattern as ShowPatternsMenu_Click, applied to series markers instead of line
		' patterns.
		changeMenuButtonCheck(CType(ShowMarkersMenu, ToolStripMenuItem))
		_chartingRef.SetMarkerUse(chart, atd.power.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
		_chartingRef.SetMarkerUse(chart, atd.power.TD.chGroup_Sec, 0, 6, ShowMarkersMenu.Checked, 3)
		_chartingRef.SetMarkerUse(ChartLegend, atd.power.TD.chGroup_Prm, 0, 9, ShowMarkersMenu.Checked)
		chart.Refresh()
		ChartLegend.Refresh()

	End Sub

	''' <summary>
	''' Flips Checked by hand; both callers read Checked right afterwards, so this has to run before
	''' their charting calls.
	''' </summary>
	Private Sub changeMenuButtonCheck(menuitem As ToolStripMenuItem)
		With menuitem
			If .Checked Then
				.Checked = False
			Else
				.Checked = True
			End If
		End With
	End Sub

	Public WriteOnly Property setLocation() As String
		Set(ByVal Value As String)
			assemblyLocation = Value
		End Set
	End Property

	''' <summary>
	''' Stores the object the caller passes; the class header explains why each form instance needs
	''' its own.
	''' </summary>
	Public Sub setpdoRef(ByRef pdo As Object)
		_pdo = pdo
	End Sub

	Public WriteOnly Property setReportRef() As Object
		Set(value As Object)
			Me.Report = value
		End Set
	End Property

	''' <summary>
	''' atd is read by the menus, charts, grids and saving, so it has to be assigned before
	''' FormInitialize.
	''' </summary>
	Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
		Get
			Return atd
		End Get
		Set(value As ZenroLin.belmemex.emax.ActiveTestData)
			atd = value
		End Set
	End Property
	Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
		Get
			Return True
		End Get
	End Property

	Protected Overrides Sub OnGotFocus(e As EventArgs)
		' Records this form's hash code as the selected form and sets the active selection group,
		' so shared code can tell which open form has focus.
		UI.openFormData.selectedForm = GetHashCode()
		UI.activeFormSelectionGroup = Emax.name
	End Sub
	Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As EventArgs)
		SendFormToFront(atd, sender.text)
	End Sub
	Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
		FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
	End Sub

	Private Sub Form_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
		' Children are released only when the close came from Close All, which sets the flag
		' before closing.
		If atd.com.CloseAll Then FormControlSharedMethods.ReleaseChildren(atd)
	End Sub

	Public Sub showForm()
		MyBase.Show()
	End Sub

	''' <summary>
	''' Runs once after construction, with atd and assemblyLocation set. Order matters: TimeDomain
	''' draws the charts before their series are cached by index; the cache must exist before the
	''' checkboxes are set because each change runs ChgSeriesStatus; and isFormInitialize is set
	''' only after the scale combo and slider are set up, so their handlers stay idle.
	''' </summary>
	Public Function FormInitialize() As Boolean

		Try

			Spreads.defaultGridSetup(gridRMSData, FarPoint.Win.Spread.OperationMode.ReadOnly)
			initMenu()
			AddContextMenus()

			_powerGraphs.TimeDomain(chart, ChartLegend, atd)

			' Index layout relied on by ChgSeriesStatus and GetMinMaxY: primary items 0 to 2 are
			' I1 to I3; secondary items 0 to 5 are V1, V2, V3, V12, V23, V13.
			With chart.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
				cLine_I1 = .Item(0)
				cLine_I2 = .Item(1)
				cLine_I3 = .Item(2)
			End With

			With chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
				cLine_V1 = .Item(0)
				cLine_V2 = .Item(1)
				cLine_V3 = .Item(2)
				cLine_V12 = .Item(3)
				cLine_V23 = .Item(4)
				cLine_V13 = .Item(5)
			End With

			With ChartLegend.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
				cLineLegend_I1 = .Item(0)
				cLineLegend_I2 = .Item(1)
				cLineLegend_I3 = .Item(2)
			End With

			With ChartLegend.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
				cLineLegend_V1 = .Item(0)
				cLineLegend_V2 = .Item(1)
				cLineLegend_V3 = .Item(2)
				cLineLegend_V12 = .Item(3)
				cLineLegend_V23 = .Item(4)
				cLineLegend_V13 = .Item(5)
			End With
			InitializeNamePlateData()
			' Each assignment that changes a value raises CheckedChanged, which shows or hides the
			' matching series and updates the toggle buttons. V12, V23 and V13 are set True and
			' then False so a change event fires whatever their designer value, leaving them
			' hidden at start.
			chkI1.Checked = True
			chkI2.Checked = True
			chkI3.Checked = True
			chkV1.Checked = True
			chkV2.Checked = True
			chkV3.Checked = True
			chkV12.Checked = True
			chkV23.Checked = True
			chkV13.Checked = True
			chkV12.Checked = False
			chkV23.Checked = False
			chkV13.Checked = False

			cboScale.Items.Add(MultiLang.Translate("Full"))
			' Index 0 is "Full" and index i is "x 2^i", so the list runs x 2, x 4 up to x 128;
			' SetSlider, ChartZoom and ScaleIndex all use the index, e.g. index 3 means x 8.
			For i As Integer = 1 To 7
				cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
			Next
			cboScale.SelectedIndex = 0

			' Setting index 0 above raised SelectedIndexChanged, but isFormInitialize was still
			' False so no zoom ran; SetSlider sets the X axis and scroll bar up for full scale
			' instead.
			_chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

			InitgridRMSData()

			'/////// additional code to setup probes and other fields
			PanelRightVScrollOn = 0
			' Moving both scroll states from 2 to 0 arms CheckPanelRightSize and
			' CheckpanelbottomSize; resizes before this point are ignored by them.
			PanelBottomVScrollOn = 0
			lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, UI.activeSelection.dsServerProbes)
			SetReportTitle(assemblyLocation, atd.power.TD, atd)
			' The print helpers later fill the ReportInfo and GraphInfo tables of this dataset, so
			' CreateChartDataSet has to provide them.
			atd.power.TD.dsChartXML = New DataSet("powerSpectrum")

			_chartingRef.CreateChartDataSet(atd.power.TD.dsChartXML)
			isFormInitialize = True

			MultiLang.TranslateSpreadSheet(gridNamePlate)
			MultiLang.TranslateSpreadSheet(gridRMSData)
			Me.ChartLegend.Header.Text = MultiLang.Translate("Legend")
			FormId = Me.atd.power.TD.FormID(atd.com.m_TestTypeId)

			ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
			Return True

		Catch ex As Exception
			' Errors are rethrown so the caller learns the form could not be set up; True is
			' returned only when every step finished.
			Throw ex
		End Try

	End Function

	''' <summary>
	''' Called after the data in atd changes: redraws both charts, re-reads the cached series so
	''' they point at what is now drawn, reapplies the checkbox states, resets the scale to Full and
	''' refreshes the RMS grid and probe label. Any exception is swallowed, so a failure part-way
	''' leaves the display partly updated.
	''' </summary>
	Public Sub DisplayChanged()

		Try

			_powerGraphs.TimeDomain(chart, ChartLegend, atd)
			With chart.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
				cLine_I1 = .Item(0)
				cLine_I2 = .Item(1)
				cLine_I3 = .Item(2)
			End With

			With chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
				cLine_V1 = .Item(0)
				cLine_V2 = .Item(1)
				cLine_V3 = .Item(2)
				cLine_V12 = .Item(3)
				cLine_V23 = .Item(4)
				cLine_V13 = .Item(5)
			End With

			With ChartLegend.ChartGroups(atd.power.TD.chGroup_Prm).ChartData.SeriesList
				cLineLegend_I1 = .Item(0)
				cLineLegend_I2 = .Item(1)
				cLineLegend_I3 = .Item(2)
			End With

			With ChartLegend.ChartGroups(atd.power.TD.chGroup_Sec).ChartData.SeriesList
				cLineLegend_V1 = .Item(0)
				cLineLegend_V2 = .Item(1)
				cLineLegend_V3 = .Item(2)
				cLineLegend_V12 = .Item(3)
				cLineLegend_V23 = .Item(4)
				cLineLegend_V13 = .Item(5)
			End With

			setLinesToShow()

			' isFormInitialize is True by now, so if the index was not already 0 this runs the
			' zoom handler, which also stores 0 in ScaleIndex.
			cboScale.SelectedIndex = 0


			_chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

			InitgridRMSData()
			lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
			' Pushes the refreshed probe label into dsChartXML through EditChartInfo so later
			' reports match the screen.
			_chartingRef.EditChartInfo(atd.power.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

		Catch ex As Exception
		End Try
	End Sub

	Private Sub setLinesToShow()
		' Reapplies every checkbox's current state to the freshly cached series; ChgSeriesStatus
		' only reads Checked, so the boxes are not changed and no CheckedChanged fires.
		Dim CheckBoxs As CheckBox() = New CheckBox() {chkI1, chkI2, chkI3, chkV1, chkV2, chkV3, chkV12, chkV13, chkV23}
		Dim cnt As Short
		For cnt = 0 To CheckBoxs.GetUpperBound(0)
			ChgSeriesStatus(CheckBoxs(cnt))
			ChgSeriesStatus(CheckBoxs(cnt))
		Next cnt
	End Sub

	Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged
		' Ignored until FormInitialize completes; afterwards zooms the primary group's X axis to
		' the chosen factor and remembers the index in atd.power.TD.ScaleIndex.
		If isFormInitialize Then
			_chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
			atd.power.TD.ScaleIndex = CShort(sender.SelectedIndex)

		End If
	End Sub

	Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollHChart.ValueChanged
		' Pans the zoomed X axis to the scroll bar position; idle until initialisation ends.
		If isFormInitialize Then
			_chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.TD.chGroup_Prm), ScrollHChart)
		End If
	End Sub

	''' <summary>
	''' All twelve toggle buttons route to PhaseSelection, which decides the target boxes and the
	''' on/off value from the button's name.
	''' </summary>
	Private Sub cmdToggleIOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdToggleIOff.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdToggleIOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdToggleIOn.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdToggleVOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdToggleVOff.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdToggleVOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdToggleVOn.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdToggleVVOff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdToggleVVOff.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdToggleVVOn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdToggleVVOn.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdTogglePhase1Off_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTogglePhase1Off.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdTogglePhase1On_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTogglePhase1On.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdTogglePhase2Off_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTogglePhase2Off.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdTogglePhase2On_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTogglePhase2On.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdTogglePhase3Off_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTogglePhase3Off.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	Private Sub cmdTogglePhase3On_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdTogglePhase3On.Click
		PhaseSelection(CType(sender, Control))
	End Sub

	''' <summary>
	''' Each checkbox handler passes itself to ChgSeriesStatus, which maps the checkbox name to its
	''' series.
	''' </summary>
	Private Sub chkI3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI3.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkI1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI1.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkI2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkI2.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkV1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkV1.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkV2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkV2.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkV3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkV3.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkV12_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkV12.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkV23_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkV23.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub chkV13_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkV13.CheckedChanged
		ChgSeriesStatus(CType(sender, CheckBox))
	End Sub

	Private Sub PhaseSelection(ByVal c As Control)
		' Visibility comes from the name alone: a name containing "off" in any case hides, every
		' other name shows, and the Select below matches exact names, so renaming a button changes
		' or breaks what it does.
		Dim vis As Boolean = True
		If c.Name.ToLower.Contains("off") Then vis = False

		' Checked raises CheckedChanged only when the value actually changes, so boxes already in
		' the target state are left alone; each changed box goes through ChgSeriesStatus.
		Select Case c.Name
			Case "cmdToggleIOff", "cmdToggleIOn"
				chkI1.Checked = vis
				chkI2.Checked = vis
				chkI3.Checked = vis
			Case "cmdToggleVOff", "cmdToggleVOn"
				chkV1.Checked = vis
				chkV2.Checked = vis
				chkV3.Checked = vis
			Case "cmdToggleVVOff", "cmdToggleVVOn"
				chkV12.Checked = vis
				chkV23.Checked = vis
				chkV13.Checked = vis
			' Phase buttons cut across the groups: phase 1 covers I1, V1 and V12, phase 2 covers
			' I2, V2 and V23, phase 3 covers I3, V3 and V13; cmdButtonDisplay checks the same
			' triples.
			Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
				chkI1.Checked = vis
				chkV1.Checked = vis
				chkV12.Checked = vis
			Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
				chkI2.Checked = vis
				chkV2.Checked = vis
				chkV23.Checked = vis
			Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
				chkI3.Checked = vis
				chkV3.Checked = vis
				chkV13.Checked = vis
		End Select
	End Sub

	Private Sub ChgSeriesStatus(ByVal c As CheckBox)
		Dim isVisable As Boolean = c.Checked
		' Hide is the default and becomes Show when the box is checked; the main chart series
		' switches Display while the legend series only switches its legend entry.
		Dim vis As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide

		If isVisable Then vis = C1.Win.C1Chart.SeriesDisplayEnum.Show
		Select Case c.Name
			Case "chkI1"
				cLine_I1.Display = vis
				cLineLegend_I1.LegendEntry = isVisable
			Case "chkI2"
				cLine_I2.Display = vis
				cLineLegend_I2.LegendEntry = isVisable
			Case "chkI3"
				cLine_I3.Display = vis
				cLineLegend_I3.LegendEntry = isVisable
			Case "chkV1"
				cLine_V1.Display = vis
				cLineLegend_V1.LegendEntry = isVisable
			Case "chkV2"
				cLine_V2.Display = vis
				cLineLegend_V2.LegendEntry = isVisable
			Case "chkV3"
				cLine_V3.Display = vis
				cLineLegend_V3.LegendEntry = isVisable
			Case "chkV12"
				cLine_V12.Display = vis
				cLineLegend_V12.LegendEntry = isVisable
			Case "chkV23"
				cLine_V23.Display = vis
				cLineLegend_V23.LegendEntry = isVisable
			Case "chkV13"
				cLine_V13.Display = vis
				cLineLegend_V13.LegendEntry = isVisable
			' An unknown checkbox name leaves everything untouched and skips the button update.
			Case Else
				Exit Sub
		End Select
		cmdButtonDisplay(c.Name)
	End Sub

	''' <summary>
	''' Recomputes the enabled state of the two toggle pairs containing the changed box: first its
	''' group (I, V or VV), then its phase. Val of a checked Boolean is -1 and of an unchecked one
	''' 0, so three boxes sum from -3 (all checked: only Off enabled) to 0 (none checked: only On
	''' enabled); any mix, such as -2, enables both.
	''' </summary>
	Private Sub cmdButtonDisplay(ByVal name As String)
		Dim dCount As Integer
		Dim vMin, vMax As Single

		Select Case name
			Case "chkI1", "chkI2", "chkI3"
				dCount = CInt(Val(chkI1.Checked) + Val(chkI2.Checked) + Val(chkI3.Checked))
				If dCount = -3 Then
					cmdToggleIOff.Enabled = True
					cmdToggleIOn.Enabled = False
				ElseIf dCount = 0 Then
					cmdToggleIOff.Enabled = False
					cmdToggleIOn.Enabled = True
				Else
					cmdToggleIOff.Enabled = True
					cmdToggleIOn.Enabled = True
				End If
			Case "chkV1", "chkV2", "chkV3"
				dCount = CInt(Val(chkV1.Checked) + Val(chkV2.Checked) + Val(chkV3.Checked))
				If dCount = -3 Then
					cmdToggleVOff.Enabled = True
					cmdToggleVOn.Enabled = False
				ElseIf dCount = 0 Then
					cmdToggleVOff.Enabled = False
					cmdToggleVOn.Enabled = True
				Else
					cmdToggleVOff.Enabled = True
					cmdToggleVOn.Enabled = True
				End If
			Case "chkV12", "chkV23", "chkV13"
				dCount = CInt(Val(chkV12.Checked) + Val(chkV23.Checked) + Val(chkV13.Checked))
				If dCount = -3 Then
					cmdToggleVVOff.Enabled = True
					cmdToggleVVOn.Enabled = False
				ElseIf dCount = 0 Then
					cmdToggleVVOff.Enabled = False
					cmdToggleVVOn.Enabled = True
				Else
					cmdToggleVVOff.Enabled = True
					cmdToggleVVOn.Enabled = True
				End If
		End Select

		Select Case name
			Case "chkI1", "chkV1", "chkV12"
				dCount = CInt(Val(chkI1.Checked) + Val(chkV1.Checked) + Val(chkV12.Checked))
				If dCount = -3 Then
					cmdTogglePhase1Off.Enabled = True
					cmdTogglePhase1On.Enabled = False
				ElseIf dCount = 0 Then
					cmdTogglePhase1Off.Enabled = False
					cmdTogglePhase1On.Enabled = True
				Else
					cmdTogglePhase1Off.Enabled = True
					cmdTogglePhase1On.Enabled = True
				End If
			Case "chkI2", "chkV2", "chkV23"
				dCount = CInt(Val(chkI2.Checked) + Val(chkV2.Checked) + Val(chkV23.Checked))
				If dCount = -3 Then
					cmdTogglePhase2Off.Enabled = True
					cmdTogglePhase2On.Enabled = False
				ElseIf dCount = 0 Then
					cmdTogglePhase2Off.Enabled = False
					cmdTogglePhase2On.Enabled = True
				Else
					cmdTogglePhase2Off.Enabled = True
					cmdTogglePhase2On.Enabled = True
				End If
			Case "chkI3", "chkV3", "chkV13"
				dCount = CInt(Val(chkI3.Checked) + Val(chkV3.Checked) + Val(chkV13.Checked))
				If dCount = -3 Then
					cmdTogglePhase3Off.Enabled = True
					cmdTogglePhase3On.Enabled = False
				ElseIf dCount = 0 Then
					cmdTogglePhase3Off.Enabled = False
					cmdTogglePhase3On.Enabled = True
				Else
					cmdTogglePhase3Off.Enabled = True
					cmdTogglePhase3On.Enabled = True
				End If
		End Select

		Select Case name
			Case "chkV1", "chkV12", "chkV2", "chkV23", "chkV3", "chkV13"

				' Only voltage boxes rescale AxisY2: the range of the visible secondary series is
				' found and the axis centred on zero from it. With no visible voltage series both
				' limits stay 0 and the axis is left as it was.
				GetMinMaxY(chart.ChartGroups(atd.power.TD.chGroup_Sec).ChartData, vMax, vMin)
				If vMin = 0 And vMax = 0 Then Exit Sub
				_chartingRef.CenterAxisOnZero(chart.ChartArea.AxisY2, vMax, vMin)

		End Select

	End Sub

	Private Sub GetMinMaxY(ByRef cd As C1.Win.C1Chart.ChartData, ByRef max As Single, ByRef min As Single)
		'Function Returns max an min DisPlay Area.
		Dim Ser As Short
		' Scans secondary items 0 to 5, so cd must hold at least six series, and keeps the
		' extremes of those shown. Zero doubles as "not set yet": maxima 0 then 5 give 5, minima
		' -4 then 3 give -4. If nothing is shown, both stay 0.
		min = 0
		max = 0
		For Ser = 0 To 5
			If cd.SeriesList.Item(Ser).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show Then
				If max = 0 Then
					max = cd.SeriesList.Item(Ser).MaxY
				ElseIf max < cd.SeriesList.Item(Ser).MaxY Then
					max = cd.SeriesList.Item(Ser).MaxY
				End If
				If min = 0 Then
					min = cd.SeriesList.Item(Ser).MinY
				ElseIf min > cd.SeriesList.Item(Ser).MinY Then
					min = cd.SeriesList.Item(Ser).MinY
				End If
			End If
		Next Ser
	End Sub

	Private Sub cmdExit_Click(ByVal sender As Object, ByVal e As EventArgs)
		Me.Close()
	End Sub

	Private Sub InitializeNamePlateData()
		Try
			Dim pnl As Panel

			pnl = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, Nothing, True, atd.com.m_AssetSummayPanel)
			' The grid is taken as the first control of the panel CreateNamePlatePanel returns and
			' kept in gridNamePlate for translation and printing.
			gridNamePlate = pnl.Controls(0)
			PanelNamePlate.Controls.Add(pnl)
			pnl.Dock = DockStyle.Fill

		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Private Sub InitgridRMSData()
		Dim sheet As SheetView
		sheet = gridRMSData.ActiveSheet

		' Column 1 of rows 1 to 3 gets the m_CurrentTotRMS values, rows 4 to 6 m_VoltLtNTotRMS and
		' rows 7 to 9 m_VoltLtLTotRMS, each picked by atd.com.vType; with "#.00", 0.5 shows as
		' ".50" and 12.3 as "12.30".
		sheet.Cells(1, 1).Text = Format(atd.power.TD.m_CurrentTotRMS1(atd.com.vType), "#.00")
		sheet.Cells(2, 1).Text = Format(atd.power.TD.m_CurrentTotRMS2(atd.com.vType), "#.00")
		sheet.Cells(3, 1).Text = Format(atd.power.TD.m_CurrentTotRMS3(atd.com.vType), "#.00")
		sheet.Cells(4, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS1(atd.com.vType), "#.00")
		sheet.Cells(5, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS2(atd.com.vType), "#.00")
		sheet.Cells(6, 1).Text = Format(atd.power.TD.m_VoltLtNTotRMS3(atd.com.vType), "#.00")
		sheet.Cells(7, 1).Text = Format(atd.power.TD.m_VoltLtLTotRMS1(atd.com.vType), "#.00")
		sheet.Cells(8, 1).Text = Format(atd.power.TD.m_VoltLtLTotRMS2(atd.com.vType), "#.00")
		sheet.Cells(9, 1).Text = Format(atd.power.TD.m_VoltLtLTotRMS3(atd.com.vType), "#.00")

	End Sub

	Private Sub PanelRight_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PanelRight.Resize
		' Skips the check when the resize was caused by CheckPanelRightSize changing the width.
		If ChangingPanelRightSize Then Exit Sub
		CheckPanelRightSize()
	End Sub

	Private Sub CheckPanelRightSize()
		Dim PanelHeight As Integer
		Dim ObjectHeights As Integer
		Dim cnt As Integer
		Dim NewWidth As Integer
		Try
			'totally long way of checking if the control has any controls embedded inside it.
			'once it starts getting a vertical scrollbar we don't seem to able to get
			'consistent results of its height.

			PanelHeight = 0
			ObjectHeights = 0

			'check height of all objects
			For cnt = 0 To PanelRight.Controls.Count - 1
				' Heights are added without regard to position, so the total assumes the child
				' controls sit one above another.
				ObjectHeights = ObjectHeights + PanelRight.Controls(cnt).Height
			Next cnt

			'check height pf panel (available) and reduce by two border thicknesses
			PanelHeight = PanelRight.Height - CInt(PanelRight.DockPadding.Top) - CInt(PanelRight.DockPadding.Bottom)

			PanelHeight -= 1

			' Scrolling turns on when content exceeds the usable height less one more pixel, and
			' off only when the usable height exceeds the content; the 0/1 state stops repeated
			' toggles. Example: height 300 with padding 4 and 4 leaves 291; content of 295 turns
			' scrolling on and widens by 18; at height 320 (311 usable) it turns off and narrows
			' by 18.
			If (PanelHeight - 1) < ObjectHeights And PanelRightVScrollOn = 0 Then
				'object height is greater than panel height
				'so add vertical bar so we can see everything
				PanelRightVScrollOn = 1
				NewWidth = PanelRight.Width + 18
				PanelRight.AutoScroll = True
				ChangingPanelRightSize = True

			ElseIf PanelHeight > ObjectHeights And PanelRightVScrollOn = 1 Then
				'vertical bar on and object heigt is less than panel height then
				'turn vertical bar off.
				PanelRightVScrollOn = 0
				NewWidth = PanelRight.Width - 18
				PanelRight.AutoScroll = False
				ChangingPanelRightSize = True

			End If
			' The flag stays set while Width is assigned, so the Resize raised by that assignment
			' returns early; it is cleared right after.
			If ChangingPanelRightSize Then
				PanelRight.Width = NewWidth
				ChangingPanelRightSize = False
			End If

		Catch ex As Exception
			Throw ex
		End Try

	End Sub

	Private Sub PanelBottom_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PanelBottom.Resize

		' Skips the check when the resize came from CheckpanelbottomSize changing the height.
		If ChangingPanelBottomSize Then Exit Sub

		CheckpanelbottomSize()

	End Sub

	''' <summary>
	''' Mirror of CheckPanelRightSize in the other direction: child widths are summed side by side,
	''' and the panel's height grows or shrinks by 18 when scrolling is switched on or off.
	''' </summary>
	Private Sub CheckpanelbottomSize()
		Dim PanelWidth As Integer
		Dim ObjectWidths As Integer
		Dim cnt As Integer
		Dim NewHeight As Integer
		Try

			'totally long way of checking if the control has any controls embedded inside it.
			'once it starts getting a vertical scrollbar we don't seem to able to get
			'consistent results of its height.

			PanelWidth = 0
			ObjectWidths = 0

			'chect width of all objects
			For cnt = 0 To PanelBottom.Controls.Count - 1
				ObjectWidths = ObjectWidths + PanelBottom.Controls(cnt).Width
			Next cnt

			'check width pf panel (available) and reduce by two border thicknesses
			PanelWidth = PanelBottom.Width - CInt(PanelBottom.DockPadding.Left) - CInt(PanelBottom.DockPadding.Right)

			PanelWidth -= 1

			If (PanelWidth - 1) < ObjectWidths And PanelBottomVScrollOn = 0 Then
				'object height is greater than panel height
				'so add vertical bar so we can see everything
				PanelBottomVScrollOn = 1
				NewHeight = PanelBottom.Height + 18
				PanelBottom.AutoScroll = True
				ChangingPanelBottomSize = True

			ElseIf PanelWidth > ObjectWidths And PanelBottomVScrollOn = 1 Then
				'vertical bar on and object heigt is less than panel height then
				'turn vertical bar off.
				PanelBottomVScrollOn = 0
				NewHeight = PanelBottom.Height - 18
				PanelBottom.AutoScroll = False
				ChangingPanelBottomSize = True

			End If
			If ChangingPanelBottomSize Then
				PanelBottom.Height = NewHeight
				ChangingPanelBottomSize = False
			End If

		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Private Sub AddReportInfo()
		Try
			' Adds seven Name/Display_Name/Value rows to ReportInfo, with display names from row 0
			' of the report's DataAnalysis_Header table. Any exception is swallowed, so a missing
			' table or column leaves only the rows added before it.
			Dim reportInfoTable As DataTable = atd.power.TD.dsChartXML.Tables("ReportInfo")
			Dim newRow As DataRow
			Dim ds As DataSet = Report.getReportLabelDef

			newRow = reportInfoTable.NewRow

			newRow("Name") = "Title"
			newRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("Title")
			Dim titleHeader As String = ReportTitle.Generate(assemblyLocation, atd.power.TD.FormID(atd.com.m_TestTypeId), "ShortTitle")
			' The title value joins the short title with the asset name and the display test time,
			' e.g. "ShortTitle (Asset - time)".
			newRow("Value") = titleHeader & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
			reportInfoTable.Rows.Add(newRow)

			newRow = reportInfoTable.NewRow
			newRow("Name") = "TestName"
			newRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("TestName")
			newRow("Value") = ReportTitle.Generate(assemblyLocation, atd.power.TD.FormID(atd.com.m_TestTypeId), "FullTitle")
			reportInfoTable.Rows.Add(newRow)

			newRow = reportInfoTable.NewRow
			newRow("Name") = "Reporter"
			newRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("Reporter")
			newRow("Value") = atd.com.m_AgentName
			reportInfoTable.Rows.Add(newRow)

			newRow = reportInfoTable.NewRow
			newRow("Name") = "CreatedDate"
			newRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
			' The created date is today's date in month/day/year form, separate from the test date
			' added below.
			newRow("Value") = Format(Now(), "MM/dd/yyyy")
			reportInfoTable.Rows.Add(newRow)

			newRow = reportInfoTable.NewRow
			newRow("Name") = "TestDate"
			newRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("TestDate")
			newRow("Value") = atd.com.m_GMTDisplayTestDateTime
			reportInfoTable.Rows.Add(newRow)

			newRow = reportInfoTable.NewRow
			newRow("Name") = "AssetName"
			newRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("AssetName")
			newRow("Value") = atd.com.m_AssetName
			reportInfoTable.Rows.Add(newRow)

			newRow = reportInfoTable.NewRow
			newRow("Name") = "AssetLocation"
			newRow("Display_Name") = ds.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
			newRow("Value") = atd.com.m_AssetLocation
			reportInfoTable.Rows.Add(newRow)

		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Adds the probe row and a health level row. A known health level (ID other than -1) is
	''' written with its name and colour; otherwise the control's HealthLevelID is written with the
	''' same True flag as the probe row. Errors are swallowed.
	''' </summary>
	Private Sub AddChartInfo()
		Try
			'add equipment three main pieces of information to the powerSpectrum.chart file
			_chartingRef.AddChartInfo(atd.power.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
			If atd.com.m_HealthLevelID <> -1 Then
				_chartingRef.AddChartInfo(atd.power.TD.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
			Else
				_chartingRef.AddChartInfo(atd.power.TD.dsChartXML, MultiLang.Translate("Health Level"), ConditionCodeControl1.HealthLevelID, "", True)
			End If
		Catch ex As Exception

		End Try
	End Sub

	Private Sub AddGraphInfo()
		Try
			Dim graphInfoTable As DataTable = atd.power.TD.dsChartXML.Tables("GraphInfo")
			Dim newRow As DataRow
			Dim ds As DataSet = Report.getReportLabelDef

			' Exactly one GraphInfo row is added; UpdateGraphInfo later writes its Scale through
			' Rows(0), so this row has to be the first.
			newRow = graphInfoTable.NewRow
			newRow("ShowGraph") = "True"
			newRow("Name") = MultiLang.Translate("Voltage and Current FFT")
			newRow("Type") = "XYPlot"
			newRow("Displayed_Data") = ""
			newRow("Scale_Display_Name") = ds.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
			newRow("Scale") = ""
			graphInfoTable.Rows.Add(newRow)

		Catch ex As Exception

		End Try

	End Sub

	Private Sub UpdateGraphInfo()
		Try
			Dim graphInfoTable As DataTable = atd.power.TD.dsChartXML.Tables("GraphInfo")

			' Full scale (index 0) is written as an empty Scale; any zoom writes the combo text,
			' e.g. "x 4" for index 2.
			If Me.cboScale.SelectedIndex = 0 Then
				graphInfoTable.Rows(0)("Scale") = ""
			Else
				graphInfoTable.Rows(0)("Scale") = Me.cboScale.SelectedItem
			End If

		Catch ex As Exception

		End Try

	End Sub

	Public Sub AddContextMenus()

		Try

			ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
			ctxtMenuShowGraphOnly.Checked = False
			ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
			ctxtMenuShowAll.Checked = True
			' Show All starts checked, matching the visible panels; MenuShowAll and
			' MenuShowGraphOnly test these checks so the same mode is never applied twice.
			showGraphMenu = New System.Windows.Forms.ContextMenu
			showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
			showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
			Me.ContextMenu = showGraphMenu

		Catch ex As Exception
			Throw ex
		End Try
	End Sub

	Public Overrides Sub MenuShowAll()
		' Returns if already in full view, otherwise restores the three panels and grows the form
		' by their sizes. Example: a 700 by 500 graph-only form with a 200-wide right panel and
		' top and bottom panels of 60 and 90 grows back to 900 by 650.
		If ctxtMenuShowAll.Checked Then Exit Sub

		PanelTop.Visible = True
		PanelBottom.Visible = True
		PanelRight.Visible = True
		ctxtMenuShowGraphOnly.Checked = False
		ctxtMenuShowAll.Checked = True
		Me.Width = Me.Width + PanelRight.Width
		Me.Height = Me.Height + (PanelTop.Height + PanelBottom.Height)
	End Sub
	Public Overrides Sub MenuShowGraphOnly()
		' Hides the top, bottom and right panels and shrinks the form by their sizes so the chart
		' keeps about its size; the early return keeps a second click from shrinking it again.
		If ctxtMenuShowGraphOnly.Checked Then Exit Sub

		PanelTop.Visible = False
		PanelBottom.Visible = False
		PanelRight.Visible = False
		ctxtMenuShowGraphOnly.Checked = True
		ctxtMenuShowAll.Checked = False
		Me.Width = Me.Width - PanelRight.Width
		Me.Height = Me.Height - (PanelTop.Height + PanelBottom.Height)
	End Sub

	Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxtMenuShowAll.Click
		MenuShowAll()
	End Sub

	Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
		MenuShowGraphOnly()
	End Sub

	Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
		BringToFront()
	End Sub

	Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
		BringToFront()
	End Sub

	Private Sub chart_MouseMove(sender As Object, e As MouseEventArgs) Handles chart.MouseMove
		' A drag starts only while the left button is held, and then only if Ctrl is the sole
		' modifier or the pointer is over the data area; the form's FormID is passed twice, along
		' with the current scale index.
		If e.Button = MouseButtons.Left _
		 Then 'here is no sence to drag nothing if left button has not been pressed but IS in BC
			If (ModifierKeys = Keys.Control) Or (chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.DataArea) Then
				FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.power.TD.FormID(atd.com.m_TestTypeId), atd.power.TD.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
			End If
		End If
	End Sub

	Private Sub MoveCursor(ByVal Direction As String)
		Try
			' Up and down are accepted but do nothing; left and right move the marker on the V1
			' series one step along X within the primary group. Exceptions are ignored.
			Dim Dire = Direction.ToLower
			Select Case Dire
				Case "up"
				Case "down"
				Case "left"
					_chartingRef.MoveMarkerBy(chart, cLine_V1, atd.power.TD.chGroup_Prm, "X", -1)
				Case "right"
					_chartingRef.MoveMarkerBy(chart, cLine_V1, atd.power.TD.chGroup_Prm, "X", 1)
			End Select
		Catch ex As Exception
		End Try
	End Sub

	Private Sub FormPowerTimeDomain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim L, R As Keys
		L = MoveCursorLeftKey
		R = MoveCursortRightKey
		' Only the two configured cursor keys are handled; marking them Handled stops further
		' processing of them, while every other key passes through untouched.
		If e.KeyCode = R Or e.KeyCode = L Then
			e.Handled = True
			If e.KeyCode = R Then
				MoveCursor("right")
			ElseIf e.KeyCode = L Then
				MoveCursor("left")
			End If
		End If
	End Sub

	Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
		' Saves through a SavePowerData built from atd and reports True; this is the ISaveTestData
		' method used by the menu and by the corrections dialog.
		SaveTest(New SavePowerData(atd))
		Return True
	End Function

	Private Sub FormPowerTimeDomain_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
		' Only changes of WindowState matter; plain resizes within one state are ignored.
		If Me.WindowState <> LastWindowState Then
			' Going from Normal to Maximized saves the current tick units of the X, Y and Y2 axes.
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

			' Going back from Maximized to Normal writes the saved units back, turns automatic
			' major, minor and origin on again for all three axes and redraws. Moves to or from
			' Minimized only update LastWindowState.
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

			' Recorded last, so the next change is compared against this state.
			LastWindowState = Me.WindowState
		End If

	End Sub
End Class
