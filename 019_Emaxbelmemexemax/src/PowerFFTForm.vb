' Shows a three-series power FFT spectrum in a chart, with a separate legend chart and a cursor
' grid. The user can zoom, scroll, switch between linear and dB plotting, and move a vertical
' cursor line to read the values under it. FormInitialize must run after construction: it computes
' the FFT through calculations.Power, has PowerGraphs build both charts, and caches the series and
' grid rows that the event handlers use. Only then does it set isFormInitialize, so the zoom and
' scroll handlers start acting. DisplayChanged repeats this work after the test data changes while
' keeping series visibility and plot mode. The chart series, cursor grid and chart-info DataSet
' are kept in step by UpdateCursorGrid, ConvertTablesAndLabels and UpdateGraphInfo, and the same
' DataSet feeds printing.
Imports belmemex.util

Public Class PowerFFTForm
    Implements ISaveTestData

    ''' <summary>
    ''' Gates the zoom and scroll handlers and is passed to the linear and dB plotting routines; it
    ''' stays False until FormInitialize finishes, and DisplayChanged sets it back to True when it
    ''' ends.
    ''' </summary>
    Public isFormInitialize As Boolean
    Private _refs As ReferenceObjects
    Private _powerGraphs As PowerGraphs
    ''' <summary>
    ''' Late-bound charting component; each call on it (SetSlider, ChartZoom, MoveMarkerBy and
    ''' others) is resolved at run time.
    ''' </summary>
    Private _chartingRef As Object
    Private TestSelection As Object
    Private DialogInputResult As String
    Private power As calculations.Power

    'Used as variables to when adding table or labels
    Private CursorName As String
    Private firstAvailableSeries As Short
    ''' <summary>
    ''' Index of the data point nearest the vertical cursor, found by UpdateCursorGrid and used to
    ''' read the three series' Y values.
    ''' </summary>
    Private selectedPoint As Long
    Friend assemblyLocation As String

    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' Series 3 of the primary chart group, the vertical cursor line; its first X value is the
    ''' cursor position read by the zoom, peak-search and grid code.
    ''' </summary>
    Dim cLineChart_VLine As C1.Win.C1Chart.ChartDataSeries

    Dim cLine_VLine As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Legend-chart counterparts of the three plotted series; ChgSeriesStatus turns their legend
    ''' entries on or off.
    ''' </summary>
    Dim cLinelegend_1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLinelegend_3 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Series 0 to 2 of the primary group, rebound in FormInitialize and DisplayChanged after
    ''' PowerGraphs.FFT redraws the charts, so the handlers act on the current series.
    ''' </summary>
    Dim cLine_1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_3 As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Cursor-grid rows 2, 3 and 4, holding the values of series 1, 2 and 3; each row is hidden
    ''' together with its series.
    ''' </summary>
    Dim cRow_1 As FarPoint.Win.Spread.Row
    Dim cRow_2 As FarPoint.Win.Spread.Row
    Dim cRow_3 As FarPoint.Win.Spread.Row
    ''' <summary>
    ''' Starts at 0, matching neither constant, so the first linear or dB selection always replots.
    ''' </summary>
    Private PlotMode As Integer
    Private Const LinearPlot As Short = 1
    Private Const dBPlot As Short = 2

    Public SaveTestDataMenu As System.Windows.Forms.ToolStripMenuItem
    Public SaveChangedDataMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowPatternsMenu As System.Windows.Forms.ToolStripMenuItem
    Private ShowMarkersMenu As System.Windows.Forms.ToolStripMenuItem
    Private HarmonicsMenu As System.Windows.Forms.ToolStripMenuItem
    Private rawDataButton As System.Windows.Forms.ToolStripMenuItem
    Private menuBar As New MenuStrip

    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem

    Private gr_RMS_I1 As Short
    Private gr_RMS_I2 As Short
    Private gr_RMS_I3 As Short
    Private gr_FLA_I1 As Short
    Private gr_FLA_I2 As Short
    Private gr_FLA_I3 As Short
    Private gr_Speed As Short
    Private gr_EccFreq As Short
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Stores refs and the test data before InitializeComponent, builds the PowerGraphs helper and
    ''' attaches the chart mouse handlers; no FFT is computed here, FormInitialize does that.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects,
                   ByRef testResults As ZenroLin.belmemex.emax.ActiveTestData)
        MyBase.New(refs)

        _refs = refs
        atd = testResults

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _powerGraphs = New PowerGraphs(_refs)

        _chartingRef = _refs.GetComponentRef("Charting")

        AddHandler chart.MouseMove, AddressOf chart_MouseMove
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
    End Sub

    Public WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        'do nothing
    End Sub

    'We do not listen to any reports
    Public WriteOnly Property setReportRef As Object
        Set(ByVal value As Object)
            'do nothing
        End Set
    End Property

    Public WriteOnly Property setTestSelectionRef As Object
        Set(ByVal value As Object)
            TestSelection = value
        End Set
    End Property

    'Data collected by this form
    Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property

    ''' <summary>
    ''' Always reports True.
    ''' </summary>
    Public Overloads ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property
    Public WriteOnly Property setCursorName As String
        Set(ByVal Value As String)
            CursorName = Value
        End Set
    End Property
    'add me to the opened forms collection
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' The selected form is this one, by its hash code (the colour change marks the active form).
        UI.openFormData.selectedForm = GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub closeMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub closeAllMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sets the shared CloseAll flag before closing so that Form_Closed releases the child
        ' forms.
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
    ''' Builds a spreadsheet from the primary group's series list and writes it to the chosen file;
    ''' the default name embeds the current time to the second, a cancelled dialog writes nothing,
    ''' and exceptions go back to the caller.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try

            Dim mySpreadSheet As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread

            Dim result As DialogResult
            Dim dlg As SaveFileDialog = New SaveFileDialog
            dlg.DefaultExt = "xml"
            dlg.CheckFileExists = False
            dlg.InitialDirectory = UI.GetFileSaveLocation
            dlg.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            dlg.Title = MultiLang.Translate("Save Data") ' setting the CommonDialog1 dialog title.
            dlg.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            result = dlg.ShowDialog()

            If (result = DialogResult.OK) Then
                ' Remembers the chosen folder as the next default save location.
                UI.UpdateDefaultSaveLocation(dlg.FileName)

                '*****
                'save spreadsheet
                '*****
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, mySpreadSheet, chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList)

                Dim blnResult As Boolean = True
                ' A False result from SaveExcel is reported in a message box rather than raised.
                blnResult = mySpreadSheet.SaveExcel(dlg.FileName)

                If blnResult = False Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim strFileName As String
        Try

            Dim strSplit As String() = Nothing
            Dim defaultGraphFileName As String

            ' When the form title splits on the bar into exactly two parts, the trimmed second
            ' part becomes the header and file name, e.g. "Motor A | Power FFT" gives "Power FFT";
            ' otherwise the whole title is used.
            defaultGraphFileName = Me.Text
            strSplit = defaultGraphFileName.Split("|")
            If strSplit.Length = 2 Then
                defaultGraphFileName = strSplit(1).Trim
            End If
            ' The header is visible only while the image is being saved.
            chart.Header.Text = defaultGraphFileName
            Me.chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, defaultGraphFileName)
            chart.Header.Visible = False
        Catch ex As Exception
            ' Hides the header again when saving fails or is cancelled, so the on-screen chart
            ' never keeps it.
            chart.Header.Visible = False
            'User cancelled
        End Try

    End Sub

    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' Writes the current zoom into GraphInfo first so the report shows it, then hands copies of
    ''' both charts and both grids, plus the chart-info DataSet, to the report; IsPreview comes
    ''' unchanged from the print and preview menu items.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        UpdateGraphInfo()
        Dim copyChart As C1.Win.C1Chart.C1Chart
        Dim copyLegend As C1.Win.C1Chart.C1Chart
        Dim copySpreadNamePlate As FarPoint.Win.Spread.FpSpread

        Dim copySpreadCursor As FarPoint.Win.Spread.FpSpread

        copyChart = PrintingPreparation.PrepareChart(chart)
        copyLegend = PrintingPreparation.PrepareChart(ChartLegend)

        copySpreadNamePlate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        copySpreadCursor = PrintingPreparation.PrepareGrid(GridCursor, True, False)

        Report.showPowerFFTReport(copyChart,
                                   copyLegend,
                                   copySpreadNamePlate,
                                   copySpreadCursor,
                                   atd.power.Pw_FFT.dsChartXML, IsPreview)

    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Fills a diagnostic message with the asset and test identifiers from the common test data and
    ''' passes it by name to the Messaging component's methodInterface; any failure is displayed
    ''' instead of thrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ReportTemplate As Object
        Dim m_diagnosticMsgObj As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg

        Try
            ReportTemplate = UI.getComponentRef("Messaging")
            m_diagnosticMsgObj.AssetOrgSite = atd.com.m_AssetOrgSite
            m_diagnosticMsgObj.MsgTypeId = Global.belmemex.util.SensorServerMsgEnum.fileOnServer
            m_diagnosticMsgObj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            m_diagnosticMsgObj.TestTypeID = atd.com.m_TestTypeId
            m_diagnosticMsgObj.AssetName = atd.com.m_AssetName
            m_diagnosticMsgObj.AssetUUID = atd.com.m_AssetUUID
            ReportTemplate.methodInterface("composeDiagnosticMsg", m_diagnosticMsgObj)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Test type id 9 gets a message box and no dialog.
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'show the form
        Dim cform As New FormCorrectionsDialog(_refs, Me)
        cform.SetActiveTestData = atd
        cform.SetParentForm = Me
        cform.setUiRef(UI)
        cform.SetAssemblyLocation = assemblyLocation
        cform.FormInitialize()
        cform.StartPosition = FormStartPosition.CenterParent
        cform.ShowDialog(Me) 'send reference to main namespace
        Exit Sub
    End Sub

    ''' <summary>
    ''' Refreshes the power display through DisplayUpdater with argument 1, then flags the test data
    ''' as not saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(Me.atd, 1)
        FormControlSharedMethods.setDataSaved(Me.atd, False)
    End Sub


    ''' <summary>
    ''' Flips the menu check and applies the new state with the same series arguments to both the
    ''' chart and the legend chart so their line styles match, then redraws both.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.power.Pw_FFT.chGroup_Prm,
                                   0, 3,
                                   ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.power.Pw_FFT.chGroup_Prm,
                                   0, 3,
                                   ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    ''' <summary>
    ''' Same steps as ShowPatternsMenu_Click, applied to point markers.
    ''' </summary>
    Private Sub ShowMarkersMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.power.Pw_FFT.chGroup_Prm,
                                   0, 3,
                                   ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.power.Pw_FFT.chGroup_Prm,
                                   0, 3,
                                   ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub
    ''' <summary>
    ''' Inverts the item's Checked state.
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

    Public WriteOnly Property ReturnDialogInput As String
        Set(ByVal Value As String)
            DialogInputResult = Value
        End Set
    End Property

    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Brings to the front the form named by the clicked window item's text.
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    ''' <summary>
    ''' Child forms are released only when the close came through Close All, which sets CloseAll.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        'release references in other forms of children
        'then delete the allocation
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        'show form
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' Order matters: the series and grid-row fields must be cached before the check boxes are set,
    ''' because setting a box fires ChgSeriesStatus, which writes to those series and rows. Setting
    ''' chkVerticle likewise needs the vertical-line series. If the FFT calculation fails, the
    ''' method returns False and isFormInitialize stays False; other exceptions are displayed and
    ''' rethrown.
    ''' </summary>
    Public Overloads Function FormInitialize() As Boolean

        Try

            Spreads.defaultGridSetup(GridCursor)

            AddContextMenus()

            ' Re-fetches Charting from the UI object, replacing the reference the constructor took
            ' from refs.
            _chartingRef = UI.getComponentRef("Charting")
            power = New calculations.Power(_refs, atd)

            'Calculating this data in Peak. Dette kunne naturligvis være foretaget i Peak koden her.
            If Not power.Calc_pw_FFT() Then
                Return False
            End If

            _powerGraphs.FFT(chart, ChartLegend, atd)

            cLine_1 = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(0)
            cLine_2 = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(1)
            cLine_3 = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(2)
            cLineChart_VLine = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(3)

            cLinelegend_1 = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(0)
            cLinelegend_2 = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(1)
            cLinelegend_3 = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(2)

            ' Must follow the series caching: it reads the cursor position and series values into
            ' the grid and binds cRow_1 to cRow_3.
            InitializeGridCursor()

            chk1.Checked = True
            chk2.Checked = True
            chk3.Checked = True
            chkVerticle.Checked = True


            ' Zoom list: index 0 is "Full", then indexes 1 to 7 give 2 to the power of the index,
            ' i.e. x 2, x 4, up to x 128.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            'Add Zoom values
            Dim Index As Integer
            For Index = 1 To 7
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", (2 ^ Index)))
            Next

            cboScale.SelectedIndex = 0

            ' The slider is set while isFormInitialize is still False, so the scroll handler does
            ' not react yet.
            _chartingRef.SetSlider(chart.ChartArea.AxisX,
                                    chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm),
                                    ScrollHChart, cboScale.SelectedIndex)

            ' The tolerance list holds 3 to 21, so each item's value is its index plus 3; the
            ' default index 3 selects 6.
            For Index = 3 To 21
                cboTol.Items.Add(Index)
            Next
            cboTol.SelectedIndex = 3

            ' Because PlotMode is still 0, the optLinear handler runs SelectOptLinear and then
            ' refreshes any cursor columns.
            optLinear.Checked = True

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting)

            ' A fresh chart-info DataSet, later used by print; AddGraphInfo looks up its GraphInfo
            ' table, so the DataSet is created and set up before it runs.
            atd.power.Pw_FFT.dsChartXML = New System.Data.DataSet("PowerFFT")
            _chartingRef.CreateChartDataSet(atd.power.Pw_FFT.dsChartXML)
            AddChartInfo()
            AddGraphInfo()

            ' From here on, zoom and scroll events act on the chart.
            isFormInitialize = True

            'translate
            MultiLang.TranslateSpreadSheet(GridCursor)

            ChartLegend.Header.Text = MultiLang.Translate("Legend")

            FormId = atd.power.Pw_FFT.FormID(atd.com.m_TestTypeId)


        Catch ex As Exception
            Debug.DisplayError(ex)
            Throw ex
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Recomputes and redraws after the test data changed, reusing the controls built in
    ''' FormInitialize; any exception ends the method silently.
    ''' </summary>
    Public Sub DisplayChanged()
        Try


            ' A local Power object; the power field is left untouched.
            Dim power As New calculations.Power(_refs, atd)

            'Calculating this data in Peak. Dette kunne naturligvis være foretaget i Peak koden her.
            If Not power.Calc_pw_FFT() Then
                Return
            End If

            _powerGraphs.FFT(chart, ChartLegend, atd)


            cLine_1 = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(0)
            cLine_2 = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(1)
            cLine_3 = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(2)
            cLineChart_VLine = chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(3)
            cLinelegend_1 = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(0)
            cLinelegend_2 = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(1)
            cLinelegend_3 = ChartLegend.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList(2)

            ' Applies the current check-box states to the freshly fetched series.
            setLinesToShow()

            InitializeGridCursor()

            ' With isFormInitialize still True from initialization, this fires the zoom handler
            ' when the index was not already 0.
            cboScale.SelectedIndex = 0

            'Zoom and position chart.ChartArea.AxisX at xmin(-.05). (Not enabled!)'Set Zoom/Scroll Bar to cboScale ListIndex 0
            _chartingRef.SetSlider(chart.ChartArea.AxisX,
                                    chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm),
                                    ScrollHChart, cboScale.SelectedIndex)

            ' The fresh data is linear, so SelectOptLinear runs as before initialization (no conversion from dB).
            isFormInitialize = False
            ' For dB, the data is first plotted linear with isFormInitialize False, then switched
            ' to dB with it True; SelectOptDB goes ahead only because SelectOptLinear has just set
            ' PlotMode to LinearPlot.
            If optLinear.Checked = True Then
                SelectOptLinear()
            Else
                SelectOptLinear()
                isFormInitialize = True
                SelectOptDB()
            End If
            isFormInitialize = True


            ' Probe text is refreshed before it is copied into the chart info below.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting)

            'update chart info.  used when printing at a later stage
            _chartingRef.EditChartInfo(atd.power.Pw_FFT.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)


        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each ChgSeriesStatus call applies the box's current Checked value rather than toggling it,
    ''' so after a rebuild, lines hidden earlier stay hidden and shown lines stay shown; the second
    ''' call gives the same result.
    ''' </summary>
    Private Sub setLinesToShow()
        'Show only the lines that were shown prior to the update
        Dim myc() As CheckBox = {chk1, chk2, chk3}
        Dim ptr As Short
        For ptr = 0 To myc.GetUpperBound(0)
            '** The following two lines of code will toggle the chart series display twice, 
            '   which will show all the chart series (which is stated in the initialize)
            ChgSeriesStatus(myc(ptr))
            ChgSeriesStatus(myc(ptr))
        Next
    End Sub
    ''' <summary>
    ''' Fills column 1 of the grid, then binds rows 2 to 4 to the fields that ChgSeriesStatus hides
    ''' and shows.
    ''' </summary>
    Private Sub InitializeGridCursor()
        UpdateCursorGrid()

        With GridCursor.ActiveSheet
            cRow_1 = .Rows(2)
            cRow_2 = .Rows(3)
            cRow_3 = .Rows(4)
        End With
    End Sub
    ''' <summary>
    ''' Zooms the X axis to the selected factor and records the index in the test data. It then
    ''' recentres on the data point nearest the vertical cursor, so the cursor stays in view. The
    ''' handler is ignored until initialization ends.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged

        If Not isFormInitialize Then Exit Sub

        _chartingRef.ChartZoom(chart.ChartArea.AxisX,
                                chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm),
                                cboScale.SelectedIndex, ScrollHChart)


        atd.power.Pw_FFT.ScaleIndex = CShort(sender.SelectedIndex)

        Dim chgrp As Byte = atd.power.Pw_FFT.chGroup_Prm
        Dim position As Single
        Dim pointIndex As Single
        ' FindPoint maps the cursor X to an index in the stored X data; the X of series 0 at that
        ' index becomes the new centre.
        pointIndex = ChartDataPoints.FindPoint(atd.power.Pw_FFT.m_xPointData, CDbl(cLineChart_VLine.X(0)), atd.com.m_Mode)
        position = chart.ChartGroups(chgrp).ChartData.SeriesList(0).X(CInt(pointIndex))

        _chartingRef.CenterAxisOnPoint(chart, position, chgrp, 0)

    End Sub

    ''' <summary>
    ''' Pans the zoomed axis as the scroll bar moves, only after initialization.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If Not isFormInitialize Then Exit Sub
        _chartingRef.SliderScroll(chart.ChartArea.AxisX,
                                chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm),
                                ScrollHChart)
    End Sub
    ''' <summary>
    ''' Every phase toggle goes to PhaseSelection, which reads On or Off from the button's name.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleIOn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleVOff_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleVOn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleVVOff_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdToggleVVOn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase1Off_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdToggleOff.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase1On_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdToggleOn.Click
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase2Off_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase2On_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase3Off_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    Private Sub cmdTogglePhase3On_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PhaseSelection(sender)
    End Sub
    ''' <summary>
    ''' ChgSeriesStatus ignores any box other than chk1, chk2 and chk3.
    ''' </summary>
    Private Sub chkI3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkI2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk2.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV12_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk3.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV23_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    Private Sub chkV13_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChgSeriesStatus(sender)
    End Sub
    ''' <summary>
    ''' A sender whose name contains "off" in any letter case unchecks all three boxes, and any
    ''' other sender checks them. Each change fires that box's handler, which updates its series,
    ''' legend entry, grid row and the toggle buttons.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        Dim blnStatus As Boolean = True
        If c.Name.ToLower.Contains("off") Then blnStatus = False
        chk1.Checked = blnStatus
        chk2.Checked = blnStatus
        chk3.Checked = blnStatus
    End Sub
    ''' <summary>
    ''' Shows or hides one series together with its legend entry and cursor-grid row, then updates
    ''' the On/Off buttons; any other name returns before the buttons are touched.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)

        Dim BoxChecked As Boolean = c.Checked
        Dim status As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        If BoxChecked Then status = C1.Win.C1Chart.SeriesDisplayEnum.Show

        Select Case c.Name
            Case "chk1"
                cLine_1.Display = status
                cLinelegend_1.LegendEntry = BoxChecked
                cRow_1.Visible = BoxChecked
            Case "chk2"
                cLine_2.Display = status
                cLinelegend_2.LegendEntry = BoxChecked
                cRow_2.Visible = BoxChecked
            Case "chk3"
                cLine_3.Display = status
                cLinelegend_3.LegendEntry = BoxChecked
                cRow_3.Visible = BoxChecked
            Case Else
                Exit Sub
        End Select

        cmdButtonDisplay(c.Name)

    End Sub
    ''' <summary>
    ''' Enables only Off when all three boxes are checked, only On when none is, and both for a mix;
    ''' the code treats a sum of -3 as all checked and 0 as none checked.
    ''' </summary>
    Private Sub cmdButtonDisplay(ByVal name As String)

        Dim STREnabled As String = MultiLang.Translate("On")
        Dim IsEnabled As Boolean = False
        Dim ChkCount As Integer = Val(chk1.Checked) + Val(chk2.Checked) + Val(chk3.Checked)

        If ChkCount = -3 Then
            cmdToggleOff.Enabled = True
            cmdToggleOn.Enabled = False
            Exit Sub
        ElseIf ChkCount = 0 Then
            cmdToggleOff.Enabled = False
            cmdToggleOn.Enabled = True    '"ON"
            Exit Sub
        End If
        ' what did you click that was on?
        cmdToggleOff.Enabled = True
        cmdToggleOn.Enabled = True

    End Sub

    ''' <summary>
    ''' AddTableLabel takes the table flag first and the label flag second, as the three add buttons
    ''' show.
    ''' </summary>
    Private Sub cmdAddTables_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddTables.Click
        AddTableLabel(True, False)
    End Sub

    Private Sub cmdAddLabels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddLabels.Click
        AddTableLabel(False, True)
    End Sub
    Private Sub cmdAddBoth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddBoth.Click
        AddTableLabel(True, True)
    End Sub
    Private Sub cmdClearLabels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClearLabels.Click
        ClearTableLabel(False, True)
    End Sub
    Private Sub cmdClearTables_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClearTables.Click
        ClearTableLabel(True, False)
    End Sub
    Private Sub cmdClearBoth_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClearBoth.Click
        ClearTableLabel(True, True)
    End Sub
    ''' <summary>
    ''' Removes every cursor column from index 2 on, keeping columns 0 and 1; with 5 columns it
    ''' removes 3 starting at index 2. Labels are removed from last to first so the remaining
    ''' indexes stay valid.
    ''' </summary>
    Private Sub ClearTableLabel(ByVal ClearTable As Boolean, ByVal ClearLabel As Boolean)
        If Me.firstAvailableSeries = -1 Then
            Exit Sub
        End If
        If ClearTable Then
            With GridCursor.ActiveSheet.Columns
                Dim lastcol As Short = CShort(.Count)
                .Remove(2, lastcol - 2)
            End With
        End If

        If ClearLabel Then
            With chart.ChartLabels.LabelsCollection
                Dim labelsCount As Short = CShort(.Count)
                For idx As Integer = labelsCount - 1 To 0 Step -1
                    .RemoveAt(idx)
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Adds the probe-setting entry to the chart-info DataSet; failures are ignored.
    ''' </summary>
    Private Sub AddChartInfo()
        Try

            _chartingRef.AddChartInfo(atd.power.Pw_FFT.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends the single GraphInfo row describing this graph for the report, with the scale label
    ''' taken from the report label definitions and an empty scale; on failure no row is added.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try

            Dim tableChartData As DataTable = atd.power.Pw_FFT.dsChartXML.Tables("GraphInfo")
            Dim drNew As DataRow
            Dim tableReportLabels As DataSet = Report.getReportLabelDef

            drNew = tableChartData.NewRow
            drNew("ShowGraph") = "True"
            drNew("Name") = "Power FFT"
            drNew("Type") = "XYPlot"
            drNew("Displayed_Data") = ""
            drNew("Scale_Display_Name") = tableReportLabels.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            drNew("Scale") = ""
            tableChartData.Rows.Add(drNew)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the current zoom into the first GraphInfo row: an empty string for Full, otherwise
    ''' the selected item text such as "x 4".
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Try

            Dim tableChartData As DataTable = atd.power.Pw_FFT.dsChartXML.Tables("GraphInfo")

            If cboScale.SelectedIndex = 0 Then
                tableChartData.Rows(0)("Scale") = ""
            Else
                tableChartData.Rows(0)("Scale") = cboScale.SelectedItem
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Replots only when the option has just become checked and the plot is not already linear,
    ''' then reconverts the values in any cursor columns.
    ''' </summary>
    Private Sub optLinear_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLinear.CheckedChanged
        If PlotMode = LinearPlot Or Not optLinear.Checked Then
            Exit Sub
        End If
        SelectOptLinear()
        ConvertTablesAndLabels()
    End Sub
    ''' <summary>
    ''' Replots in linear units, refreshes column 1 and resets the zoom to Full; the reset fires the
    ''' zoom handler only when the index changes after initialization.
    ''' </summary>
    Private Sub SelectOptLinear()
        PowerFFTChartPlotting.ConvertAndPlotLinear(atd, chart, isFormInitialize)
        PlotMode = LinearPlot
        UpdateCursorGrid()
        Me.cboScale.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Unlike the linear handler, the guard sits inside SelectOptDB, so ConvertTablesAndLabels runs
    ''' on every change of this option, including when it is cleared.
    ''' </summary>
    Private Sub optDB_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDB.CheckedChanged
        SelectOptDB()
        ConvertTablesAndLabels()
    End Sub
    Private Sub SelectOptDB()
        If PlotMode = dBPlot Or Not optDB.Checked Then
            Exit Sub
        End If
        PowerFFTChartPlotting.ConvertAndPlotDB(atd, chart, isFormInitialize)
        PlotMode = dBPlot
        UpdateCursorGrid()
        Me.cboScale.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' For each cursor column from 2 on, the point index stored in the tag of its row-0 cell is
    ''' used to re-read rows 2 to 4 from the current series, so they match the plot units after a
    ''' linear/dB switch; errors are ignored.
    ''' </summary>
    Private Sub ConvertTablesAndLabels()
        Dim ptr As Short
        Dim index As Integer
        Try
            With GridCursor.ActiveSheet

                For ptr = 2 To .ColumnCount - 1
                    index = CInt(.Cells(0, ptr).Tag)
                    .Cells(2, ptr).Text = Format(cLine_1.Y.Item(index), "#.00")
                    .Cells(3, ptr).Text = Format(cLine_2.Y.Item(index), "#.00")
                    .Cells(4, ptr).Text = Format(cLine_3.Y.Item(index), "#.00")
                Next
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        MoveCursor("left")
    End Sub
    Private Sub cmdRight_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveCursor("right")
    End Sub
    ''' <summary>
    ''' Left and right move the vertical line one step along X; "up" and "down" move nothing but
    ''' still refresh the grid; errors are ignored.
    ''' </summary>
    Private Sub MoveCursor(ByVal Direction As String)
        Try

            Select Case Direction.ToLower
                Case "up"
                Case "down"
                Case "left"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.Pw_FFT.chGroup_Prm, "X", -1)
                Case "right"
                    _chartingRef.MoveMarkerBy(chart, cLineChart_VLine, atd.power.Pw_FFT.chGroup_Prm, "X", 1)
            End Select
            UpdateCursorGrid()
        Catch
        End Try
    End Sub
    Private Sub updateLegend()
        Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes the cursor X into row 1, column 1, and the three series' Y values at the nearest data
    ''' point into rows 2 to 4, all with two decimals; exceptions are rethrown.
    ''' </summary>
    Private Sub UpdateCursorGrid()
        Dim sheet As FarPoint.Win.Spread.SheetView

        Try

            sheet = GridCursor.ActiveSheet

            selectedPoint = ChartDataPoints.FindPoint(atd.power.Pw_FFT.m_xPointData, CDbl(cLineChart_VLine.X(0)), atd.com.m_Mode)

            sheet.Cells(1, 1).Text = Format(cLineChart_VLine.X(0), "#.00")
            sheet.Cells(2, 1).Text = Format(cLine_1.Y.Item(CInt(selectedPoint)), "#.00")
            sheet.Cells(3, 1).Text = Format(cLine_2.Y.Item(CInt(selectedPoint)), "#.00")
            sheet.Cells(4, 1).Text = Format(cLine_3.Y.Item(CInt(selectedPoint)), "#.00")

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Searches series 0 for a peak near the cursor using the tolerance value (index plus 3, so
    ''' index 3 gives 6), moves the vertical line there and refreshes the grid.
    ''' </summary>
    Private Sub cmdFindPeak_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click

        Dim xCoord As Double

        With chart.ChartGroups(atd.power.Pw_FFT.chGroup_Prm).ChartData.SeriesList

            xCoord = _chartingRef.GetPeakAtX(.Item(0), cLineChart_VLine.X(0),
                                              cboTol.SelectedIndex + 3)

            _chartingRef.MoveVerticle(cLineChart_VLine, xCoord)

        End With

        UpdateCursorGrid()
    End Sub

    ''' <summary>
    ''' Builds the two-item context menu, starting in the Show All state, and assigns it to the
    ''' form.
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

            ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The Checked guard stops a repeated choice from growing the form again; the height grows by
    ''' the panel's height so the graph area keeps its size.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then Return 'already checked nothing to do
        PanelBottom.Visible = True

        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Width = Width
        Height += PanelBottom.Height
    End Sub

    ''' <summary>
    ''' The reverse of MenuShowAll: hides the panel and shrinks the form by the panel's height,
    ''' guarded the same way.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Return 'already checked nothing to do
        PanelBottom.Visible = False

        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Width = Width
        Height -= PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub

    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub

    Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
        Me.BringToFront()
    End Sub

    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        'bring this form to the front
        Me.BringToFront()

    End Sub

    Private Sub gridSpectrum_MouseEnter(sender As Object, e As EventArgs) Handles GridCursor.MouseEnter
        GridCursor.Select()
    End Sub

    ''' <summary>
    ''' Only left-button double-clicks on cursor columns open the rename dialog. CursorName changes
    ''' only through setCursorName, so the header receives a new name only when the dialog sets it
    ''' and returns OK.
    ''' </summary>
    Private Sub gridSpectrum_CellDoubleClick(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridCursor.CellDoubleClick

        Dim frmCusInterface As formCursorInterface
        Dim Sheet As FarPoint.Win.Spread.SheetView
        Dim col As Short
        Try

            ' Only clicks from column 2 on open the rename dialog.
            If e.Button = System.Windows.Forms.MouseButtons.Left And e.Column >= 2 Then 'clicked on cursor label
                col = CShort(e.Column)
                Sheet = GridCursor.ActiveSheet
                CursorName = Sheet.Cells(0, col).Text

                frmCusInterface = New formCursorInterface
                frmCusInterface.FormInitialize(Me, CursorName)
                frmCusInterface.ShowDialog()

                If frmCusInterface.DialogResult = Windows.Forms.DialogResult.OK Then
                    Sheet.Cells(0, col).Text = CursorName
                End If
                frmCusInterface = Nothing
            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    Private Sub gridSpectrum_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles GridCursor.CellClick
        'changes cell bg on alarm click
        Try
            changeBandAlarmBGColor(e.Column)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub changeBandAlarmBGColor(Optional ByVal selectedCol As Integer = -1)


    End Sub

    ''' <summary>
    ''' Showing or hiding the vertical line also enables or disables every action that needs it:
    ''' adding tables or labels, moving left or right, and peak search.
    ''' </summary>
    Private Sub chkVerticle_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        Dim BoxChecked As Boolean = sender.Checked
        Dim status As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        If BoxChecked Then status = C1.Win.C1Chart.SeriesDisplayEnum.Show

        cLineChart_VLine.Display = status
        cmdAddBoth.Enabled = BoxChecked
        cmdAddLabels.Enabled = BoxChecked
        cmdAddTables.Enabled = BoxChecked
        cmdLeft.Enabled = BoxChecked
        cmdRight.Enabled = BoxChecked
        cmdFindPeak.Enabled = BoxChecked

    End Sub

    ''' <summary>
    ''' The configured left and right keys move the vertical line, and marking them handled stops
    ''' any other handling of those keys.
    ''' </summary>
    Private Sub FormPowerFFT_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim ckey As System.Windows.Forms.Keys
        Dim skey As System.Windows.Forms.Keys
        ckey = MoveCursorLeftKey
        skey = MoveCursortRightKey
        If e.KeyCode = skey Or e.KeyCode = ckey Then
            e.Handled = True

            If e.KeyCode = skey Then
                MoveCursor("right")
            ElseIf e.KeyCode = ckey Then
                MoveCursor("left")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps the test data in SavePowerData and hands it to SaveTest; returns True whatever
    ''' SaveTest does.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function

    ''' <summary>
    ''' UI, pdo and Report pass straight through to the shared references on each read.
    ''' </summary>
    Public ReadOnly Property UI As Object
        Get
            Return _refs.UI
        End Get
    End Property

    Public ReadOnly Property pdo As Object
        Get
            Return _refs.Pdo
        End Get
    End Property


    Public ReadOnly Property Report As Object
        Get
            Return _refs.Report
        End Get
    End Property

End Class
