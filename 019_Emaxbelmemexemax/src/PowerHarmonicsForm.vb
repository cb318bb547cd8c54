' Shows power harmonics for a test as a chart with one series per phase plus a total, beside a
' separate legend chart. The user can switch between linear and dB display, zoom and scroll the X
' axis, hide phases, print, export and save. FormInitialize must run after construction: it builds
' both charts through PowerGraphs, caches four series from each, seeds the zoom list and check
' boxes, then creates the chart dataset and fills its chart, report and graph tables.
' DisplayChanged repeats the chart build and control reset for freshly calculated data. Most steps
' read or write the shared atd object, above all atd.power.pw_Harm, which holds the chart group
' index, the report dataset and the chosen scale.
Option Strict Off
Option Explicit On

Imports System
Imports System.Reflection
Imports BelmemexTypes
Imports System.Drawing
Imports System.Windows.Forms
Imports C1.Win.C1Chart
Imports Newtonsoft.Json
Imports belmemex
Imports belmemex.util
Imports C1.C1Excel
Imports ZenroLin.belmemex.emax
Imports FarPoint.Win.Spread
Imports FarPoint.Excel
Imports FarPoint.CalcEngine
Imports Emax.BelmemexUtils.PrintingUtils
Imports Emax.BelmemexUtils.ReportUtils
Imports Emax.BelmemexUtils.ExportToExcelUtils
Imports Emax.BelmemexUtils
Imports ZenroLin
Imports Emax.belmemex.util


Public Class PowerHarmonicsForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData


    ''' <summary>
    ''' Guards the zoom and scroll handlers: it is False until FormInitialize finishes and is
    ''' briefly cleared in DisplayChanged, so setting cboScale or ScrollHChart in code there does
    ''' not zoom or scroll the chart.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    Private _powerGraphs As PowerGraphs
    Private _chartingRef As Object
    Private TestSelection As Object
    Private power As calculations.Power
    Private DialogInputResult As String
    Private firstAvailableSeries As Short
    Private selectedPoint As Long
    Friend assemblyLocation As String
    Friend gridNamePlate As FpSpread
    ''' <summary>
    ''' Series 0 to 3 of the primary chart group in the legend chart and in the main chart, in phase
    ''' 1, phase 2, phase 3, total order. They are fetched again after each Harmonics call so the
    ''' fields follow whatever series the group then holds.
    ''' </summary>
    Private cLinelegend_Phase1 As ChartDataSeries
    Private cLinelegend_Phase2 As ChartDataSeries
    Private cLinelegend_Phase3 As ChartDataSeries
    Private cLinelegend_Total As ChartDataSeries
    Private cLine_Phase1 As ChartDataSeries
    Private cLine_Phase2 As ChartDataSeries
    Private cLine_Phase3 As ChartDataSeries
    Private cLine_Total As ChartDataSeries
    ''' <summary>
    ''' Holds LinearPlot (1) or dBPlot (2). It starts at 0, so the first check of optLinear during
    ''' initialization is not skipped by the "already linear" test in optLinear_Checked.
    ''' </summary>
    Private PlotMode As Integer
    Private Const LinearPlot As Short = 1
    Private Const dBPlot As Short = 2

    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Private HarmonicsMenu As ToolStripMenuItem
    Private rawDataButton As ToolStripMenuItem
    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents showGraphMenu As ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem

    ''' <summary>
    ''' Only stores references and builds the chart helper; the charts and menus are not ready until
    ''' FormInitialize runs.
    ''' </summary>
    Sub New(ByRef refs As ReferenceObjects, ByRef testResults As ZenroLin.belmemex.emax.ActiveTestData)
        MyBase.New(refs)

        _refs = refs
        ActiveTestData = testResults

        InitializeComponent()
        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")

    End Sub


    Private ReadOnly Property UI() As Object
        Get
            Return _refs.UI
        End Get
    End Property

    Private ReadOnly Property pdo() As Object
        Get
            Return _refs.Pdo
        End Get
    End Property

    Private ReadOnly Property Report() As Object
        Get
            Return _refs.Report
        End Get
    End Property


#Region "Form Interface"

#Region " Custom Event Handlers "


    ''' <summary>
    ''' Wraps atd, which the rest of the form reads directly rather than through this property.
    ''' </summary>
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property

    ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Records this form's hash code as the selected form and Emax.name as the active selection
    ''' group on the object returned by UI.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub


    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub


    ''' <summary>
    ''' CloseAll is set before closing so that Form_Closed sees it and releases the child forms as
    ''' well.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        atd.com.CloseAll = True
        Me.Close()
    End Sub

    Private Sub SaveTestDataMenu_Click(sender As Object, e As EventArgs)
        SaveTestData()
    End Sub


    Private Sub SaveChangedDataMenu_Click(sender As Object, e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim lgrid As New FpSpread
            Dim saveFd As New SaveFileDialog()
            saveFd.DefaultExt = "xls"
            saveFd.CheckFileExists = False
            saveFd.InitialDirectory = UI.GetFileSaveLocation
            saveFd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            saveFd.Title = MultiLang.Translate("Save Data")
            ' Default name is a timestamp, e.g. a save at 14:05:09 on the 3rd of the month gives
            ' data_<year><month>03140509.xls.
            saveFd.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If saveFd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                UI.UpdateDefaultSaveLocation(saveFd.FileName)
                ' Fills the throwaway grid from the primary group's series list; the grid is then
                ' written to the chosen path, and a False return only shows a message.
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, lgrid, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                If lgrid.SaveExcel(saveFd.FileName) = False Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim displayStr As String = Me.Text
            ' A title of the form "prefix | Power Harmonics" has two parts, so the header becomes
            ' "Power Harmonics"; any other count of parts keeps the whole title.
            Dim displaySplit() As String = displayStr.Split("|")
            If displaySplit.Length = 2 Then
                displayStr = (displaySplit(1)).Trim()
            End If
            ' The header is shown only while the image is saved and is hidden again on both the
            ' normal and the error path, so the on-screen chart keeps no header.
            chart.Header.Text = displayStr
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, displayStr)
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
    ''' Graph info is refreshed before the report is called so the dataset passed along names the
    ''' current plot mode and zoom.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        Dim printChart = PrintingPreparation.PrepareChart(chart)
        Dim printLegendChart = PrintingPreparation.PrepareChart(ChartLegend)
        Dim printGrid = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        UpdateGraphInfo()

        Report.showPowerHarmonicsReport(printChart, printLegendChart, printGrid, atd.power.pw_Harm.dsChartXML, IsPreview)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Fills a diagnostic message with the current asset and test identifiers and hands it to
        ' the Messaging component by method name; any error is shown through Debug.DisplayError
        ' rather than rethrown.
        Dim Nd As New methodInterfaceObjects.composeDiagnosticMsg
        Try
            Dim tmpobj = UI.getComponentRef("Messaging")
            Nd.AssetOrgSite = atd.com.m_AssetOrgSite
            Nd.MsgTypeId = 1
            Nd.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            Nd.TestTypeID = CInt(atd.com.m_TestTypeId)
            Nd.AssetName = atd.com.m_AssetName
            Nd.AssetUUID = atd.com.m_AssetUUID
            Call tmpobj.methodInterface("composeDiagnosticMsg", Nd)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)
        ' For tech_type_id 9 the corrections dialog is not offered; any other value opens it
        ' modally with this form as parent and disposes it once it closes.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then

            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim _FormCorrectionsDialog As New FormCorrectionsDialog(_refs, Me) With {
                .SetActiveTestData = atd,
                .SetParentForm = Me
            }
            _FormCorrectionsDialog.setUiRef(UI)
            _FormCorrectionsDialog.SetAssemblyLocation = assemblyLocation
            _FormCorrectionsDialog.FormInitialize()
            _FormCorrectionsDialog.StartPosition = FormStartPosition.CenterParent

            _FormCorrectionsDialog.ShowDialog(Me)
            _FormCorrectionsDialog.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the displayed power data and marks the test data as not saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Toggles the menu check first, then applies the new state to series 0 to 3 of both charts so
    ''' the chart and its legend stay matched.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub


    ''' <summary>
    ''' Flips the Checked state; the callers read Checked right after this returns.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Public WriteOnly Property ReturnDialogInput() As String
        Set(ByVal Value As String)
            DialogInputResult = Value
        End Set
    End Property

    ''' <summary>
    ''' Brings to front the form whose window menu entry text matches the clicked item's text.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    ''' <summary>
    ''' Children are released only when the close came from Close All; a plain close leaves them
    ''' open.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        Me.Show()
    End Sub

    ''' <summary>
    ''' Order matters here. The series fields must be assigned before the check boxes are set,
    ''' because each check change calls ChgSeriesStatus, which writes to those series.
    ''' isFormInitialize is still False while cboScale.SelectedIndex and ScrollHChart.Value are set,
    ''' so their handlers do nothing. Setting optLinear fires optLinear_Checked with PlotMode still
    ''' 0, so the data is plotted linearly with isFormInitialize passed as False.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        Try
            AddContextMenus()
            '*** Add and connect references
            _chartingRef = _refs.GetComponentRef("Charting")


            '*** Add form controls
            power = New calculations.Power(_refs, atd)
            _powerGraphs.Harmonics(chart, ChartLegend, atd)
            ' Assign graph series per phase
            Dim lineSeries As ChartDataSeriesCollection = chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLine_Phase1 = lineSeries(0)
            cLine_Phase2 = lineSeries(1)
            cLine_Phase3 = lineSeries(2)
            cLine_Total = lineSeries(3)
            Dim lineSeries1 As ChartDataSeriesCollection = ChartLegend.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLinelegend_Phase1 = lineSeries1(0)
            cLinelegend_Phase2 = lineSeries1(1)
            cLinelegend_Phase3 = lineSeries1(2)
            cLinelegend_Total = lineSeries1(3)
            '*** Initialize form variables
            Dim pwr As Integer = 1
            ' Builds the zoom list: index 0 is "Full" and index k is "x 2^k", so the entries run x
            ' 2, x 4, x 8 up to x 128 for k = 7.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            For pwr = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ pwr))
            Next pwr
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), ScrollHChart, cboScale.SelectedIndex)
            chk1.Checked = True
            chk2.Checked = True
            chk3.Checked = True
            chkTotal.Checked = True
            optLinear.Checked = True
            ScrollHChart.Value = 0
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), Nothing)

            ' The chart dataset is rebuilt for each initialization; AddChartInfo, AddReportInfo
            ' and AddGraphInfo then write to its tables, so they must follow CreateChartDataSet.
            atd.power.pw_Harm.dsChartXML = New DataSet("powerSpectrum")
            _chartingRef.CreateChartDataSet(atd.power.pw_Harm.dsChartXML)
            '***add report, chart, and graph info needed by the report module and chart routines
            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()

            isFormInitialize = True
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            ' FormID is indexed by the test type, so the same form reports a different id for each
            ' test type.
            FormId = atd.power.pw_Harm.FormID(CInt(atd.com.m_TestTypeId))
            Return True
        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Rebuilds both charts for the current data, refetches the eight series fields and reapplies
    ''' the check boxes to them. It then resets zoom to Full, scroll to 0 and the display to linear,
    ''' and refreshes the probe setting in the chart info. Any exception is ignored, so a failure
    ''' part way through leaves the form as far as it got.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            _powerGraphs.Harmonics(chart, ChartLegend, atd)
            ' Assign graph series per phase
            Dim dsSeriesList1 As ChartDataSeriesCollection = chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLine_Phase1 = dsSeriesList1(0)
            cLine_Phase2 = dsSeriesList1(1)
            cLine_Phase3 = dsSeriesList1(2)
            cLine_Total = dsSeriesList1(3)

            Dim dsSeriesList2 As ChartDataSeriesCollection = ChartLegend.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLinelegend_Phase1 = dsSeriesList2(0)
            cLinelegend_Phase2 = dsSeriesList2(1)
            cLinelegend_Phase3 = dsSeriesList2(2)
            cLinelegend_Total = dsSeriesList2(3)
            setLinesToShow()
            cboScale.SelectedIndex = 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)),
                                   ScrollHChart, cboScale.SelectedIndex)
            ' The freshly calculated data is linear, so the switch runs as at the form's opening (no conversion from dB).
            isFormInitialize = False
            optLinear.Checked = True
            ' This scroll reset runs with isFormInitialize False, so ScrollHChart_ValueChanged
            ' does not call SliderScroll for it.
            ScrollHChart.Value = 0
            If optLinear.Checked Then SelectOptLinear() Else SelectOptLinear() : SelectOptDB()
            isFormInitialize = True

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), Nothing)
            _chartingRef.EditChartInfo(atd.power.pw_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Applies each of the four check boxes to its series again, since the series fields were just
    ''' replaced by DisplayChanged.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim i As Short
        Dim cbs(3) As CheckBox
        cbs(0) = chk1
        cbs(1) = chk2
        cbs(2) = chk3
        cbs(3) = chkTotal
        For i = 0 To cbs.GetUpperBound(0)
            ChgSeriesStatus(cbs(i))
            ChgSeriesStatus(cbs(i))
        Next i
    End Sub

    ''' <summary>
    ''' Only acts after initialization. It zooms the X axis to the chosen factor and keeps the index
    ''' in pw_Harm.ScaleIndex.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged


        If isFormInitialize Then

            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), cboScale.SelectedIndex, ScrollHChart)
            atd.power.pw_Harm.ScaleIndex = CShort(sender.SelectedIndex)

        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ScrollHChart.ValueChanged


        If isFormInitialize Then

            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), ScrollHChart)

        End If
    End Sub


    Private Sub cmdTogglePhase1Off_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPhaseOff.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase1On_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdPhaseOn.Click
        PhaseSelection(sender)
    End Sub

    Private Sub chk1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk1.CheckedChanged
        ChgSeriesStatus(sender)

    End Sub

    Private Sub chk2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chk3_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    Private Sub chkTotal_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTotal.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    ''' <summary>
    ''' A button whose name contains "off" in any case unchecks phases 1 to 3, and any other button
    ''' checks them. The total box is never changed here. Each check change raises CheckedChanged,
    ''' so the series and buttons update through ChgSeriesStatus.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        Dim val As Boolean = True
        If c.Name.ToLower().Contains("off") Then
            val = False
        End If

        chk1.Checked = val
        chk2.Checked = val
        chk3.Checked = val
    End Sub

    ''' <summary>
    ''' A checked box shows its series and adds its legend entry; an unchecked box excludes the
    ''' series and drops the entry. A box with any other name exits before the replot. Otherwise the
    ''' chart is replotted in the current PlotMode and the phase buttons are updated.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Dim index As Integer = -1
        Dim bVal As Boolean = c.Checked
        Dim seriesdisplay As SeriesDisplayEnum = SeriesDisplayEnum.Exclude
        If bVal Then seriesdisplay = SeriesDisplayEnum.Show

        ' determine series to display
        Select Case c.Name
            Case "chk1"
                cLine_Phase1.Display = seriesdisplay
                cLinelegend_Phase1.LegendEntry = bVal
            Case "chk2"
                cLine_Phase2.Display = seriesdisplay
                cLinelegend_Phase2.LegendEntry = bVal
            Case "chk3"
                cLine_Phase3.Display = seriesdisplay
                cLinelegend_Phase3.LegendEntry = bVal
            Case "chkTotal"
                cLine_Total.Display = seriesdisplay
                cLinelegend_Total.LegendEntry = bVal
            Case Else
                Exit Sub
        End Select
        PowerHarmonicsChartPlotting.ReplotChart(atd, chart, PlotMode)
        cmdButtonDisplay(c.Name)
    End Sub

    Private Sub cmdButtonDisplay(ByVal name As String)
        Dim i As Integer
        Dim msgOn As String
        msgOn = MultiLang.Translate("On")
        ' Val of a checked box is -1 and of an unchecked box 0, so all three checked gives -3
        ' (only Off enabled), none checked gives 0 (only On enabled), and any mix enables both.
        i = CInt(Val(chk1.Checked) + Val(chk2.Checked) + Val(chk3.Checked))
        If i = -3 Then
            cmdPhaseOff.Enabled = True
            cmdPhaseOn.Enabled = False
        ElseIf i = 0 Then
            cmdPhaseOff.Enabled = False
            cmdPhaseOn.Enabled = True
        Else
            cmdPhaseOff.Enabled = True
            cmdPhaseOn.Enabled = True
        End If
    End Sub


    '******************************************** FUNCTIONS DESIGNED TO BE COMMON ACROSS ALL FORMS************************************
#Region "Menu Items"

    ''' <summary>
    ''' Adds seven ReportInfo rows: Title, TestName, Reporter, CreatedDate, TestDate, AssetName and
    ''' AssetLocation. Each display label comes from the first row of the DataAnalysis_Header table
    ''' in the report label definitions. Any exception is swallowed, so a missing table or column
    ''' leaves the rows added so far.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim tble As DataTable
            Dim row As DataRow
            Dim repDefsDs As DataSet
            Dim graphInfoTbl As DataTable
            Dim graphInfoNewRow As DataRow

            graphInfoTbl = atd.power.pw_Harm.dsChartXML.Tables("ReportInfo")
            ' Load report definitions
            repDefsDs = Report.getReportLabelDef()
            ' Add information to ReportInfo
            row = graphInfoTbl.NewRow
            row.Item("Name") = "Title"
            row.Item("Display_Name") = repDefsDs.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim sTitle As String = ReportTitle.Generate(assemblyLocation, CInt(atd.power.pw_Harm.FormID(CInt(atd.com.m_TestTypeId))), "ShortTitle")
            ' The title combines the short title with the asset and test time, e.g. "<short title>
            ' (<asset> - <test date time>)".
            row.Item("Value") = $"{sTitle} ({atd.com.m_AssetName} - {atd.com.m_GMTDisplayTestDateTime})"
            graphInfoTbl.Rows.Add(row)

            row = graphInfoTbl.NewRow
            row.Item("Name") = "TestName"
            row.Item("Display_Name") = repDefsDs.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            row.Item("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.power.pw_Harm.FormID(CInt(atd.com.m_TestTypeId))), "FullTitle")
            graphInfoTbl.Rows.Add(row)

            row = graphInfoTbl.NewRow
            row.Item("Name") = "Reporter"
            row.Item("Display_Name") = repDefsDs.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            row.Item("Value") = atd.com.m_AgentName
            graphInfoTbl.Rows.Add(row)

            row = graphInfoTbl.NewRow
            row.Item("Name") = "CreatedDate"
            row.Item("Display_Name") = repDefsDs.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is today's date as MM/dd/yyyy, unlike TestDate, which uses the
            ' stored display string.
            row.Item("Value") = Format(Now, "MM/dd/yyyy")
            graphInfoTbl.Rows.Add(row)

            row = graphInfoTbl.NewRow
            row.Item("Name") = "TestDate"
            row.Item("Display_Name") = repDefsDs.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            row.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            graphInfoTbl.Rows.Add(row)

            row = graphInfoTbl.NewRow
            row.Item("Name") = "AssetName"
            row.Item("Display_Name") = repDefsDs.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            row.Item("Value") = atd.com.m_AssetName
            graphInfoTbl.Rows.Add(row)

            row = graphInfoTbl.NewRow
            row.Item("Name") = "AssetLocation"
            row.Item("Display_Name") = repDefsDs.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            row.Item("Value") = atd.com.m_AssetLocation
            graphInfoTbl.Rows.Add(row)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub AddChartInfo()
        Try
            Dim code As Integer

            ' AddChartInfo as specific to each form, add call correctly
            _chartingRef.AddChartInfo(atd.power.pw_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Adds the single GraphInfo row that UpdateGraphInfo later edits as row 0. Displayed_Data and
    ''' Scale start empty, and the scale label comes from DataAnalysis_Report.
    ''' </summary>
    Private Sub AddGraphInfo()
        Dim GraphInfoTbl As DataTable
        Dim graphInfoNewRow As DataRow
        Try
            Dim repDefsDs As DataSet
            ' Load report definitions
            repDefsDs = Report.getReportLabelDef()
            ' Add information to graphinfo table
            GraphInfoTbl = atd.power.pw_Harm.dsChartXML.Tables("GraphInfo")
            graphInfoNewRow = GraphInfoTbl.NewRow
            graphInfoNewRow.Item("ShowGraph") = ("True")
            graphInfoNewRow.Item("Name") = ("Power Harmonics")
            graphInfoNewRow.Item("Type") = "Bar"
            graphInfoNewRow.Item("Displayed_Data") = ""
            graphInfoNewRow.Item("Scale_Display_Name") = repDefsDs.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            graphInfoNewRow.Item("Scale") = ""
            GraphInfoTbl.Rows.Add(graphInfoNewRow)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' PlotMode 1 is written as "Linear" and any other value as "DB". Scale stays empty at Full
    ''' zoom and otherwise takes the chosen entry, e.g. "x 8" for index 3.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Dim GraphInfoDt As DataTable
        Try
            GraphInfoDt = atd.power.pw_Harm.dsChartXML.Tables("GraphInfo")
            If PlotMode = 1 Then
                GraphInfoDt.Rows(0).Item("Displayed_Data") = "Linear"
            Else
                GraphInfoDt.Rows(0).Item("Displayed_Data") = "DB"
            End If
            If cboScale.SelectedIndex = 0 Then
                GraphInfoDt.Rows(0).Item("Scale") = ""
            Else
                GraphInfoDt.Rows(0).Item("Scale") = CType(cboScale.SelectedItem, Object)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires for the button being unchecked as well. The test skips that event and a
    ''' click when the plot is already linear, so the data is never converted twice.
    ''' </summary>
    Private Sub optLinear_Checked(ByVal sender As Object, ByVal e As EventArgs) Handles optLinear.CheckedChanged
        If PlotMode = LinearPlot Or optLinear.Checked = False Then Exit Sub
        SelectOptLinear()
    End Sub

    ''' <summary>
    ''' After converting, zoom returns to Full. If the index is already 0, setting it again raises
    ''' no SelectedIndexChanged, so ChartZoom is called directly. Otherwise setting the index to 0
    ''' zooms through cboScale_SelectedIndexChanged, but only while isFormInitialize is True.
    ''' </summary>
    Private Sub SelectOptLinear()
        PowerHarmonicsChartPlotting.ConvertAndPlotLinear(atd, chart, isFormInitialize)
        PlotMode = LinearPlot
        If cboScale.SelectedIndex = 0 Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), cboScale.SelectedIndex, ScrollHChart)
        Else
            cboScale.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Mirrors optLinear_Checked: the unchecking event and a repeat selection of dB are ignored.
    ''' </summary>
    Private Sub optDB_Checked(ByVal sender As Object, ByVal e As EventArgs) Handles optDB.CheckedChanged
        If PlotMode = dBPlot Or optDB.Checked = False Then Exit Sub
        SelectOptDB()
    End Sub

    ''' <summary>
    ''' Same zoom reset as SelectOptLinear, applied after the dB conversion.
    ''' </summary>
    Private Sub SelectOptDB()
        PowerHarmonicsChartPlotting.ConvertAndPlotDB(atd, chart, isFormInitialize)
        PlotMode = dBPlot
        If cboScale.SelectedIndex = 0 Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), cboScale.SelectedIndex, ScrollHChart)
        Else
            cboScale.SelectedIndex = 0
        End If
    End Sub

#End Region


#Region "Form Control/Resize Handling"

    ''' <summary>
    ''' Show All starts checked, which matches the bottom panel being visible, so a first Show All
    ''' click exits at once.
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
    ''' The early exit stops the height from growing twice. Otherwise the form grows by the panel
    ''' height so the chart keeps its size while the bottom panel returns.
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
    ''' Shrinks the form by the panel height as the panel hides, keeping the chart area unchanged;
    ''' repeated clicks exit early.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub
        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width
        Me.Height = Me.Height - PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

#End Region


#Region "Chart Mouse Events"
    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    Private Sub chart_MouseMove(sender As Object, e As MouseEventArgs) Handles chart.MouseMove
        Dim dragItems As C1.Win.C1Chart.C1Chart()
        ' A drag starts only with the left button held and either Ctrl pressed or the pointer over
        ' a legend entry. It passes the form id for the current test type and the current zoom
        ' index.
        If e.Button = MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.LegendEntry Then
                dragItems = {chart, ChartLegend}
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.power.pw_Harm.FormID(CInt(atd.com.m_TestTypeId)), atd.power.pw_Harm.FormID(CInt(atd.com.m_TestTypeId)), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub



#End Region


    ''' <summary>
    ''' Saves through a SavePowerData wrapper around atd and returns True whatever SaveTest does.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function

#End Region

#End Region

End Class
