' Shows a current spectrum for one test as a chart with a movable vertical cursor, alarm and alert
' lines, and two read-only grids of peak, cursor and RMS values. FormInitialize must run before
' the user works with the form. It builds the chart through DCGraphs, caches five series by
' position, fills the zoom and tolerance lists, writes the grids and seeds the chart dataset with
' chart, report and graph rows. Only then does it set isFormInitialize, which lets the zoom and
' scroll handlers act. Check boxes go through ChgSeriesStatus to show or hide series and keep
' chart labels attached to the I1 series. Cursor moves, peak searches and speed selection all end
' in DisplayGridSpectrum, and speed or correction changes are written back to the test data, which
' is then marked unsaved.
Option Explicit On
Option Infer On

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports C1.Win.C1Chart
Imports Emax.belmemex.emax.calculations
Imports FarPoint.Win.Spread
Imports ZenroLin.Simplified
Imports ZenroLin.belmemex.emax.ActiveTestData.clsRotorEvaluation
Imports ZenroLin.belmemex.emax.ResultsBaseClass.clsReportInfo
Imports ZenroLin.belmemex.emax.ResultsBaseClass
Imports ZenroLin.belmemex.emax
Imports ZenroLin
Imports belmemex.util
Imports belmemex.util.methodInterface
Imports belmemex.util.methodInterfaceObjects
Imports Util

''' <summary>
''' Implements IFormStackable and ISaveTestData so a host can show, close and save this form through
''' those interfaces; saving goes through SaveRotorEvaluationData.
''' </summary>
Public Class DCCurrentSpectrumForm
    Implements ZenroLin.Simplified.IFormStackable
    Implements ISaveTestData

    ''' <summary>
    ''' Stays False until FormInitialize finishes. The zoom and scroll handlers check it, so the
    ''' events raised while the combo box and slider are being set up do not act on a half-built
    ''' chart.
    ''' </summary>
    Public isFormInitialize As Boolean
    Dim _refs As ReferenceObjects
    Private _dcGraphs As DCGraphs

    ''' <summary>
    ''' Late-bound charting component. Calls on it are resolved at run time, so a member it lacks
    ''' fails only when that call is reached.
    ''' </summary>
    Private _chartingRef As Object
    Private Report As Object
    Private TestSelection As Object

    Private vType As New ZenroLin.belmemex.emax.ActiveTestData
    ''' <summary>
    ''' Built in FormInitialize; WindowsFunctionChanged uses it to recalculate the spectrum before
    ''' the chart is rebuilt.
    ''' </summary>
    Private _rotEval As RotEval
    Private InputSpeed As Integer
    Private NPBars As Single
    Private CursorName As String
    ''' <summary>
    ''' Index of the chart series that labels attach to: 0 while I1 is shown and -1 when it is
    ''' hidden. ClearTableLabel does nothing at -1.
    ''' </summary>
    Private firstAvailableSeries As Short
    ''' <summary>
    ''' Point index in the RotEval x data that matches the cursor; DisplayGridSpectrum finds it and
    ''' uses it to read the I1 amplitude under the cursor.
    ''' </summary>
    Private selectedPoint As Long
    Friend assemblyLocation As String
    'Chart Series
    Dim cLinelegend_I1 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Series references taken by position from the primary chart group: 0 is I1, 1 alarm, 2 alert,
    ''' 3 the blue line and 4 the vertical cursor. Every chart rebuild replaces the series, so each
    ''' rebuild path assigns these again before they are read.
    ''' </summary>
    Dim cLineChart_I1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_Alarm As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_Alert As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_Blue As C1.Win.C1Chart.ChartDataSeries
    Dim cLineChart_VLine As C1.Win.C1Chart.ChartDataSeries

    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu

    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Row of gridTestData that receives the I1 RMS value; DisplayGridTestData sets it to 2 when
    ''' initializing.
    ''' </summary>
    Dim gr_RMS_I1 As Short
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCLOSE As Integer = 20
    Private Const WM_CLOSE As Integer = 16

    Dim whatisit As String
    Dim _buttonX As Boolean = False

    Private _altF4 As Boolean = False

    Private ReadOnly Property UI As Object
        Get
            Return _refs.UI
        End Get
    End Property

    ''' <summary>
    ''' testData is stored before InitializeComponent, so it is already set when designer code runs.
    ''' The charting component taken here is fetched again in FormInitialize from the UI reference.
    ''' </summary>
    Public Sub New(ByRef testData As ZenroLin.belmemex.emax.ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        Me._refs = refs
        atd = testData
        InitializeComponent()

        _dcGraphs = New DCGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
    End Sub

#Region "ZenroLin.belmemexItems.IformBase implementations"

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
        End Set
    End Property

    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal value As Object)
            TestSelection = value
        End Set
    End Property

#End Region

    Public WriteOnly Property setCursorName() As String
        Set(ByVal value As String)
            CursorName = value
        End Set
    End Property

    ''' <summary>
    ''' Records this form's hash code as the selected open form in the UI, so the host can tell
    ''' which form is active.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        UI.openFormData.selectedForm = GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the shared CloseAll flag before closing; Form_Closed sees it and releases the child
    ''' forms as well.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        atd.com.CloseAll = True
        Close()
    End Sub

    Private Sub SaveTestDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveTestData()
    End Sub

    Private Sub SaveChangedDataMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Exports the series of the primary chart group to a temporary spreadsheet and then writes it
    ''' to the chosen file. The suggested name carries a 14-digit timestamp from the yyyyMMddHHmmss
    ''' format.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            Dim tmpSpreadsheet As New FpSpread
            Dim saveFile As New SaveFileDialog

            saveFile.DefaultExt = "xml"
            saveFile.CheckFileExists = False
            saveFile.InitialDirectory = UI.GetFileSaveLocation
            saveFile.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            saveFile.Title = MultiLang.Translate("Save Data")

            saveFile.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            If saveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The chosen folder is remembered as the next default location before the export
                ' runs, even if the export then fails.
                UI.UpdateDefaultSaveLocation(saveFile.FileName)

                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, tmpSpreadsheet, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                ' SaveExcel reports failure by returning False, so this message box is the only
                ' sign of a failed write.
                If Not (tmpSpreadsheet.SaveExcel(saveFile.FileName)) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim formTitle As String

        Try

            formTitle = Me.Text
            ' A title of the form 'prefix | name' keeps only the trimmed part after the bar, and
            ' any other number of parts keeps the full text. For example, 'Pump A | Current
            ' Spectrum' becomes 'Current Spectrum'.
            Dim title() As String = formTitle.Split("|"c)

            If title.Length = 2 Then
                formTitle = title(1).Trim
            End If

            chart.Header.Text = formTitle

            ' The header is shown only while the image is produced. It is hidden again on both the
            ' success and the error path, so the on-screen chart does not keep it.
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, formTitle)
            chart.Header.Visible = False

        Catch es As Exception
            chart.Header.Visible = False
            MessageBox.Show(MultiLang.Translate("The following error occurred:") & Environment.NewLine & es.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Print(PrintRange.AllPages)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Print(True)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Builds a diagnostic message request from the test's asset identifiers and hands it to the
    ''' messaging component by method name. Any failure is shown through Debug.DisplayError and does
    ''' not propagate.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim _msgCenter As Object
        Dim _msgCenterInterface As New composeDiagnosticMsg
        Try
            _msgCenter = UI.getComponentRef("Messaging")
            _msgCenterInterface.AssetOrgSite = atd.com.m_AssetOrgSite
            _msgCenterInterface.MsgTypeId = 1
            _msgCenterInterface.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            _msgCenterInterface.TestTypeID = CInt(atd.com.m_TestTypeId)
            _msgCenterInterface.AssetName = atd.com.m_AssetName
            _msgCenterInterface.AssetUUID = atd.com.m_AssetUUID
            _msgCenter.methodInterface("composeDiagnosticMsg", _msgCenterInterface)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Set new speed from cursor position--via mouse click
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SelectSpeed()
        Try
            ' change  attributes for spectrum cursor from speed
            If CType(cLineChart_VLine.Display, C1.Win.C1Chart.SeriesDisplayEnum) = C1.Win.C1Chart.SeriesDisplayEnum.Show Then
                atd.RotEval.FPFreq = cLineChart_VLine.X(0)

                ' Synchronous speed comes from the test's peak frequency, pole count and mode, not
                ' from the cursor. The cursor frequency is clamped to zero only after this
                ' calculation.
                atd.RotEval.Spec.SynchSpeed = EmaxCalculations.SyncSpeed(atd.com.vType.MaxAmpFreq1_111, atd.com.m_NPPoles, atd.com.m_Mode)

                If atd.RotEval.FPFreq < 0 Then atd.RotEval.FPFreq = 0

                ' Below synchronous speed, the view centers on the cursor, the cursor snaps to a
                ' nearby peak and its cells are refreshed, then a fresh RotEval recomputes speed
                ' and slip. At or above synchronous speed, slip is simply set to zero.
                If atd.RotEval.Speed < atd.RotEval.Spec.SynchSpeed Then
                    _chartingRef.CenterAxisOnPoint(chart, atd.RotEval.FPFreq, atd.RotEval.Spec.chGroup_Prm, 0)
                    _chartingRef.MoveToPeak(chart, atd.RotEval.Spec.chGroup_Prm, 6, atd.RotEval.FPFreq)
                    DisplayGridSpectrum(False)
                    Dim speedRotEval As New RotEval(ReferenceObjects.CreateReferenceObject(UI), atd)
                    speedRotEval.calcSpeedAndSlip()
                Else
                    atd.RotEval.Slip = 0
                End If
                ' Both branches refresh the test data grid. The changed speed values are then
                ' written back through SaveRotorEvaluationData and the data is marked unsaved.
                DisplayGridTestData(False)

                Dim saveRotorEvalData As New SaveRotorEvaluationData(atd)
                saveRotorEvalData.Update_RotEval_SpeedChanged()
                setDataSaved(atd, False)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Corrections are refused for tech type 9 with a message. Otherwise a modal correction
        ' dialog receives the test data, this form and the assembly location, and it is disposed
        ' once closed.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim correctionForm As New FormCorrectionsDialog(_refs, Me)
        correctionForm.SetActiveTestData = atd
        correctionForm.SetParentForm = Me
        correctionForm.setUiRef(UI)
        correctionForm.SetAssemblyLocation = assemblyLocation
        correctionForm.FormInitialize()
        correctionForm.StartPosition = FormStartPosition.CenterParent
        correctionForm.ShowDialog(Me)
        correctionForm.Dispose()

    End Sub

    ''' <summary>
    ''' Callable from outside the form; it refreshes the rotor evaluation display from the current
    ''' test data and marks the data unsaved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()

        DisplayUpdater.UpdateRotEval(atd, isFormInitialize, 2)
        setDataSaved(atd, False)

    End Sub

    Private Sub ShowPatternsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


        ' Toggles the menu check first, then applies the new state to series 0 through 3 of the
        ' primary group on both the chart and the legend so the two stay in step.
        changeMenuButtonCheck(CType(ShowPatternsMenu, ToolStripMenuItem))
        _chartingRef.SetPatternUse(chart, atd.RotEval.Spec.chGroup_Prm, 0, 3, CType(ShowPatternsMenu, ToolStripMenuItem).Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.RotEval.Spec.chGroup_Prm, 0, 3, CType(ShowPatternsMenu, ToolStripMenuItem).Checked)
        chart.Refresh()
        ChartLegend.Refresh()

    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Works the same way as the pattern toggle, for markers: the check flips first and its new
        ' value goes to both the chart and the legend.
        changeMenuButtonCheck(CType(ShowMarkersMenu, ToolStripMenuItem))

        _chartingRef.SetMarkerUse(chart, atd.RotEval.Spec.chGroup_Prm, 0, 3, CType(ShowMarkersMenu, ToolStripMenuItem).Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.RotEval.Spec.chGroup_Prm, 0, 3, CType(ShowMarkersMenu, ToolStripMenuItem).Checked)
        chart.Refresh()
        ChartLegend.Refresh()

    End Sub

    ''' <summary>
    ''' Inverts Checked; callers read the new value right after this returns.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuButton As ToolStripMenuItem)
        With menuButton
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)

        ' Brings the window named by the clicked menu item's text to the front. sender is
        ' late-bound and must expose a text member.
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
        ' A checked item means the named form is already open, so the click closes it. An
        ' unchecked item looks up the form name in XML, creates the form, shows it and refreshes
        ' the UI. Nothing happens when either lookup returns Nothing.
        If sender.checked Then
            Dim formObject = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, atd)
            If Not IsNothing(formObject) Then formObject.Close()
        Else
            Dim FormName As String = FormControlSharedMethods.GetNameFromXML(sender.text, atd)
            Dim formObject = FormInitializer.InitForm(atd, FormName)
            If Not IsNothing(formObject) Then formObject.show() : UI.refresh()
        End If
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Child forms are released only when the close came from Close All.
        If (atd.com.CloseAll) Then
            ReleaseChildren(atd)
        End If
    End Sub

    Public Sub UpdateAssetHealth(asset_UUID As String, asset_org_site As String, HealthName As String, HealthRGBColor As String, HealthLevelID As String)


        Try
            ' Ignores updates whose health level already matches the stored one, as well as
            ' updates for another asset, since both UUID and org site must match. Any exception is
            ' discarded.
            If atd.com.m_HealthLevelID = HealthLevelID Then Exit Sub
            If atd.com.m_AssetUUID = asset_UUID And atd.com.m_AssetOrgSite = asset_org_site Then
                atd.com.m_HealthLevelID = HealthLevelID
                atd.com.m_HealthName = HealthName
                atd.com.m_HealthColor = General.convertRGBStringToInteger(HealthRGBColor)
                UpdatehealthLevel(atd, False, HealthName, HealthRGBColor)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub

    Public Function FormInitialize() As Boolean
        ' Must run once after construction and before the form is used. Returns True on success
        ' and rethrows any failure.
        Try
            Dim cSeries As ChartDataSeriesCollection
            Dim cSeries_legend As ChartDataSeriesCollection

            Spreads.defaultGridSetup(gridSpectrum, OperationMode.ReadOnly)
            Spreads.defaultGridSetup(gridTestData, OperationMode.ReadOnly)

            ' Takes the charting component from the UI reference, replacing the one obtained in
            ' the constructor.
            _chartingRef = UI.getComponentRef("Charting")

            _rotEval = New RotEval(_refs, atd)
            NPBars = atd.com.m_NPBars

            ' Builds both the chart and its legend. The series picked below by index rely on this
            ' call creating at least five series in the primary group.
            _dcGraphs.CurrentSpectrum(chart, ChartLegend, atd)

            cSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = cSeries(0)
            cLineChart_Alarm = cSeries(1)
            cLineChart_Alert = cSeries(2)
            cLineChart_Blue = cSeries(3)
            cLineChart_VLine = cSeries(4)

            'ChartLegend Series
            cSeries_legend = ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = cSeries_legend(0)

            'Setup Controls
            chkI1.Checked = True
            chkAlarms.Checked = True
            ' Setting the box True and then False raises two CheckStateChanged events.
            ' ChgSeriesStatus therefore hides the cursor line and disables the cursor buttons even
            ' if the box started unchecked, where a single assignment of False would raise no
            ' event.
            chkVerticle.Checked = True
            chkVerticle.Checked = False

            ' The zoom list is 'Full' followed by powers of two. Counter runs from 1 to 7, giving
            ' x 2, x 4, x 8, x 16, x 32, x 64 and x 128 at indices 1 to 7.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            Dim Counter As Short = 1
            Do
                ' Add the zoom factor selection to the combo box
                Me.cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", 2 ^ Counter))
                Counter += 1
                If Counter > 7 Then Exit Do
            Loop

            ' Index 4 is 'x 16'. isFormInitialize is still False here, so the zoom handler ignores
            ' this change, and SetSlider below sets up the axis and scroll bar directly.
            cboScale.SelectedIndex = 4     ' Initial zoom factor setting

            ' Set up the horizontal scroll bar
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            ' Add numbers to the tolerance combo box
            Dim i As Short
            ' Tolerance values run from 3 to 21, so an item's value is always its index plus 3;
            ' cmdFindPeak relies on that.
            For i = 3 To 21
                With Me.cboTolerance.Items
                    .Add(i)
                End With
            Next

            ' Index 3 selects a tolerance of 6.
            Me.cboTolerance.SelectedIndex = 3

            DisplayGridSpectrum(True)
            DisplayGridTestData(True)

            lblValProbeSetting.Text = GetProbeIdDisplay(Me, CShort(atd.RotEval.ProbeSetting), Nothing)

            'Add chart XML
            atd.RotEval.Spec.dsChartXML = New DataSet("RotEvalSpectrum")
            ' The chart dataset must exist before the three Add calls, which write rows into its
            ' tables.
            _chartingRef.CreateChartDataSet(atd.RotEval.Spec.dsChartXML)
            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()
            ' Set only after every setup event has fired, which turns on the zoom and scroll
            ' handlers.
            isFormInitialize = True

            MultiLang.TranslateSpreadSheet(gridSpectrum)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.RotEval.Spec.FormID(CInt(atd.com.m_TestTypeId))

            ' Starts in graph-only mode: the bottom panel is hidden and the form shrinks by its
            ' height.
            MenuShowGraphOnly()
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns False without touching the chart when the spectrum recalculation fails. Otherwise it
    ''' rebuilds the chart, reassigns the cached series, reapplies the check box states and slider,
    ''' saves the window function settings and refreshes both grids.
    ''' </summary>
    Private Function WindowsFunctionChanged() As Boolean

        Dim cSeries As ChartDataSeriesCollection
        Dim cSeries_legend As ChartDataSeriesCollection

        If Not _rotEval.CalcSpectrum(False, True, 1) Then Exit Function

        _dcGraphs.CurrentSpectrum(chart, ChartLegend, atd)

        cSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
        cLineChart_I1 = cSeries(0)
        cLineChart_Alarm = cSeries(1)
        cLineChart_Alert = cSeries(2)
        cLineChart_Blue = cSeries(3)
        cLineChart_VLine = cSeries(4)
        'ChartLegend Series
        cSeries_legend = ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
        cLinelegend_I1 = cSeries_legend(0)

        _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

        setLinesToShow()

        Dim saveRotorEvalData As New SaveRotorEvaluationData(atd)
        saveRotorEvalData.Update_RotEval_WinFunctions()

        DisplayGridSpectrum(True)
        DisplayGridTestData(True)
        WindowsFunctionChanged = True

    End Function

    Public Sub DisplayChanged()
        ' This subroutine redisplays the graph when user clicks on the apply changes button
        ' Dealing Set up new zoom setting for the horizintal scroll bar
        Try

            Dim cSeries As ChartDataSeriesCollection
            Dim cSeries_legend As ChartDataSeriesCollection

            ' Rebuilding the chart replaces its series, so the cached references are fetched again
            ' and the check box states reapplied before anything reads them.
            _dcGraphs.CurrentSpectrum(chart, ChartLegend, atd)

            cSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLineChart_I1 = cSeries(0)
            cLineChart_Alarm = cSeries(1)
            cLineChart_Alert = cSeries(2)
            cLineChart_Blue = cSeries(3)
            cLineChart_VLine = cSeries(4)
            'ChartLegend Series
            cSeries_legend = ChartLegend.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
            cLinelegend_I1 = cSeries_legend(0)

            setLinesToShow()


            ' Resets the zoom to x 16. Because isFormInitialize is True, this fires the zoom
            ' handler and stores the index, but only if the index actually changes, so SetSlider
            ' is also called explicitly.
            cboScale.SelectedIndex = 4
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)

            DisplayGridSpectrum(True)
            DisplayGridTestData(True)

            lblValProbeSetting.Text = GetProbeIdDisplay(Me, CShort(atd.RotEval.ProbeSetting), Nothing)

            ' Updates the probe setting held in the chart dataset to match the label. Any error
            ' during the rebuild is discarded, which can leave it partly applied.
            _chartingRef.EditChartInfo(atd.RotEval.Spec.dsChartXML, "", lblValProbeSetting.Text, "", True)

        Catch e As Exception
        End Try
    End Sub



    ''' <summary>
    ''' Sets the defaults for the lines shown based on which check-boxes are checked.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim c(1) As CheckBox
        Dim i As Int16

        c(0) = chkAlarms
        c(1) = chkI1

        ' Each box goes to ChgSeriesStatus twice, and both calls read the same Checked value, so
        ' the current state is applied to the freshly cached series. chkVerticle is not in the
        ' list, so the cursor line keeps whatever display state the rebuild gave it.
        For i = 0 To c.GetUpperBound(0)
            'Set the defaults for chgIn between spectrums.
            ChgSeriesStatus(c(i))
            'Set specific to show spectrum.
            ChgSeriesStatus(c(i))
        Next

    End Sub

    Private Sub DisplayGridTestData(ByVal initialize As Boolean)
        'Displays the RMS value of I1 in the test data SpreadSheet
        Try
            Dim sh1 As SheetView


            ' The RMS value goes in column 1 with two decimals. Errors are discarded, which leaves
            ' the cell unchanged.
            sh1 = Me.gridTestData.ActiveSheet
            If initialize Then
                gr_RMS_I1 = 2
            End If

            'Display RMS current values
            sh1.Cells(gr_RMS_I1, 1).Text = Format(atd.RotEval.Spec.CurrentTotRMS1_Spectrum, "#.00")

        Catch ex As Exception
        End Try

    End Sub

    Private Sub DisplayGridSpectrum(ByVal initialize As Boolean)
        'Displays the peak and cursor values of I1 in the spectrum SpreadSheet
        Try
            Dim sh1 As SheetView
            sh1 = Me.gridSpectrum.ActiveSheet

            ' Row 1 holds frequency and row 2 amplitude. Column 1 is the spectrum peak, written
            ' only on initialize, and column 2 is the cursor, refreshed on every call.
            If initialize Then
                ' Initialize the common spectrum values
                sh1.Cells(1, 1).Text = Format(atd.RotEval.Spec.MaxAmpFreq1_Spectrum, "#.000")
                sh1.Cells(2, 1).Text = Format(atd.RotEval.Spec.MaxAmp1_Spectrum, "#.00")
            End If

            ' apply new cursor value to show in cursor columns
            selectedPoint = ChartDataPoints.FindPoint(atd.RotEval.m_xPointData, cLineChart_VLine.X(0), atd.com.m_Mode)
            ' selectedPoint is the point in the RotEval x data that matches the cursor x. Its I1
            ' amplitude is kept in SpeedAmpA and shown with two decimals. Errors are discarded, so
            ' cells may keep their old values.
            sh1.Cells(1, 2).Text = Format(cLineChart_VLine.X(0), "#.000")
            atd.RotEval.SpeedAmpA = CType(cLineChart_I1.Y(selectedPoint), Single)
            sh1.Cells(2, 2).Text = Format(atd.RotEval.SpeedAmpA, "#.00")

        Catch ex As Exception
        End Try

    End Sub

    Private Sub UpdateLabels()

        ' Makes every chart label visible and re-anchors it to firstAvailableSeries. Each label's
        ' Name must parse as a point index, and the label takes that point's Y from the series;
        ' for example, a label named '120' takes Y(120).
        Dim l As ChartLabels = chart.ChartLabels
        Dim lCol As LabelsCollection = l.LabelsCollection
        Dim nLabels As Integer
        Dim nLabel As Integer
        Dim X As Single
        Dim ptIndex As Long

        'Make sure that they are all visible
        nLabels = lCol.Count
        For nLabel = 0 To nLabels - 1
            l(nLabel).Visible = True
        Next

        For nLabel = 0 To nLabels - 1
            ptIndex = CType(l(nLabel).Name, Long)
            X = CType(chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData(firstAvailableSeries).Y(ptIndex), Single)
            l(nLabel).AttachMethodData.SeriesIndex = firstAvailableSeries
            l(nLabel).AttachMethodData.Y = X
        Next
    End Sub

    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        'ZOOM IN/OUT THE GRAPH
        If isFormInitialize = True Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.RotEval.Spec.ScaleIndex = sender.SelectedIndex
        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        'Moves the spectrum from left to right for larger zoom factors
        If isFormInitialize = True Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm), ScrollHChart)
        End If
    End Sub

    Private Sub chkI1_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI1.CheckStateChanged
        ' Just call key ChkStatus
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub

    Private Sub chkI2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Just call key ChkStatus
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub

    Private Sub chkI3_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub

    Private Sub chkAlarms_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAlarms.CheckStateChanged
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub

    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        ChgSeriesStatus(CType(sender, CheckBox))
    End Sub

    ''' <summary>
    ''' Chooses the series to hide or show by the check box Name, so a renamed box no longer has any
    ''' effect. Afterwards, labels follow I1: while chkI1 is checked they are re-anchored to series
    ''' 0 if the first label sits on another series; otherwise every label is hidden and detached
    ''' with index -1.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        Try
            Dim sh1 As SheetView
            Dim IsChecked As Boolean
            Dim sDisplay As SeriesDisplayEnum

            sh1 = Me.gridSpectrum.ActiveSheet
            ' Check to see if the specified flag is checked
            IsChecked = c.Checked


            sDisplay = SeriesDisplayEnum.Hide
            If IsChecked Then sDisplay = SeriesDisplayEnum.Show
            Select Case c.Name
                Case "chkI1"
                    cLineChart_I1.Display = sDisplay
                    cLinelegend_I1.LegendEntry = IsChecked
                    ' Row 2 of the spectrum grid holds the I1 amplitudes, so it is shown only
                    ' together with the I1 line.
                    sh1.Rows(2).Visible = IsChecked
                Case "chkAlarms"
                    cLineChart_Alarm.Display = sDisplay
                    cLineChart_Alert.Display = sDisplay
                    cLineChart_Blue.Display = sDisplay
                Case "chkVerticle"
                    cLineChart_VLine.Display = sDisplay
                    ' The cursor buttons are enabled only while the cursor line is visible.
                    cmdAddBoth.Enabled = IsChecked
                    cmdAddLabels.Enabled = IsChecked
                    cmdAddTables.Enabled = IsChecked
                    cmdLeft.Enabled = IsChecked
                    cmdRight.Enabled = IsChecked
                    cmdFindPeak.Enabled = IsChecked
            End Select

            ' Deal with the labels
            Dim l As ChartLabels
            Dim lCol As LabelsCollection
            Dim nLabels As Integer
            Dim firstSeries As Integer
            l = chart.ChartLabels
            lCol = l.LabelsCollection
            nLabels = lCol.Count
            If nLabels > 0 Then
                firstSeries = l(0).AttachMethodData.SeriesIndex
                Dim bAvailable As Boolean = True
                ' bAvailable is always True, so this branch simply tests chkI1.Checked.
                If bAvailable = Me.chkI1.Checked Then
                    firstAvailableSeries = 0
                    If firstSeries <> 0 Then
                        UpdateLabels()
                    End If
                Else
                    firstAvailableSeries = -1
                    Dim i As Integer
                    For i = 0 To nLabels - 1
                        l(i).Visible = False
                        l(i).AttachMethodData.SeriesIndex = -1
                    Next
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        ' This handles the procedure when the left arrow key is pressed
        MoveCursor("left")
    End Sub

    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        ' This handles the procedure when the right arrow key is pressed
        MoveCursor("right")
    End Sub

    Private Sub MoveCursor(ByVal Direction As String)

        ' Moves the vertical cursor one step along X, -1 for left and +1 for right, then refreshes
        ' the cursor cells. 'up' and 'down' are accepted but do nothing, and errors are discarded.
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

        Catch e As Exception
        End Try

    End Sub

    Private Sub cmdFindPeak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        ' This subroutine looks for the maximum point that is within a tolerance level ( d'b )of the Active Point
        Dim xValue As Double
        ' Searches series 0 (I1) around the cursor with a tolerance of the selected index plus 3,
        ' which equals the item's value; for example, index 3 gives 6.
        Dim cSeries As ChartDataSeriesCollection

        ' Get the value of the series
        cSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.SeriesList
        ' Find the appropriate point
        xValue = _chartingRef.GetPeakAtX(cSeries.Item(0), cLineChart_VLine.X.Item(0), cboTolerance.SelectedIndex + 3)

        ' Position the vertical line at the position of the active point
        _chartingRef.MoveVerticle(cLineChart_VLine, xValue)

        ' The grid then shows the cursor at its new x and the I1 amplitude there.
        DisplayGridSpectrum(False)

    End Sub

    Private Sub showHarmonics(ByVal displayHarmonics As Boolean)
        '*************************************************************************
        'adding a run of harmonics for spectrum chart for the 'I1' series.
        'the x and y value of each point is taken from the I1 series at the
        'multiples of the peak frequency.
        '*************************************************************************

        Dim f As Long
        Dim minX, maxX As Double
        Dim cSeries As ChartDataSeriesCollection
        Dim iSeries As Integer
        Dim iPoint As Long

        Dim x(0) As Single, y(0) As Single

        ' Index into the series collection
        Dim iXHarmonic As Integer
        Dim iPointPerHz As Single
        Dim correctionFactor As Single
        Dim isPSeriesMotor As Boolean

        ' Clear the series
        cSeries = chart.ChartGroups(atd.RotEval.Spec.chGroup_Sec).ChartData.SeriesList
        ' The secondary group holds only harmonic markers, so it is emptied first. This also makes
        ' each new series' index equal iXHarmonic.
        cSeries.RemoveAll()

        ' Return if no harmonics to show
        If Not displayHarmonics Then Exit Sub

        ' Find out the v1 series
        iSeries = -1
        ' Harmonics are drawn only against I1, series 0; with I1 hidden, nothing is added.
        If chkI1.Checked Then iSeries = 0
        If iSeries = -1 Then Exit Sub

        ' Find the maximum and minimum X value
        minX = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.MinX
        maxX = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.MaxX
        ' Points per Hz assumes x starts near zero. For example, 4096 points with maxX 1024 give 4
        ' points per Hz, so a 200 Hz harmonic maps to point 800.
        iPointPerHz = chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(iSeries).X.Length / maxX

        ' The peak frequency is rounded to a whole Hz before stepping. A result of zero, such as
        ' from a peak below 0.5 Hz, means no harmonics are drawn.
        f = CType(atd.RotEval.Spec.MaxAmpFreq1_Spectrum, Long)
        If f = 0 Then
            Exit Sub
        End If

        iXHarmonic = 0

        ' On P-Series motors the harmonics in the odd bins lie slightly below a straight multiple
        isPSeriesMotor = DataTechType.IsPSeries(atd.com, UI)
        ' For P-Series motors, 0.99785 shrinks the point index, and it is reset to 1 when the
        ' sampling frequency is below 12000.
        correctionFactor = 0.99785
        If isPSeriesMotor And atd.RotEval.SampFreq < 12000 Then
            correctionFactor = 1
        End If

        ' Each step adds the unrounded peak frequency to the rounded total and rounds the sum, so
        ' a peak of 50.4 gives 50, 100, 150 and so on. Frequencies below minX are skipped but
        ' still advance the loop.
        Do While f <= maxX
            If f >= minX Then

                cSeries.AddNewSeries()
                cSeries.Item(iXHarmonic).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                cSeries.Item(iXHarmonic).LegendEntry = False
                cSeries.Item(iXHarmonic).SymbolStyle.Color = System.Drawing.Color.LimeGreen
                cSeries.Item(iXHarmonic).SymbolStyle.Size = 8
                cSeries.Item(iXHarmonic).SymbolStyle.Shape = C1.Win.C1Chart.SymbolShapeEnum.VerticalLine

                ' With the factor applied and f at least 150, point 800 becomes 798, since 800 ×
                ' 0.99785 = 798.28.
                iPoint = CType(f * iPointPerHz, Long)

                ' Adjust the bin number of P-Series motors
                If isPSeriesMotor Then
                    ' Don't add error to low frequency harmonics
                    If f >= 150 Then
                        iPoint = CType(iPoint * correctionFactor, Long)
                    End If
                End If

                ' Correct point
                x(0) = CType(chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(iSeries).X(iPoint), Single)
                ' Each marker copies the x and y of the I1 point at that index, so it sits on the
                ' curve. An index past the end of the series throws.
                y(0) = CType(chart.ChartGroups(atd.RotEval.Spec.chGroup_Prm).ChartData.Item(iSeries).Y(iPoint), Single)

                ' Set the x value
                cSeries.Item(iXHarmonic).X.CopyDataIn(x)
                ' Set the y value
                cSeries.Item(iXHarmonic).Y.CopyDataIn(y)
                ' Increment the harmonic count
                iXHarmonic = iXHarmonic + 1
            End If
            f = CType(f + atd.RotEval.Spec.MaxAmpFreq1_Spectrum, Long)      ' Pick the next frequency
        Loop

    End Sub

    Private Sub cmdAddTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddTables.Click
        ' Add one Table (or more)
        AddTableLabel(True, False)
    End Sub

    Private Sub cmdAddLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddLabels.Click
        ' Add one label (or more)
        AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddBoth.Click
        ' Add one Table (or more) and one label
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

    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
        ' Exits when I1 is hidden (firstAvailableSeries is -1). Tables are the added cursor
        ' columns: columns 0 to 2 stay and the rest go, so 6 columns remove 3 starting at column
        ' 3. Labels are removed from the last index down, so lower indices stay valid while
        ' deleting. Errors are discarded.
        Try
            Dim l As ChartLabels
            Dim lCol As LabelsCollection
            Dim nLabels As Short
            Dim j As Integer


            If firstAvailableSeries = -1 Then Exit Sub

            ' Clear the table area
            If ClearTable Then
                With gridSpectrum.ActiveSheet.Columns
                    Dim count As Short = CShort(.Count())
                    If count > 3 Then .Remove(3, count - 3)
                End With
            End If

            ' Now delete the labels
            If ClearLabel Then
                l = chart.ChartLabels
                lCol = l.LabelsCollection
                nLabels = CShort(lCol.Count)
                For j = nLabels - 1 To 0 Step -1
                    lCol.RemoveAt(j)
                Next
            End If

        Catch e As Exception
        End Try
    End Sub

    Private Sub EstimateBars()
        ' Asks before replacing the stored bar count with the estimate from the peak frequency
        ' cell. When the stored count is 0, nothing is asked or changed.
        Try

            Dim sh1 As SheetView
            Dim noOfBars As Integer
            sh1 = Me.gridSpectrum.ActiveSheet

            noOfBars = CalcRotorBars(sh1.Cells(1, 1).Value)

            If NPBars <> 0 Then
                Dim txt = MultiLang.TranslateFormat("Are you sure you want to change the number of rotor bars for this motor from {0} to {1}?", NPBars, noOfBars)

                Dim result As DialogResult = System.Windows.Forms.MessageBox.Show(txt, MultiLang.Translate("Change Bar Number"), MessageBoxButtons.YesNo)

                If result = Windows.Forms.DialogResult.Yes Then
                    NPBars = noOfBars
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns (frequency + peak frequency) × 60 / InputSpeed, rounded to an integer; for example,
    ''' (10 + 50) × 60 / 1800 = 2. The result is 0 when InputSpeed is 0, which avoids dividing by
    ''' zero.
    ''' </summary>
    Private Function CalcRotorBars(ByVal frequency As Double) As Integer

        Dim cPoints As Integer = 0
        Dim noPoles = 60

        If InputSpeed <> 0 Then
            cPoints = CType((frequency + atd.RotEval.Spec.MaxAmpFreq1_Spectrum) * noPoles / InputSpeed, Integer)
        End If

        CalcRotorBars = cPoints

    End Function

    Private Sub AddReportInfo()
        ' Adds seven Name/Display_Name/Value rows to the ReportInfo table, with display names from
        ' the first row of the DataAnalysis_Header table in the report label definitions. Any
        ' failure is discarded, so the table can end up partly filled.
        Try
            Dim reportDS As DataTable = atd.RotEval.Spec.dsChartXML.Tables("ReportInfo")
            Dim row As DataRow
            Dim rds As DataSet = Report.getReportLabelDef()
            Dim EccenTitle As String

            row = reportDS.NewRow
            row.Item("Name") = "Title"
            row.Item("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            EccenTitle = ReportTitle.Generate(assemblyLocation, CInt(atd.RotEval.Spec.FormID(CInt(atd.com.m_TestTypeId))), "ShortTitle")
            ' The Title value is the short title followed by the asset name and the test date in
            ' parentheses.
            row.Item("Value") = EccenTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            reportDS.Rows.Add(row)

            row = reportDS.NewRow
            row.Item("Name") = "TestName"
            row.Item("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            row.Item("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.RotEval.Spec.FormID(CInt(atd.com.m_TestTypeId))), "FullTitle")
            reportDS.Rows.Add(row)

            row = reportDS.NewRow
            row.Item("Name") = "Reporter"
            row.Item("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            row.Item("Value") = atd.com.m_AgentName
            reportDS.Rows.Add(row)

            row = reportDS.NewRow
            row.Item("Name") = "CreatedDate"
            row.Item("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is the current local date as MM/dd/yyyy, while the test date keeps
            ' its stored display form.
            row.Item("Value") = Format(Now, "MM/dd/yyyy")
            reportDS.Rows.Add(row)

            row = reportDS.NewRow
            row.Item("Name") = "TestDate"
            row.Item("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            row.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            reportDS.Rows.Add(row)

            row = reportDS.NewRow
            row.Item("Name") = "AssetName"
            row.Item("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            row.Item("Value") = atd.com.m_AssetName
            reportDS.Rows.Add(row)

            row = reportDS.NewRow
            row.Item("Name") = "AssetLocation"
            row.Item("Display_Name") = rds.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            row.Item("Value") = atd.com.m_AssetLocation
            reportDS.Rows.Add(row)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub AddChartInfo()
        Try

            _chartingRef.AddChartInfo(atd.RotEval.Spec.dsChartXML, "", lblValProbeSetting.Text, "", True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AddGraphInfo()
        ' Adds the single GraphInfo row that UpdateGraphInfo later edits as row 0. Scale starts
        ' empty, which matches 'Full'.
        Try
            Dim graphDS As DataTable = atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")
            Dim row As DataRow
            Dim rds As DataSet = Report.getReportLabelDef()

            row = graphDS.NewRow
            row.Item("ShowGraph") = "True"
            row.Item("Name") = "Current Spectrum"
            row.Item("Type") = "XYPlot"
            row.Item("Displayed_Data") = ""
            row.Item("Scale_Display_Name") = rds.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            row.Item("Scale") = ""
            graphDS.Rows.Add(row)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateGraphInfo()
        ' Index 0 ('Full') stores an empty scale, and any other index stores the selected item's
        ' text, such as 'x 16'. Requires the row added by AddGraphInfo.
        Try
            Dim graphDS As DataTable = atd.RotEval.Spec.dsChartXML.Tables("GraphInfo")

            If cboScale.SelectedIndex = 0 Then
                graphDS.Rows(0).Item("Scale") = ""
            Else
                graphDS.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Sub AddContextMenus()
        ' Builds a right-click menu with two mutually exclusive items. 'Show All' starts checked
        ' to match the visible bottom panel.
        Try


            Me.ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            Me.ctxtMenuShowGraphOnly.Checked = False
            Me.ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            Me.ctxtMenuShowAll.Checked = True
            Me.showGraphMenu = New ContextMenu
            Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowGraphOnly)
            Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowAll)
            Me.ContextMenu = Me.showGraphMenu

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overrides Sub MenuShowAll()
        ' Does nothing when already in this mode, so the height never grows twice. The height
        ' changes by the panel height, so the chart keeps its size.
        If Me.ctxtMenuShowAll.Checked Then Exit Sub
        Me.PanelBottom.Visible = True
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Checked = True
        Me.Width = Me.Width
        Me.Height = Me.Height + Me.PanelBottom.Height
    End Sub

    Public Overrides Sub MenuShowGraphOnly()
        ' Mirrors MenuShowAll: it hides the panel and shrinks the form by the panel height, once
        ' per switch.
        If Me.ctxtMenuShowGraphOnly.Checked Then Exit Sub
        Me.PanelBottom.Visible = False
        Me.ctxtMenuShowGraphOnly.Checked = True
        Me.ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width
        Me.Height = Me.Height - Me.PanelBottom.Height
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

    Private Sub gridSpectrum_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles gridSpectrum.MouseEnter
        ' Gives the spectrum grid focus on hover, so it receives keyboard input without a click.
        gridSpectrum.Select()
    End Sub

    Private Sub gridSpectrum_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellDoubleClick
        Try
            ' Only columns past 2, the added cursor columns, can be renamed. The current header
            ' text goes into CursorName and is passed to the dialog; on OK, whatever CursorName
            ' holds then becomes the header, and setCursorName is the way to change it.
            If e.Button = System.Windows.Forms.MouseButtons.Left And e.Column > 2 Then
                'RENAME THE SELECTED CURSOR COLUMN
                Dim selectedCol As Short = e.Column
                Dim sh1 As FarPoint.Win.Spread.SheetView

                sh1 = Me.gridSpectrum.ActiveSheet
                CursorName = sh1.Cells(0, selectedCol).Text
                Dim f As New formCursorInterface

                f.FormInitialize(Me, CursorName)
                f.ShowDialog()

                If f.DialogResult = DialogResult.OK Then
                    sh1.Cells(0, selectedCol).Text = CursorName
                End If
                f = Nothing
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

    Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Int32 = -1)
    End Sub

    Private Sub grpShowLines_Enter(sender As Object, e As EventArgs) Handles grpShowLines.Enter
    End Sub

    Private Sub FormDCCurrentSpectrum_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        ' The keys come from MoveCursorLeftKey and MoveCursortRightKey. A matching key is marked
        ' handled, so no other control acts on it, and it moves the cursor one step.
        Dim LeftKey As Keys = MoveCursorLeftKey
        Dim RightKey As Keys = MoveCursortRightKey

        If e.KeyCode = RightKey Or e.KeyCode = LeftKey Then
            e.Handled = True
            If e.KeyCode = RightKey Then
                MoveCursor("right")
            ElseIf e.KeyCode = LeftKey Then
                MoveCursor("left")
            End If
        End If

    End Sub

    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' Saves through SaveRotorEvaluationData and returns True whenever SaveTest returns without
        ' throwing.
        Dim SaveRotorEvalData As New SaveRotorEvaluationData(atd)
        SaveTest(SaveRotorEvalData)
        Return True
    End Function

    Public Sub CloseFormStackable() Implements IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    Public Overloads Sub Show() Implements IFormStackable.Show
        MyBase.Show()
    End Sub

    Private Sub DCCurrentSpectrumForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Debug.Info("WE MADE IT WE MADE IT")
        ' The chart can be Nothing if Resize fires during InitializeComponent. After each resize,
        ' the x axis uses fixed ticks, major every 1 and minor every 0.5 units, in place of
        ' automatic spacing.
        If chart IsNot Nothing Then
            chart.ChartArea.AxisX.AutoMajor = False
            chart.ChartArea.AxisX.AutoMinor = False
            chart.ChartArea.AxisX.UnitMajor = 1
            chart.ChartArea.AxisX.UnitMinor = 0.5
        End If
    End Sub

End Class
