' Shows a time-domain chart of three current series, a legend chart and a five-row RMS grid for
' one test's data, with File, Edit, View, Options and Windows menus around them. The constructor
' only stores references; FormInitialize must run next, because it runs RotEval.CalcTimeDomain,
' draws both charts through RotorEvaluationGraphs, fills the grid and creates
' atd.RotEval.TD.dsChartXML. After the data is corrected, DisplayChanged redraws from the same
' shared atd.RotEval.TD values. isFormInitialize keeps the scroll and zoom handlers idle until
' setup ends. Option Strict Off permits the late-bound calls on the Object-typed references for
' UI, Report and charting.
Option Strict Off
Option Explicit On
Imports belmemex.util
Imports Emax.belmemex.emax.calculations

Public Class RotorEvalTimeDomainForm
	Implements ISaveTestData
	Implements ZenroLin.Simplified.IFormStackable

	''' <summary>
	''' Set True only at the end of a successful FormInitialize; ScrollHChart_ValueChanged and
	''' CboScale_SelectedIndexChanged do nothing until then, so control values set during setup do
	''' not trigger zooming.
	''' </summary>
	Public isFormInitialize As Boolean
	Private _rotEval As RotEval
	Private _refs As ReferenceObjects
	Private _rotEvalGraphs As RotorEvaluationGraphs
	''' <summary>
	''' Stored by setpdoRef; no code in this class reads it.
	''' </summary>
	Private _pdo As Object
	''' <summary>
	''' Late-bound report component set through setReportRef; AddReportInfo and AddGraphInfo call
	''' getReportLabelDef on it, so it must be set before either runs.
	''' </summary>
	Private Report As Object
	Private _chartingRef As Object
	Friend assemblyLocation As String
	''' <summary>
	''' References to the first three series of chart group chGroup_Prm in the main chart. They are
	''' captured after each redraw so ChgSeriesStatus can show or hide a series.
	''' </summary>
	Private cLineChart_I1 As C1.Win.C1Chart.ChartDataSeries
	Private cLineChart_I2 As C1.Win.C1Chart.ChartDataSeries
	Private cLineChart_I3 As C1.Win.C1Chart.ChartDataSeries
	''' <summary>
	''' The matching series in the legend chart, whose LegendEntry follows the same checkbox as the
	''' main-chart series.
	''' </summary>
	Private cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries
	Private cLinelegend_I2 As C1.Win.C1Chart.ChartDataSeries
	Private cLinelegend_I3 As C1.Win.C1Chart.ChartDataSeries
	Public SaveTestDataMenu As ToolStripMenuItem
	Public SaveChangedDataMenu As ToolStripMenuItem
	Private ShowPatternsMenu As ToolStripMenuItem
	Private ShowMarkersMenu As ToolStripMenuItem
	''' <summary>
	''' Built by initMenu and added to Controls, so its items stay on the form.
	''' </summary>
	Dim menuBar As New MenuStrip
	Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem
	Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
	Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
	Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

	''' <summary>
	''' atd is stored before InitializeComponent, and refs before RotorEvaluationGraphs is created,
	''' because that object receives _refs.
	''' </summary>
	Public Sub New(ByRef atd As ZenroLin.belmemex.emax.ActiveTestData, ByRef refs As ReferenceObjects)
		MyBase.New(refs)
		_refs = refs
		Me.atd = atd
		InitializeComponent()
		_rotEvalGraphs = New RotorEvaluationGraphs(_refs)
		_chartingRef = _refs.GetComponentRef("Charting")
	End Sub

	Private ReadOnly Property UI() As Object
		Get
			Return _refs.UI
		End Get
	End Property

	Public WriteOnly Property setLocation() As String
		Set(Value As String)
			assemblyLocation = Value
		End Set
	End Property

	Public Sub setpdoRef(ByRef pdo As Object)
		Me._pdo = pdo
	End Sub

	Public WriteOnly Property setReportRef() As Object
		Set(Value As Object)
			Report = Value
		End Set
	End Property

	Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
		Get
			Return atd
		End Get
		Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
			atd = Value
		End Set
	End Property

	''' <summary>
	''' Always True, so resizing to the graph alone is always allowed for this form.
	''' </summary>
	Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
		Get
			Return True
		End Get
	End Property

	''' <summary>
	''' Records this form's hash code as the selected form and sets the selection group to Emax.name
	''' on the shared UI object whenever the form gains focus.
	''' </summary>
	Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
		'***** Set selected form TAG for selection group
		UI.openFormData.selectedForm = Me.GetHashCode

		'***** Set selection group for forms
		UI.activeFormSelectionGroup = Emax.name
	End Sub

	''' <summary>
	''' Builds the whole menu bar in order, because later steps rely on earlier items: the save
	''' items exist before isSaveDataEnabled runs, ViewMenu before the view buttons are built,
	''' BaselineMenu before CreateSetBaseLineMenu, and the Windows menu before AddWindowItemToAll.
	''' </summary>
	Private Sub initMenu()
		'-- Add the File Menu Header --------------------------------------------
		Dim FileMenu As ToolStripMenuItem
		FileMenu = CType(menuBar.Items.Add("&" & MultiLang.Translate("File")), ToolStripMenuItem)

		' -- Add the Save SaveChartData Menu Item -------------------------------
		Dim saveChartDataAsMenu As ToolStripMenuItem
		' Shortcut keys: Ctrl+Shift+S here, Ctrl+S for test data, Ctrl+Alt+S for changed data,
		' Ctrl+X for Close and Ctrl+Shift+X for Close All.
		saveChartDataAsMenu = New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, New EventHandler(AddressOf saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)

		' -- Add the Save Test Data Menu Item -------------------------------
		Me.SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, New EventHandler(AddressOf SaveTestDataMenu_Click), Keys.Control Or Keys.S)

		' -- Add the Save Changed Data Menu Item -------------------------------
		Me.SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, New EventHandler(AddressOf SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)

		' -- Add the Save Bitmap Menu Item -------------------------------------
		Dim saveBitmapMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf saveBitmapMenu_Click))

		' -- Add the Print Preview Menu Item ------------------------------
		Dim printPreviewMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf printPreviewMenu_Click))

		' -- Add the Print Menu Item ------------------------------
		Dim printMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf printMenu_Click))

		'-- close menu item ------------------------------------------------------
		Dim closeMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, New EventHandler(AddressOf closeMenu_Click), Keys.Control Or Keys.X)
		'-- closeAll menu item ------------------------------------------------------
		Dim closeAllMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, New EventHandler(AddressOf closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)

		'-- Add File menu items to the file menu -----------------------------
		With FileMenu.DropDownItems
			.Add(Me.SaveTestDataMenu)
			.Add(Me.SaveChangedDataMenu)
			.Add(saveChartDataAsMenu)
			.Add(saveBitmapMenu)
			.Add(New ToolStripSeparator())
			.Add(printPreviewMenu)
			.Add(printMenu)
			.Add(New ToolStripSeparator())
			.Add(closeMenu)
			.Add(closeAllMenu)
		End With

		' Runs only after both save items are created and added to the File menu, since it
		' receives this form.
		FormControlSharedMethods.isSaveDataEnabled(Me, atd)

		'-- Add Edit Menu Header -----------------------------------------------
		Dim EditMenu As ToolStripMenuItem
		EditMenu = CType(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)
		'-- Add the Notes button -----------------------------------------------
		Dim composeNewMessageMenu As ToolStripMenuItem
		composeNewMessageMenu = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf NotesMenu_Click), Keys.Control Or Keys.M)

		'-- Add items to the edit menu  --------------------------------------
		With EditMenu.DropDownItems
			.Add(composeNewMessageMenu)
		End With

		'-- Add the ViewMenu -------------------------------
		Me.ViewMenu = CType(menuBar.Items.Add(MultiLang.Translate("View")), ToolStripMenuItem)

		' -- Add the View screens menu ------------------------------
		FormControlGuiGeneration.buildFormViewMenuButtons(Me, Me.atd, atd.com.controlDefTestName, CType(atd.RotEval.TD, ZenroLin.belmemex.emax.ResultsBaseClass).FormID(atd.com.m_TestTypeId))

		'-- Add the Options Menu -------------------------------
		Dim OptionsMenu As ToolStripMenuItem
		OptionsMenu = CType(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)

		Dim CorrectDisplayedDataMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, New EventHandler(AddressOf CorrectDisplayedDataMenu_click))

		'-- add the view menu options -----------------------------------------
		With OptionsMenu.DropDownItems
			.Add((CorrectDisplayedDataMenu))
			.Add(New ToolStripSeparator())
		End With

		' -- Add the BaseLine Menu item menu --------------------------------------
		Me.BaselineMenu = CType(OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)

		' Fills the Base Line submenu, which must already be assigned to BaselineMenu.
		CreateSetBaseLineMenu(Me, atd)

		Dim GraphLineStyleMenu As ToolStripMenuItem
		' Add(String) returns a ToolStripItem; Option Strict Off allows it to be assigned to a
		' ToolStripMenuItem variable without a cast.
		GraphLineStyleMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style"))
		With GraphLineStyleMenu
			Me.ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, New EventHandler(AddressOf ShowPatternsMenu_Click))
			Me.ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, New EventHandler(AddressOf ShowMarkersMenu_Click))
			.DropDownItems.Add(ShowPatternsMenu)
			.DropDownItems.Add(ShowMarkersMenu)
		End With

		'-- add the windows menu --------------------------------------------
		menuBar.Items.Add(WindowsMenu)
		' Uses the same form ID as the view buttons, from atd.RotEval.TD.FormID for the current
		' test type.
		AddWindowItemToAll(Me, atd, CType(atd.RotEval.TD, ZenroLin.belmemex.emax.ResultsBaseClass).FormID(atd.com.m_TestTypeId))

		'-- Set Menu Bar Element -----------------------------------------
		Me.Controls.Add(menuBar)
		Me.MainMenuStrip = menuBar
		Me.MainMenuStrip = New MenuStrip
	End Sub

	''' <summary>
	''' Refreshes the rotor evaluation display through DisplayUpdater using the current
	''' isFormInitialize value, then marks the test data as not saved so that later saves include
	''' the correction.
	''' </summary>
	Public Sub CorrectDisplayUpdated()
		DisplayUpdater.UpdateRotEval(atd, isFormInitialize, 1)
		FormControlSharedMethods.setDataSaved(atd, False)
	End Sub

	Public Sub showForm()
		MyBase.Show()
	End Sub

	''' <summary>
	''' Returns True only when every step finishes. If CalcTimeDomain reports False, the function
	''' returns False at once. An exception is shown through Debug.DisplayError and leaves the
	''' result at Boolean's default False, with isFormInitialize still False.
	''' </summary>
	Public Function FormInitialize() As Boolean
		Try
			Dim chgDataSeriesC As C1.Win.C1Chart.ChartDataSeriesCollection

			Spreads.defaultGridSetup(Me.gridRMS, FarPoint.Win.Spread.OperationMode.ReadOnly)
			_chartingRef = UI.getComponentRef("Charting")

			_rotEval = New RotEval(Me._refs, atd)
			If _rotEval.CalcTimeDomain(1) = False Then
				FormInitialize = False
				Exit Function
			End If
			' Draws the main and legend charts from atd.RotEval. The series lookups below rely on
			' group chGroup_Prm holding at least three series after this call.
			_rotEvalGraphs.TimeDomain(Me.chart, Me.ChartLegend, atd.RotEval)

			' Copies the RMS results into atd.RotEval.TD first, because InitGridSpectrum reads
			' those fields.
			GetResultsArrayData()

			InitGridSpectrum()

			chgDataSeriesC = Me.chart.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
			' The series fields must be set before the checkboxes are checked further down. If a
			' box was unchecked, checking it raises CheckedChanged, which calls ChgSeriesStatus on
			' these references.
			cLineChart_I1 = chgDataSeriesC(0)
			cLineChart_I2 = chgDataSeriesC(1)
			cLineChart_I3 = chgDataSeriesC(2)

			chgDataSeriesC = Me.ChartLegend.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
			cLinelegend_I1 = chgDataSeriesC(0)
			cLinelegend_I2 = chgDataSeriesC(1)
			cLinelegend_I3 = chgDataSeriesC(2)

			Dim I As Integer
			Me.cboScale.Items.Add(MultiLang.Translate("Full"))
			' Item 0 is "Full"; the loop adds eight zoom factors, 2^1 through 2^8 (2 to 256),
			' giving nine items with indexes 0 to 8.
			For I = 1 To 8
				Me.cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ I))
			Next I
			' Selects index 8, the largest factor (256). isFormInitialize is still False, so the
			' change handler ignores it, and SetSlider is called directly to apply the zoom and
			' the scroll bar.
			Me.cboScale.SelectedIndex = Me.cboScale.Items.Count - 1
			_chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), Me.ScrollHChart, Me.cboScale.SelectedIndex)

			Me.chkI1.Checked = True
			Me.chkI2.Checked = True
			Me.chkI3.Checked = True


			' ******Here is my charting XML!! Create the chart: start with a datasets 
			lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, Nothing)
			' Replaces any earlier chart dataset with a new one named "CurrentTimeDomain".
			' AddChartInfo and DisplayChanged's EditChartInfo both work on it, so it must exist
			' before they run.
			atd.RotEval.TD.dsChartXML = New DataSet("CurrentTimeDomain")
			_chartingRef.CreateChartDataSet(atd.RotEval.TD.dsChartXML)
			AddChartInfo()

			' From here on, scroll and zoom changes are passed to the charting component.
			isFormInitialize = True
			MultiLang.TranslateSpreadSheet(gridRMS)
			ChartLegend.Header.Text = MultiLang.Translate("Legend")
			FormId = atd.RotEval.TD.FormID(atd.com.m_TestTypeId)
			' Starts the form in graph-only mode. That call returns early if "Show Graph Only" is
			' already checked.
			MenuShowGraphOnly()
			FormInitialize = True
		Catch ex As Exception
			Debug.DisplayError(ex, "")
		End Try
	End Function

	''' <summary>
	''' Refreshes the form after the results have changed. It needs a completed FormInitialize,
	''' because it edits the chart info rows that FormInitialize added to dsChartXML.
	''' </summary>
	Public Sub DisplayChanged()
		GetResultsArrayData()
		InitGridSpectrum()

		' After the redraw, the series references are read again so that the checkboxes act on the
		' series now held by the chart groups.
		_rotEvalGraphs.TimeDomain(Me.chart, Me.ChartLegend, atd.RotEval)
		Dim chgDataSeriesC As C1.Win.C1Chart.ChartDataSeriesCollection = Me.chart.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
		cLineChart_I1 = chgDataSeriesC(0)
		cLineChart_I2 = chgDataSeriesC(1)
		cLineChart_I3 = chgDataSeriesC(2)

		chgDataSeriesC = Me.ChartLegend.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
		cLinelegend_I1 = chgDataSeriesC(0)
		cLinelegend_I2 = chgDataSeriesC(1)
		cLinelegend_I3 = chgDataSeriesC(2)
		' Reapplies each checkbox's current state to the new series, since no CheckedChanged event
		' fires when the chart is rebuilt.
		setLinesToShow()

		' Index 7 is the 2^7 factor (128). Because isFormInitialize is now True, the change also
		' runs CboScale_SelectedIndexChanged if the index differs, then SetSlider syncs the scroll
		' bar.
		Me.cboScale.SelectedIndex = 7
		_chartingRef.SetSlider(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), Me.ScrollHChart, Me.cboScale.SelectedIndex)
		lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, Nothing)
		_chartingRef.EditChartInfo(atd.RotEval.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
	End Sub


	''' <summary>
	''' ChgSeriesStatus depends only on the checkbox state, so calling it twice leaves the same
	''' result as once: Show and a legend entry when checked, Hide and none when unchecked.
	''' </summary>
	Private Sub setLinesToShow()
		Dim cbCtrls() As CheckBox
		cbCtrls = New System.Windows.Forms.CheckBox() {chkI1, chkI2, chkI3}
		Dim I As Short
		For I = 0 To cbCtrls.GetUpperBound(0)
			ChgSeriesStatus(cbCtrls(I))
			ChgSeriesStatus(cbCtrls(I))
		Next I

	End Sub
#Region "chart info"


	''' <summary>
	''' Adds seven Name/Display_Name/Value rows to the ReportInfo table of dsChartXML. Display names
	''' come from the first row of DataAnalysis_Header in Report's label definitions. Both the table
	''' and Report must exist.
	''' </summary>
	Private Sub AddReportInfo()
		Dim targetTbl As DataTable
		Dim drRow As DataRow
		Dim labelDict As DataSet

		targetTbl = atd.RotEval.TD.dsChartXML.Tables("ReportInfo")
		labelDict = Report.getReportLabelDef()

		drRow = targetTbl.NewRow()
		drRow("Name") = "Title"
		drRow("Display_Name") = labelDict.Tables("DataAnalysis_Header").Rows(0).Item("Title")
		' Example: short title "T", asset "A" and display date "D" give the value "T (A - D)".
		drRow("Value") = ReportTitle.Generate(assemblyLocation, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), "ShortTitle") & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
		targetTbl.Rows.Add(drRow)

		drRow = targetTbl.NewRow()
		drRow("Name") = "TestName"
		drRow("Display_Name") = labelDict.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
		drRow("Value") = ReportTitle.Generate(assemblyLocation, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), "FullTitle")
		targetTbl.Rows.Add(drRow)

		drRow = targetTbl.NewRow()
		drRow("Name") = "Reporter"
		drRow("Display_Name") = labelDict.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
		drRow("Value") = atd.com.m_AgentName
		targetTbl.Rows.Add(drRow)

		drRow = targetTbl.NewRow()
		drRow("Name") = "CreatedDate"
		drRow("Display_Name") = labelDict.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
		' Uses the local clock at the time of the call, not the test time, as month/day/year.
		drRow("Value") = Format(Now(), "MM/dd/yyyy")
		targetTbl.Rows.Add(drRow)

		drRow = targetTbl.NewRow()
		drRow("Name") = "TestDate"
		drRow("Display_Name") = labelDict.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
		drRow("Value") = atd.com.m_GMTTestDateTime
		targetTbl.Rows.Add(drRow)

		drRow = targetTbl.NewRow()
		drRow("Name") = "AssetName"
		drRow("Display_Name") = labelDict.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
		drRow("Value") = atd.com.m_AssetName
		targetTbl.Rows.Add(drRow)

		drRow = targetTbl.NewRow()
		drRow("Name") = "AssetLocation"
		drRow("Display_Name") = labelDict.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
		drRow("Value") = atd.com.m_AssetLocation
		targetTbl.Rows.Add(drRow)
	End Sub
	''' <summary>
	''' The first call records the probe-setting label and value. The second depends on
	''' m_HealthLevelID: any value other than -1 passes m_HealthColor with flag False, and -1 passes
	''' no color with flag True.
	''' </summary>
	Private Sub AddChartInfo()
		_chartingRef.AddChartInfo(atd.RotEval.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
		If atd.com.m_HealthLevelID <> -1 Then
			_chartingRef.AddChartInfo(atd.RotEval.TD.dsChartXML, "", "", "", False, atd.com.m_HealthColor)
		Else
			_chartingRef.AddChartInfo(atd.RotEval.TD.dsChartXML, "", "", "", True)
		End If
	End Sub

	''' <summary>
	''' Adds one GraphInfo row for an XYPlot named "Current Time Domain", with an empty Scale.
	''' UpdateGraphInfo later writes into Rows(0), so this row must be added first.
	''' </summary>
	Private Sub AddGraphInfo()
		Dim targetTbl As DataTable
		Dim drRow As DataRow
		Dim labelDict As DataSet

		targetTbl = atd.RotEval.TD.dsChartXML.Tables("GraphInfo")
		labelDict = Report.getReportLabelDef()

		drRow = targetTbl.NewRow()
		drRow("ShowGraph") = "True"
		drRow("Name") = "Current Time Domain"
		drRow("Type") = "XYPlot"
		drRow("Displayed_Data") = ""
		drRow("Scale_Display_Name") = labelDict.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
		drRow("Scale") = ""
		targetTbl.Rows.Add(drRow)
	End Sub

	Private Sub UpdateGraphInfo()
		Dim targetTbl As DataTable
		targetTbl = atd.RotEval.TD.dsChartXML.Tables("GraphInfo")

		' Index 0 ("Full") stores an empty scale; any other index stores the item text, such as
		' the factor 16 at index 4.
		If Me.cboScale.SelectedIndex = 0 Then
			targetTbl.Rows(0).Item("Scale") = ""
		Else
			targetTbl.Rows(0).Item("Scale") = Me.cboScale.SelectedItem
		End If
	End Sub


#End Region
	''' <summary>
	''' Chooses the series pair by the checkbox's Name, so a checkbox named other than chkI1, chkI2
	''' or chkI3 changes nothing. The series fields must be set, otherwise the member access fails.
	''' </summary>
	Private Sub ChgSeriesStatus(ByVal c As CheckBox)
		Dim vlSeriesDisplay As Boolean
		Dim vlSeriesLegendEntry As Boolean
		Dim vlSeriesDisplayVP As C1.Win.C1Chart.SeriesDisplayEnum
		vlSeriesDisplay = c.Checked()
		vlSeriesLegendEntry = c.Checked()
		vlSeriesDisplayVP = C1.Win.C1Chart.SeriesDisplayEnum.Hide
		If vlSeriesDisplay Then vlSeriesDisplayVP = C1.Win.C1Chart.SeriesDisplayEnum.Show
		Select Case c.Name

			Case "chkI1"
				cLineChart_I1.Display = vlSeriesDisplayVP
				cLinelegend_I1.LegendEntry = vlSeriesLegendEntry
			Case "chkI2"
				cLineChart_I2.Display = vlSeriesDisplayVP
				cLinelegend_I2.LegendEntry = vlSeriesLegendEntry
			Case "chkI3"
				cLineChart_I3.Display = vlSeriesDisplayVP
				cLinelegend_I3.LegendEntry = vlSeriesLegendEntry

		End Select
	End Sub


	Private Sub GetResultsArrayData()
		' The three per-phase values are converted with CSng. The average and imbalance are
		' assigned without a conversion.
		atd.RotEval.TD.CurrentTotRMS1_TimeDomain = CSng(atd.com.vType.CurrentTotRMS1_32)
		atd.RotEval.TD.CurrentTotRMS2_TimeDomain = CSng(atd.com.vType.CurrentTotRMS2_36)
		atd.RotEval.TD.CurrentTotRMS3_TimeDomain = CSng(atd.com.vType.CurrentTotRMS3_40)
		atd.RotEval.TD.CurrentTotRMSAvg_TimeDomain = atd.com.vType.CurrentTotRMSavg_44
		atd.RotEval.TD.CurrentTotRMSImbal_TimeDomain = atd.com.vType.CurrentTotRMSImbal_106
	End Sub


	''' <summary>
	''' Writes rows 1 to 5 of column 1 with two decimals, in order I1, I2, I3, average, imbalance;
	''' for example 12.3456 appears as 12.35. Group separators follow the regional default.
	''' </summary>
	Private Sub InitGridSpectrum()
		Dim ssOp As FarPoint.Win.Spread.SheetView

		ssOp = Me.gridRMS.ActiveSheet

		ssOp.Cells(1, 1).Text = FormatNumber(atd.RotEval.TD.CurrentTotRMS1_TimeDomain, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		ssOp.Cells(2, 1).Text = FormatNumber(atd.RotEval.TD.CurrentTotRMS2_TimeDomain, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		ssOp.Cells(3, 1).Text = FormatNumber(atd.RotEval.TD.CurrentTotRMS3_TimeDomain, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		ssOp.Cells(4, 1).Text = FormatNumber(atd.RotEval.TD.CurrentTotRMSAvg_TimeDomain, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
		ssOp.Cells(5, 1).Text = FormatNumber(atd.RotEval.TD.CurrentTotRMSImbal_TimeDomain, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)

	End Sub

	''' <summary>
	''' Builds the right-click menu with "Show All" checked, so the first MenuShowGraphOnly call
	''' goes ahead and hides the bottom panel.
	''' </summary>
	Public Sub AddContextMenus()
		'-----Define Context Menu Items & Show
		Me.ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
		Me.ctxtMenuShowGraphOnly.Checked = False
		Me.ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
		Me.ctxtMenuShowAll.Checked = True
		Me.showGraphMenu = New ContextMenu()
		Me.showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
		Me.showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
		Me.ContextMenu = Me.showGraphMenu
	End Sub

	''' <summary>
	''' The early exit stops the height from growing twice. The form grows by the panel's height so
	''' the chart area keeps its size; for example, 450 with a 150 panel becomes 600.
	''' </summary>
	Public Overrides Sub MenuShowAll()
		If Me.ctxtMenuShowAll.Checked = True Then Exit Sub

		Me.PanelBottom.Visible = True

		Me.ctxtMenuShowGraphOnly.Checked = False
		Me.ctxtMenuShowAll.Checked = True
		Me.Width = Me.Width
		Me.Height = Me.Height + Me.PanelBottom.Height
	End Sub

	''' <summary>
	''' Mirror of MenuShowAll: hides the panel and shrinks the form by the panel height, so 600 with
	''' a 150 panel becomes 450.
	''' </summary>
	Public Overrides Sub MenuShowGraphOnly()
		If Me.ctxtMenuShowGraphOnly.Checked = True Then Exit Sub
		Me.PanelBottom.Visible = False
		Me.ctxtMenuShowGraphOnly.Checked = True
		Me.ctxtMenuShowAll.Checked = False
		Me.Width = Me.Width
		Me.Height = Me.Height - Me.PanelBottom.Height
	End Sub

	Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.Close()
	End Sub
	''' <summary>
	''' CloseAll is set before Close so that Form_Closed also releases the child forms.
	''' </summary>
	Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		atd.com.CloseAll = True
		Me.Close()
	End Sub
	Private Sub SaveTestDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		SaveTestData()
	End Sub

	Private Sub SaveChangedDataMenu_Click(ByVal sender As System.Object, ByVal e As EventArgs)
		SaveChangedData(Me, atd, False)
	End Sub

	Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

		Dim sd As New SaveFileDialog


		Dim excelspread As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread
		sd.DefaultExt = "xml"
		sd.CheckFileExists = False
		sd.InitialDirectory = UI.GetFileSaveLocation()
		sd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
		sd.Title = MultiLang.Translate("Save Data")
		' The suggested name is "data_" plus a 14-digit timestamp down to the second, with an .xls
		' extension.
		sd.FileName = "data_" & Format(Now(), "yyyyMMddHHmmss") & ".xls"


		If sd.ShowDialog() = DialogResult.OK Then
			UI.UpdateDefaultSaveLocation(sd.FileName)
			' Exports the series of chart group chGroup_Prm into a new, unshown spread control,
			' titled with the form caption. The file is written only if the user confirms the
			' dialog.
			ExportToExcel.SaveChartDataToExcel(atd, Me.Text, excelspread, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)

			If excelspread.SaveExcel(sd.FileName) = False Then MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
		End If

	End Sub

	Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim txt As String
		Dim txtArray() As String
		txt = Me.Text

		' A caption with exactly one "|" is cut to the trimmed text after it, so "X | Y" becomes
		' "Y". Captions with none or several separators are used unchanged.
		txtArray = txt.Split("|"c)
		If txtArray.Length = 2 Then txt = txtArray(1).Trim()
		' The header is shown only while the image is saved, then hidden again, so the on-screen
		' chart stays without a title.
		Me.chart.Header.Text = txt
		Me.chart.Header.Visible = True

		_chartingRef.saveChartToFileDialog(Me.chart, txt)

		Me.chart.Header.Visible = False

	End Sub

	Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Print(False)
	End Sub

	Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Print(True)
	End Sub

	Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim msgObj As Object
		' Fills a diagnostic message request with the asset and test identifiers and passes it by
		' name to the late-bound messaging component. The message type is fixed at "1".
		Dim picObj As New methodInterfaceObjects.composeDiagnosticMsg

		msgObj = UI.getComponentRef("Messaging")

		picObj.AssetOrgSite = atd.com.m_AssetOrgSite
		picObj.MsgTypeId = CStr(1)
		picObj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
		picObj.TestTypeID = atd.com.m_TestTypeId
		picObj.AssetName = atd.com.m_AssetName
		picObj.AssetUUID = atd.com.m_AssetUUID
		msgObj.methodInterface("composeDiagnosticMsg", picObj)
	End Sub

	Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim dialog As FormCorrectionsDialog
		' When the active selection's tech_type_id is 9, only a notice is shown and no correction
		' dialog opens.
		If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
			MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
		Else
			' The dialog receives the data, parent form, UI reference and assembly location before
			' FormInitialize runs. It is disposed explicitly because a form shown with ShowDialog
			' is not disposed when it closes.
			dialog = New FormCorrectionsDialog(_refs, Me)
			dialog.SetActiveTestData = atd
			dialog.SetParentForm = Me
			dialog.setUiRef(UI)
			dialog.SetAssemblyLocation = assemblyLocation
			dialog.FormInitialize()
			dialog.StartPosition = FormStartPosition.CenterParent
			dialog.ShowDialog(Me)
			dialog.Dispose()
		End If
	End Sub

	Private Sub changeMenuButtonCheck(ByVal item As ToolStripMenuItem)
		With item
			If .Checked Then
				.Checked = False
			Else
				.Checked = True
			End If
		End With
	End Sub
	''' <summary>
	''' The check state is flipped first, and then the same setting goes to both the main chart and
	''' the legend so their line styles stay matched; Refresh repaints both.
	''' </summary>
	Private Sub ShowPatternsMenu_Click(ByVal sender As System.Object, ByVal e As EventArgs)
		changeMenuButtonCheck(ShowPatternsMenu)
		_chartingRef.SetPatternUse(chart, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
		_chartingRef.SetPatternUse(Me.ChartLegend, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
		Me.chart.Refresh()
		Me.ChartLegend.Refresh()
	End Sub
	Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As EventArgs)
		changeMenuButtonCheck(ShowMarkersMenu)
		_chartingRef.SetMarkerUse(chart, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
		_chartingRef.SetMarkerUse(Me.ChartLegend, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
		Me.chart.Refresh()
		Me.ChartLegend.Refresh()
	End Sub

	''' <summary>
	''' sender is read late-bound through its text member; that text picks which form
	''' SendFormToFront raises.
	''' </summary>
	Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
		SendFormToFront(atd, sender.text)
	End Sub

	Public Sub formControlMenuButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
	End Sub

	''' <summary>
	''' Releases child forms only when Close All started the closing; a plain Close leaves them
	''' open.
	''' </summary>
	Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
		If atd.com.CloseAll Then
			FormControlSharedMethods.ReleaseChildren(atd)
		End If
	End Sub

	Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
		If isFormInitialize Then
			_chartingRef.SliderScroll(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), Me.ScrollHChart)
		End If
	End Sub
	Private Sub CboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged

		If isFormInitialize Then
			_chartingRef.ChartZoom(Me.chart.ChartArea.AxisX, Me.chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), Me.cboScale.SelectedIndex, Me.ScrollHChart)
			' Stores the chosen zoom index in atd.RotEval.TD.ScaleIndex as well as applying it to
			' the chart.
			atd.RotEval.TD.ScaleIndex = sender.SelectedIndex
		End If

	End Sub

	Private Sub chkI1_CheckChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged
		ChgSeriesStatus(sender)
	End Sub
	Private Sub chkI2_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI2.CheckedChanged
		ChgSeriesStatus(sender)
	End Sub
	Private Sub chkI3_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkI3.CheckedChanged
		ChgSeriesStatus(sender)
	End Sub
	Private Sub ctxtMenuShowAll_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowAll.Click
		MenuShowAll()
	End Sub
	Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
		MenuShowGraphOnly()
	End Sub

	Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
		Me.BringToFront()
	End Sub
	Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
		Me.BringToFront()
	End Sub
	Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
		' A drag starts on a left-button move when Ctrl is the only modifier held or the pointer
		' is inside the plot area. Or is not short-circuit, so ChartRegionFromCoord is always
		' evaluated. The current zoom index is passed with the drag.
		If CBool(e.Button = MouseButtons.Left) Then
			If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.ChartArea Then

				FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), atd.RotEval.TD.FormID(atd.com.m_TestTypeId), Me.cboScale.SelectedIndex, Me)

			End If
		End If
	End Sub
	''' <summary>
	''' Hands a SaveRotorEvaluationData built on atd to SaveTest and always reports True, whatever
	''' SaveTest does.
	''' </summary>
	Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
		SaveTest(New SaveRotorEvaluationData(atd))
		Return True
	End Function

	Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
		Me.Close()
	End Sub


	Public Overloads Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
		MyBase.Show()
	End Sub
End Class
