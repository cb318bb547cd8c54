' Shows a three-phase instantaneous power chart with a matching legend chart, a zoom scale list, a
' horizontal scroll bar and per-phase check boxes, and builds a chart dataset used for reporting.
' The form keeps the active test data (atd); the power graph builder draws both charts, and this
' form then caches the first three series of each. Check boxes and the On/Off buttons show or hide
' those cached series and update the buttons, while the scale list and scroll bar zoom and pan the
' X axis through the Charting component. FormInitialize must run before the zoom, scroll and
' display-change paths, because they depend on the cached series, the dataset and the
' isFormInitialize flag.
Imports System.Windows.Forms
Imports ZenroLin.belmemex.emax
Imports C1.Win.C1Chart
Imports System.ComponentModel

Imports belmemex.util
Partial Public Class InstantPowerForm
    Implements ISaveTestData

    ''' <summary>
    ''' Stays False until FormInitialize has finished, so the scale and scroll handlers ignore
    ''' events raised while the controls are being filled.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _pdo As Object
    ''' <summary>
    ''' Charting component taken from the reference objects and called late-bound; it does the
    ''' slider, zoom and chart-dataset work.
    ''' </summary>
    Private _chartingRef As Object
    Private Report As Object
    Private TestSelection As Object
    Private _refs As ReferenceObjects

    Private _powerGraphs As PowerGraphs

    Private DialogInputResult As String

    Friend assemblyLocation As String

    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' Series in the legend chart whose LegendEntry is switched on and off together with the
    ''' matching plotted series.
    ''' </summary>
    Private cLinelegend_Phase1 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_Phase2 As C1.Win.C1Chart.ChartDataSeries
    Private cLinelegend_Phase3 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Plotted series for each phase, taken by position (0, 1, 2) from the primary chart group
    ''' after the graph is built.
    ''' </summary>
    Private cLine_Phase1 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_Phase2 As C1.Win.C1Chart.ChartDataSeries
    Private cLine_Phase3 As C1.Win.C1Chart.ChartDataSeries

    Public SaveTestDataMenu As System.Windows.Forms.ToolStripMenuItem
    Public SaveChangedDataMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowPatternsMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowMarkersMenu As System.Windows.Forms.ToolStripMenuItem
    Private HarmonicsMenu As ToolStripMenuItem
    Private rawDataButton As ToolStripMenuItem
    Private menuBar As New System.Windows.Forms.MenuStrip


    ''' <summary>
    ''' Gets the Charting reference and builds PowerGraphs after InitializeComponent. Nothing is
    ''' drawn here; drawing waits for FormInitialize.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects, ByRef testData As ZenroLin.belmemex.emax.ActiveTestData)
        MyBase.New(refs)

        'This call is required by the Windows Form Designer.
        _refs = refs
        InitializeComponent()

        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")

        atd = testData
    End Sub

    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            Me.assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        Me._pdo = pdo
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)
            Me.Report = Value
        End Set
    End Property

    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal Value As Object)
            Me.TestSelection = Value
        End Set
    End Property

    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            ActiveTestData = atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property

    ''' <summary>
    ''' Always True for this form.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            ResizeGraphOnlyAllowed = True
        End Get
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' The selected form is this one, by its hash code (the colour change marks the active form).
        UI.openFormData.selectedForm = Me.GetHashCode()
        ' Also records this form's selection group as the active one.
        UI.activeFormSelectionGroup = belmemexFormSelectionGroup.name
    End Sub

    Public WriteOnly Property ReturnDialogInput() As String
        Set(ByVal Value As String)
            DialogInputResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the clicked window menu item's text to decide which form comes to the front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Child forms are released only when the shared CloseAll flag is set; otherwise closing
        ' this form leaves them open.
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        Show()
    End Sub

    ''' <summary>
    ''' Order matters here. The series must be cached before the check boxes are set, because
    ''' setting Checked can raise CheckedChanged and reach ChgSeriesStatus. The dataset must exist
    ''' before the three Add*Info calls fill its tables. Errors are rethrown to the caller.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try

            AddContextMenus()

            Dim seriesListPhases As ChartDataSeriesCollection
            Dim NP_seriesListPhases As C1.Win.C1Chart.ChartDataSeriesCollection

            ' Builds both the main chart and the legend chart from the test data. The series lists
            ' read below come from this call.
            Call _powerGraphs.InstantPower(chart, ChartLegend, atd)

            seriesListPhases = chart.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList
            cLine_Phase1 = seriesListPhases(0)
            cLine_Phase2 = seriesListPhases(1)
            cLine_Phase3 = seriesListPhases(2)

            NP_seriesListPhases = ChartLegend.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList
            cLinelegend_Phase1 = NP_seriesListPhases(0)
            cLinelegend_Phase2 = NP_seriesListPhases(1)
            cLinelegend_Phase3 = NP_seriesListPhases(2)

            cboScale.Items.Add(MultiLang.Translate("Full"))
            ' Builds the list "Full", "x 2", "x 4", "x 8", "x 16", since 2^i for i = 1 to 4 gives
            ' 2, 4, 8, 16.
            For i As Integer = 1 To 4
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ i))
            Next
            ' Index 2 selects "x 4". isFormInitialize is still False, so the change handler exits
            ' early, and the slider is set up directly on the next line.
            cboScale.SelectedIndex = 2
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            chk1.Checked = True
            chk2.Checked = True
            chk3.Checked = True

            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)

            With atd.power.Instant
                ' A new, empty DataSet replaces any earlier one. CreateChartDataSet then adds the
                ' tables that AddChartInfo, AddReportInfo and AddGraphInfo write into.
                .dsChartXML = New DataSet("InstantPower")
                _chartingRef.CreateChartDataSet(.dsChartXML)
            End With

            Call AddChartInfo()
            Call AddReportInfo()
            Call AddGraphInfo()

            isFormInitialize = True

            ChartLegend.Header.Text = MultiLang.Translate("Legend")

            ' The form ID depends on the test type and is used again for report titles and for
            ' drag-and-drop.
            FormId = atd.power.Instant.FormID(atd.com.m_TestTypeId)

            Return True

        Catch ex As Exception
            Throw (ex)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the chart after the displayed data changes. The series are cached again because the
    ''' rebuild may replace them. Any error is swallowed, so a failed refresh leaves the form as it
    ''' was.
    ''' </summary>
    Public Sub DisplayChanged()
        Try

            Dim seriesListPhases As ChartDataSeriesCollection
            Dim NP_seriesListPhases As C1.Win.C1Chart.ChartDataSeriesCollection


            Call _powerGraphs.InstantPower(chart, ChartLegend, atd)

            seriesListPhases = chart.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList
            cLine_Phase1 = seriesListPhases(0)
            cLine_Phase2 = seriesListPhases(1)
            cLine_Phase3 = seriesListPhases(2)

            NP_seriesListPhases = ChartLegend.ChartGroups(atd.power.Instant.chGroup_Prm).ChartData.SeriesList
            cLinelegend_Phase1 = NP_seriesListPhases(0)
            cLinelegend_Phase2 = NP_seriesListPhases(1)
            cLinelegend_Phase3 = NP_seriesListPhases(2)

            'Update the lines depending upon the selected phase(s)
            setLinesToShow()

            ' The form is initialized by now, so if the index actually changes, the change handler
            ' zooms and saves ScaleIndex. The slider is reset either way.
            cboScale.SelectedIndex = 2
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            lblValProbeSetting.Text = GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)

            ' Updates the existing chart info in the dataset with the new probe label and value
            ' instead of adding another entry.
            _chartingRef.EditChartInfo(atd.power.Instant.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ChgSeriesStatus reads Checked rather than toggling it. Calling it once or more for a box
    ''' gives the same display for that box.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim c(2) As System.Windows.Forms.CheckBox
        Dim X As Short

        c(0) = chk1
        c(1) = chk2
        c(2) = chk3

        For X = 0 To c.GetUpperBound(0)
            ChgSeriesStatus(c(X))
            ChgSeriesStatus(c(X))
        Next
    End Sub

    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        ' Ignores changes made while the list is filled during FormInitialize.
        If isFormInitialize = False Then
            Exit Sub
        End If

        _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
        ' Saves the chosen zoom index in the test data so it is kept with the power results.
        atd.power.Instant.ScaleIndex = sender.SelectedIndex
    End Sub

	Private Sub ScrollHChart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
		If isFormInitialize = False Then
			Exit Sub
		End If

		' Moves the visible X-axis window of the zoomed chart to the scroll bar position.
		_chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.power.Instant.chGroup_Prm), ScrollHChart)

	End Sub

	''' <summary>
	''' Both buttons share PhaseSelection, which decides on or off from the sender's name.
	''' </summary>
	Private Sub cmdTogglePhase1Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPhaseOff.Click
		PhaseSelection(sender)
	End Sub

	Private Sub cmdTogglePhase1On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPhaseOn.Click
		PhaseSelection(sender)
	End Sub

	Private Sub chk1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged
		ChgSeriesStatus(sender)
	End Sub

	Private Sub chk2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk2.CheckedChanged
		ChgSeriesStatus(sender)
	End Sub

	Private Sub chk3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk3.CheckedChanged
		ChgSeriesStatus(sender)
	End Sub

	''' <summary>
	''' No Handles clause. If it is wired up, a box not named chk1 to chk3 reaches ChgSeriesStatus's
	''' Case Else and nothing changes.
	''' </summary>
	Private Sub chkTotal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		ChgSeriesStatus(sender)
	End Sub

	Private Sub PhaseSelection(ByVal c As Control)
		Dim chkValue As Boolean = True
		' The match ignores case, so "cmdPhaseOff" gives False and "cmdPhaseOn" gives True. Each
		' box whose value changes raises its own CheckedChanged and updates its series.
		If c.Name.ToLower().Contains("off") Then chkValue = False

		chk1.Checked = chkValue
		chk2.Checked = chkValue
		chk3.Checked = chkValue
	End Sub

	''' <summary>
	''' Maps a check box to its phase by control name: Checked shows the series and adds its legend
	''' entry, and unchecked hides both.
	''' </summary>
	Private Sub ChgSeriesStatus(ByVal c As System.Windows.Forms.CheckBox)
		Dim selectedPhase As Integer = -1
		Dim isChkd As Boolean

		isChkd = c.Checked
		Dim displayer As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
		If isChkd = True Then displayer = C1.Win.C1Chart.SeriesDisplayEnum.Show

		Select Case c.Name
			Case "chk1" : cLine_Phase1.Display = displayer : cLinelegend_Phase1.LegendEntry = isChkd
			Case "chk2" : cLine_Phase2.Display = displayer : cLinelegend_Phase2.LegendEntry = isChkd
			Case "chk3" : cLine_Phase3.Display = displayer : cLinelegend_Phase3.LegendEntry = isChkd

			Case Else
				' Unknown boxes return before the buttons are updated.
				Exit Sub
		End Select

		cmdButtonDisplay(c.Name)
	End Sub

	''' <summary>
	''' Enables the all-on and all-off buttons so that only an action that would change something is
	''' offered.
	''' </summary>
	Private Sub cmdButtonDisplay(ByVal chkName As String)
		Dim phaseCount As Integer
		Dim ph_on As String = "On"

		' Val turns a checked box into -1 and an unchecked one into 0. For example, all three
		' checked gives -3, so only Off is enabled. None checked gives 0, so only On is enabled.
		' Any mix enables both.
		phaseCount = Val(chk1.Checked) + Val(chk2.Checked) + Val(chk3.Checked)
		If phaseCount = -3 Then
			cmdPhaseOff.Enabled = True
			cmdPhaseOn.Enabled = False
		ElseIf phaseCount = 0 Then
			cmdPhaseOff.Enabled = False
			cmdPhaseOn.Enabled = True
		Else
			cmdPhaseOff.Enabled = True
			cmdPhaseOn.Enabled = True
		End If
	End Sub

	''' <summary>
	''' Adds seven rows (Title, TestName, Reporter, CreatedDate, TestDate, AssetName, AssetLocation)
	''' to the ReportInfo table. Each row gets its display label from the first DataAnalysis_Header
	''' row of the report label definitions. Errors are swallowed, so a failure midway keeps the
	''' rows already added.
	''' </summary>
	Private Sub AddReportInfo()

		Try
			Dim dtReportInfo As DataTable
			Dim dsReportInfoDef As DataSet
			Dim drReportInfo As DataRow
			Dim shortTitle As String

			dtReportInfo = atd.power.Instant.dsChartXML.Tables("ReportInfo")

			dsReportInfoDef = CType(Report.getReportLabelDef(), DataSet)

			drReportInfo = dtReportInfo.NewRow
			drReportInfo("Name") = "Title"
			drReportInfo("Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Header").Rows(0)("Title")
			shortTitle = ReportTitle.Generate(assemblyLocation, CInt(atd.power.Instant.FormID(atd.com.m_TestTypeId)), "ShortTitle")
			' The title combines the short title with the asset and test date, for example
			' "ShortTitle (Asset - date)".
			drReportInfo("Value") = shortTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
			dtReportInfo.Rows.Add(drReportInfo)

			drReportInfo = dtReportInfo.NewRow
			drReportInfo("Name") = "TestName"
			drReportInfo("Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Header").Rows(0)("TestName")
			drReportInfo("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.power.Instant.FormID(atd.com.m_TestTypeId)), "FullTitle")
			dtReportInfo.Rows.Add(drReportInfo)

			drReportInfo = dtReportInfo.NewRow
			drReportInfo("Name") = "Reporter"
			drReportInfo("Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Header").Rows(0)("Reporter")
			drReportInfo("Value") = atd.com.m_AgentName
			dtReportInfo.Rows.Add(drReportInfo)

			drReportInfo = dtReportInfo.NewRow
			drReportInfo("Name") = "CreatedDate"
			drReportInfo("Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
			' The created date is the local time now, formatted month/day/year, not the test date.
			drReportInfo("Value") = Format(Now, "MM/dd/yyyy")
			dtReportInfo.Rows.Add(drReportInfo)

			drReportInfo = dtReportInfo.NewRow
			drReportInfo("Name") = "TestDate"
			drReportInfo("Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Header").Rows(0)("TestDate")
			drReportInfo("Value") = atd.com.m_GMTDisplayTestDateTime
			dtReportInfo.Rows.Add(drReportInfo)

			drReportInfo = dtReportInfo.NewRow
			drReportInfo("Name") = "AssetName"
			drReportInfo("Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Header").Rows(0)("AssetName")
			drReportInfo("Value") = atd.com.m_AssetName
			dtReportInfo.Rows.Add(drReportInfo)

			drReportInfo = dtReportInfo.NewRow
			drReportInfo("Name") = "AssetLocation"
			drReportInfo("Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
			drReportInfo("Value") = atd.com.m_AssetLocation
			dtReportInfo.Rows.Add(drReportInfo)

		Catch ex As Exception

		End Try
	End Sub

	Private Sub AddChartInfo()
		Try

			With atd.power.Instant
				' Saves the probe setting label and value shown on the form into the chart
				' dataset.
				_chartingRef.AddChartInfo(atd.power.Instant.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
			End With
		Catch ex As Exception

		End Try

	End Sub

	''' <summary>
	''' Adds the single GraphInfo row that UpdateGraphInfo later edits as row 0. Its Scale starts
	''' empty.
	''' </summary>
	Private Sub AddGraphInfo()
		Try
			Dim dtGraphInfo As DataTable
			Dim dsReportInfoDef As DataSet
			Dim drGraphInfo As DataRow

			dtGraphInfo = atd.power.Instant.dsChartXML.Tables("GraphInfo")
			dsReportInfoDef = CType(Report.getReportLabelDef(), DataSet)

			drGraphInfo = dtGraphInfo.NewRow
			drGraphInfo("ShowGraph") = "True"
			drGraphInfo("Name") = "Instantaneous Power"
			drGraphInfo("Type") = ("XYPlot")

			drGraphInfo("Displayed_Data") = ""
			drGraphInfo("Scale_Display_Name") = dsReportInfoDef.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
			drGraphInfo("Scale") = ""

			dtGraphInfo.Rows.Add(drGraphInfo)

		Catch ex As Exception

		End Try
	End Sub

	Private Sub UpdateGraphInfo()

		Try
			Dim dtGraphInfo As DataTable
			dtGraphInfo = atd.power.Instant.dsChartXML.Tables("GraphInfo")

			' "Full" (index 0) is stored as an empty scale; any other index stores the item text,
			' such as "x 4".
			If cboScale.SelectedIndex = 0 Then
				dtGraphInfo.Rows(0)("Scale") = ""
			Else
				dtGraphInfo.Rows(0)("Scale") = cboScale.SelectedItem
			End If

		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Show All starts checked to match the bottom panel, which is visible at first. Errors are
	''' rethrown.
	''' </summary>
	Public Sub AddContextMenus()

		Try

			'Setup the context menu choices
			ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
			ctxtMenuShowGraphOnly.Checked = False

			ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
			ctxtMenuShowAll.Checked = True

			showGraphMenu = New ContextMenu

			showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
			showGraphMenu.MenuItems.Add(ctxtMenuShowAll)

			Me.ContextMenu = showGraphMenu

		Catch ex As Exception
			Throw (ex)
		End Try

	End Sub

	''' <summary>
	''' Returns early if already in Show All mode, so the panel height is never added twice.
	''' </summary>
	Public Overrides Sub MenuShowAll()
		If ctxtMenuShowAll.Checked = True Then
			Exit Sub
		End If

		PanelBottom.Visible = True
		ctxtMenuShowGraphOnly.Checked = False
		ctxtMenuShowAll.Checked = True

		Me.Width = Me.Width
		' Adds the bottom panel's height back to the form. For example, 480 plus a 120-pixel panel
		' gives 600.
		Me.Height = Me.Height + PanelBottom.Height

	End Sub

	Public Overrides Sub MenuShowGraphOnly()
		' Returns early if already in graph-only mode, so the panel height is never subtracted
		' twice.
		If ctxtMenuShowGraphOnly.Checked = True Then
			Exit Sub
		End If

		PanelBottom.Visible = False
		ctxtMenuShowGraphOnly.Checked = True
		ctxtMenuShowAll.Checked = False

		Me.Width = Me.Width
		' Shrinks the form by the hidden panel's height, keeping the chart the same size.
		Me.Height = Me.Height - PanelBottom.Height

	End Sub

	Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
		MenuShowAll()
	End Sub

	Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
		MenuShowGraphOnly()
	End Sub

	Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
		BringToFront()
	End Sub

	Private Sub showGraphMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
		BringToFront()
	End Sub

	Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
		' Dragging starts only while the left button is held.
		If Not (e.Button = MouseButtons.Left) Then
			Exit Sub
		End If

		' Ctrl must be the only modifier, because the test is equality, or the pointer must be
		' over the legend. The current scale index goes with the dragged chart.
		If ((Control.ModifierKeys = Keys.Control) Or (chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.Legend)) Then
			Call PerformChartDoDragDrop(atd, chart, atd.power.Instant.FormID(atd.com.m_TestTypeId), atd.power.Instant.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)

		End If

	End Sub

	''' <summary>
	''' Hands the test data to SavePowerData through SaveTest and returns True whatever SaveTest
	''' does.
	''' </summary>
	Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
		SaveTest(New SavePowerData(atd))
		Return True
	End Function

End Class
