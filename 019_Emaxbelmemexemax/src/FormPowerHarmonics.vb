' Shows the harmonic power spectrum of a test as a chart with four series (phases 1–3 and their
' total), plus a matching legend chart, a nameplate grid and controls for zoom, scrolling, series
' visibility and linear or dB scaling. The host sets the references and ActiveTestData, then calls
' FormInitialize: it builds the menus, plots through PowerGraphs.Harmonics, caches the four series
' of both charts and sets the switches. DisplayChanged repeats the plotting after the data
' changes. The checkboxes and option buttons replot through PowerHarmonicsChartPlotting using
' PlotMode. Printing fills atd.power.pw_Harm.dsChartXML and passes it with prepared copies of the
' charts to the report component.
Imports belmemexBaseFormControl
Imports Emax.belmemex.phase.echart
Imports ZenroLin.belmemex.emax
Imports belmemex.util


Public Class FormPowerHarmonics
    Implements ISaveTestData

    ''' <summary>
    ''' While False, the zoom combo and slider handlers do nothing, and the linear/dB conversion
    ''' routines receive False, so setup and rebuild code can change those controls without zooming
    ''' or scrolling the chart.
    ''' </summary>
    Public isFormInitialize As Boolean ' to insure that the eccentricity plot will not bomb out if extra calls
    Private _refs As ReferenceObjects
    Private _powerGraphs As PowerGraphs
    ''' <summary>
    ''' These are declared As Object, so calls such as Report.showPowerHarmonicsReport and
    ''' _chartingRef.ChartZoom are late-bound and resolved by name at run time.
    ''' </summary>
    Private Pdo, _chartingRef, Report, TestSelection As Object
    Private power As calculations.Power
    Private DialogInputResult As String
    Private firstAvailableSeries As Short
    Private selectedPoint As Long
    Friend assemblyLocation As String
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' The legend series mirror the chart series by index (0–2 for phases 1–3, 3 for the total).
    ''' Only LegendEntry is changed on them when a checkbox flips.
    ''' </summary>
    Private cLinelegend_Phase1 As C1.Win.C1Chart.ChartDataSeries 'holds parameters for the line types for the legend
    Private cLinelegend_Phase2 As C1.Win.C1Chart.ChartDataSeries 'holds parameters for the line types for the legend
    Private cLinelegend_Phase3 As C1.Win.C1Chart.ChartDataSeries 'holds parameters for the line types for the legend
    Private cLinelegend_Total As C1.Win.C1Chart.ChartDataSeries 'holds parameters for the line types for the legend
    ''' <summary>
    ''' These are cached from the chart's series list and go stale whenever Harmonics rebuilds the
    ''' chart, so FormInitialize and DisplayChanged both fetch them again.
    ''' </summary>
    Private cLine_Phase1 As C1.Win.C1Chart.ChartDataSeries ' holds parameters for the line ypes for the chart
    Private cLine_Phase2 As C1.Win.C1Chart.ChartDataSeries ' holds parameters for the line ypes for the chart
    Private cLine_Phase3 As C1.Win.C1Chart.ChartDataSeries ' holds parameters for the line ypes for the chart
    Private cLine_Total As C1.Win.C1Chart.ChartDataSeries ' holds parameters for the line ypes for the chart
    ''' <summary>
    ''' Starts at 0, which matches neither constant, so the first linear selection is not skipped by
    ''' the guard in optLinear_Checked. UpdateGraphInfo reports any value other than LinearPlot as
    ''' "DB".
    ''' </summary>
    Private PlotMode As Integer
    Private Const LinearPlot As Short = 1
    Private Const dBPlot As Short = 2
    Public SaveTestDataMenu, SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu, ShowMarkersMenu, HarmonicsMenu, rawDataButton As ToolStripMenuItem
    Dim menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem

    Public WithEvents showGraphMenu As ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem

    ''' <summary>
    ''' Only the graph helper and the charting component are created here. Menus, plotting and
    ''' controls wait for FormInitialize, because they need the ActiveTestData, which is set after
    ''' construction.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)

        _refs = refs

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call

        _powerGraphs = New PowerGraphs(_refs)

        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub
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
    ''' <summary>
    ''' Must be assigned before FormInitialize, because initMenu, the plotting and every handler
    ''' read atd.
    ''' </summary>
    Public Property ActiveTestData As ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ActiveTestData)
            atd = Value
        End Set
    End Property
    ''' <summary>
    ''' The form always reports that it can be resized down to the graph alone, which the
    ''' MenuShowGraphOnly and MenuShowAll overrides carry out.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Records this form's hash code as the selected form, and the Emax group as the active one,
    ''' each time the form gets focus.
    ''' </summary>
    Protected Overrides Sub onGotFocus(ByVal e As System.EventArgs)
        'update the active Form
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Emax.name
    End Sub
    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus from translated captions. Each item
    ''' is wired to a handler here through AddressOf rather than through Handles clauses.
    ''' </summary>
    Private Sub initMenu()

        Dim FileMenu As ToolStripMenuItem = menuBar.Items.Add("&" & MultiLang.Translate("File"))
        Dim PageSetupMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
        Dim SaveGraphDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click)
        Dim SaveGraphBitmapAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim PrintPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim printMnu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim saveAsExcelMnu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)
        Dim CloseMnu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.Control Or Keys.X)
        Dim CloseAllMnu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X)

        With FileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(SaveGraphDataAsMenu)
            .Add(SaveGraphBitmapAsMenu)
            .Add(New ToolStripSeparator)
            .Add(PrintPreviewMenu)
            .Add(printMnu)
            .Add(New ToolStripSeparator)
            .Add(CloseMnu)
            .Add(CloseAllMnu)
        End With
        ' Called after the save items exist, because it sets their enabled state from the test
        ' data.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)

        Dim EditMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim JournalMessageMnu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)
        With EditMenu.DropDownItems
            .Add(JournalMessageMnu)
        End With

        ViewMenu = menuBar.Items.Add(MultiLang.Translate("View"))
        ' The View entries come from the form definition that matches the test type's FormID, so
        ' this menu can end up with no entries at all.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.power.pw_Harm.FormID(atd.com.m_TestTypeId))

        Dim OptionsMenu As ToolStripMenuItem = menuBar.Items.Add(MultiLang.Translate("Options"))
        Dim correctionsMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)
        With OptionsMenu.DropDownItems
            .Add(correctionsMenu)
        End With
        OptionsMenu.DropDownItems.Add(New ToolStripSeparator)
        BaselineMenu = OptionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line"))
        ' Fills the "Base Line" submenu that was just added. BaselineMenu must therefore be
        ' assigned before this call.
        CreateSetBaseLineMenu(Me, atd)

        menuBar.Items.Add(WindowsMenu)
        AddWindowItemToAll(Me, atd, atd.power.pw_Harm.FormID(atd.com.m_TestTypeId))


        ' If no view buttons were generated, both the View and Windows menus are hidden rather
        ' than shown empty.
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If

        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar
        Me.MainMenuStrip = New MenuStrip
    End Sub
    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets the shared CloseAll flag before closing, so Form_Closed also releases the child forms.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveTestData()
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub
    ''' <summary>
    ''' Exports the primary chart group's series to a new spreadsheet and saves it as .xls. The
    ''' default file name carries the current time, for example data_20240102030405.xls. A failed
    ''' SaveExcel shows a message, while exceptions are rethrown to the caller.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim FpSheet As New FarPoint.Win.Spread.FpSpread
            Dim SaveDialog As New SaveFileDialog
            SaveDialog.DefaultExt = "xml"
            SaveDialog.CheckFileExists = False
            SaveDialog.InitialDirectory = UI.GetFileSaveLocation
            SaveDialog.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            SaveDialog.Title = MultiLang.Translate("Save Data")
            SaveDialog.FileName = "data_" & Format(Now(), "yyyyMMddHHmmss") & ".xls"
            If SaveDialog.ShowDialog = DialogResult.OK Then
                ' The chosen folder is stored before the export, so the next dialog opens there
                ' even if the save fails.
                UI.UpdateDefaultSaveLocation(SaveDialog.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, FpSheet, chart.ChartGroups(atd.power.pw_Harm.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                If Not FpSheet.SaveExcel(SaveDialog.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If

        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the chart as an image with a header that is shown only while saving. The header is
    ''' hidden again both after success and in the error handler.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try

            ' Take the current contents of the chart and save it as a bitmap.
            Dim ChartTitle As String
            ChartTitle = Me.Text
            ' The title is used from the window caption. When the caption splits on "|" into
            ' exactly two parts, only the trimmed second part is kept, for example "Motor A |
            ' Power Harmonics" becomes "Power Harmonics". Any other caption is used whole.
            Dim split() As String = ChartTitle.Split("|")
            If split.Length = 2 Then
                ChartTitle = split(1).Trim
            End If

            chart.Header.Text = ChartTitle
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, ChartTitle)
            chart.Header.Visible = False

        Catch ex As Exception
            chart.Header.Visible = False
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save the graph image"))
        End Try
    End Sub
    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' Rebuilds the report dataset from scratch and then hands it, with printable copies of the
    ''' chart, legend and nameplate grid, to the report viewer or printer.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        ' Clearing first matters because UpdateGraphInfo edits GraphInfo row 0. Without the clear,
        ' leftover rows from an earlier print would be the ones updated.
        atd.power.pw_Harm.dsChartXML.Clear()
        ' add all the needed data to the dataset
        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()
        UpdateGraphInfo()
        Dim c1ch As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(chart)
        Dim c1Ldch As C1.Win.C1Chart.C1Chart = PrintingPreparation.PrepareChart(ChartLegend)
        Dim fps As FarPoint.Win.Spread.FpSpread = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Report.showPowerHarmonicsReport(c1ch, c1Ldch, fps, atd.power.pw_Harm.dsChartXML, IsPreview)
    End Sub
    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Opens a diagnostic message composer through the Messaging component, with the asset and test
    ''' identifiers filled in. Errors are displayed but not rethrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msgObj As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            Dim msgTab As Object = UI.getComponentRef("Messaging")
            msgObj.AssetOrgSite = atd.com.m_AssetOrgSite
            msgObj.MsgTypeId = 1
            msgObj.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            msgObj.TestTypeID = atd.com.m_TestTypeId
            msgObj.AssetName = atd.com.m_AssetName
            msgObj.AssetUUID = atd.com.m_AssetUUID
            msgTab.methodInterface("composeDiagnosticMsg", msgObj)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' For tech_type_id 9 the feature is refused with a message. Otherwise the corrections dialog
    ''' is shown modally, with this form as parent, and is disposed when it closes.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'launch Correct Displayed data dialog
        Dim dialog As New FormCorrectionsDialog(_refs, Me)
        dialog.SetActiveTestData = atd
        dialog.SetParentForm = Me
        dialog.setUiRef(UI)
        dialog.SetAssemblyLocation = assemblyLocation
        dialog.FormInitialize()
        dialog.StartPosition = FormStartPosition.CenterParent

        dialog.ShowDialog(Me)
        dialog.Dispose()

    End Sub
    ''' <summary>
    ''' Recomputes the power display for the current test data and marks the data as unsaved, so the
    ''' corrected values are treated as changes.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()

        DisplayUpdater.UpdatePower(atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)

    End Sub
    ''' <summary>
    ''' Flips the menu check and applies the new state to series 0–3 of both the chart and the
    ''' legend, then repaints both so they stay in step.
    ''' </summary>
    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        _chartingRef.SetPatternUse(chart, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUse(chart, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.power.pw_Harm.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub
    ''' <summary>
    ''' Inverts Checked. The same helper serves the pattern and marker items.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked Then ' turn off pattern use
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
    ''' Uses the clicked item's text to pick the form that is brought to the front.
    ''' </summary>
    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        'bring this form to the front
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub

    ''' <summary>
    ''' Child forms are released only when the close came from Close All, not from an ordinary
    ''' close.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        Show()
    End Sub
    ''' <summary>
    ''' Runs the whole setup, and order matters here. Menus need atd. The series can only be cached
    ''' after Harmonics has built the chart. The zoom slider needs the combo's index.
    ''' isFormInitialize is set True only after the switches are set, so their events during setup
    ''' do not zoom or scroll. Exceptions are rethrown.
    ''' </summary>
    Public Function FormInitialize() As Boolean

        Try
            initMenu()
            AddContextMenus()

            _chartingRef = UI.getComponentRef("Charting")

            power = New calculations.Power(_refs, atd)

            ' Call subroutine that plots the chart
            _powerGraphs.Harmonics(chart, ChartLegend, atd)

            '   ------------------------------ chart graph definitions --------------------------
            Dim seriesCol As New C1.Win.C1Chart.ChartDataSeriesCollection
            ' Assumes the primary group has at least four series, in the order phase 1, phase 2,
            ' phase 3, total. Fewer would raise an exception here.
            seriesCol = chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLine_Phase1 = seriesCol(0)
            cLine_Phase2 = seriesCol(1)
            cLine_Phase3 = seriesCol(2)
            cLine_Total = seriesCol(3)
            seriesCol = ChartLegend.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLinelegend_Phase1 = seriesCol(0)
            cLinelegend_Phase2 = seriesCol(1)
            cLinelegend_Phase3 = seriesCol(2)
            cLinelegend_Total = seriesCol(3)

            '  --------------------- Set up combo boxes at top of chart (for zoom) -------------------------------
            With cboScale
                ' Index 0 is "Full" and index i (1–7) is a zoom of 2^i, so the list reads x 2, x 4
                ' and so on up to x 128. For example, index 3 shows "x 8".
                .Items.Add(MultiLang.Translate("Full"))
                For i As Integer = 1 To 7
                    .Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, i)))
                Next
                .SelectedIndex = 0
            End With
            ' --------------- initialize slider bar for zoom -----------------------------
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), ScrollHChart, cboScale.SelectedIndex)
            ' --------------- Add Nameplate data-----------------------------
            InitializeNamePlateData()

            ' -------------Initialize switches (on, shows data ------------
            chk1.Checked = True
            chk2.Checked = True
            chk3.Checked = True
            chkTotal.Checked = True
            ' Because PlotMode is still 0, this fires optLinear_Checked, which calls
            ' SelectOptLinear while isFormInitialize is False, giving the first linear conversion
            ' in its startup form.
            optLinear.Checked = True
            ScrollHChart.Value = 0
            ' ---------------- Add title to report section ----------------
            SetReportTitle(assemblyLocation, atd.power.pw_Harm, atd)

            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, UI.activeSelection.dsServerProbes)

            ' A fresh dataset named powerSpectrum is made on each initialization. The charting
            ' component then creates its tables, which the report methods later fill by name
            ' (ReportInfo, GraphInfo).
            atd.power.pw_Harm.dsChartXML = New DataSet("powerSpectrum")
            _chartingRef.CreateChartDataSet(atd.power.pw_Harm.dsChartXML)

            isFormInitialize = True

            '  ------------------  add "legend" text to legend window (top right)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")

            FormId = atd.power.pw_Harm.FormID(atd.com.m_TestTypeId)

            Me.ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset)

            Return True

        Catch ex As Exception
            Throw (ex)
        End Try

    End Function
    ''' <summary>
    ''' Re-plots after the underlying data changed, for example after corrections. It rebuilds the
    ''' chart, fetches the series references again, reapplies the checkbox visibility and returns to
    ''' full zoom in linear mode. Any exception is swallowed, so a failure leaves the chart partly
    ''' updated without notice.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            _powerGraphs.Harmonics(chart, ChartLegend, atd)
            Dim seriesCol As C1.Win.C1Chart.ChartDataSeriesCollection
            seriesCol = chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLine_Phase1 = seriesCol(0)
            cLine_Phase2 = seriesCol(1)
            cLine_Phase3 = seriesCol(2)
            cLine_Total = seriesCol(3)
            seriesCol = ChartLegend.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)).ChartData.SeriesList
            cLinelegend_Phase1 = seriesCol(0)
            cLinelegend_Phase2 = seriesCol(1)
            cLinelegend_Phase3 = seriesCol(2)
            cLinelegend_Total = seriesCol(3)
            ' Must run after the series are fetched again, because the rebuilt series would
            ' otherwise show every line regardless of the checkboxes.
            setLinesToShow()
            '  --------------------- Set up combo boxes at top of chart (for zoom) -------------------------------
            cboScale.SelectedIndex = 0
            ' ----------Initialize slider bar for zoom -----------------------------
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), ScrollHChart, cboScale.SelectedIndex)
            ' -------------Initialize switches (on, shows data ------------
            ' The freshly calculated data is linear, so the switch runs as at the form's opening (no conversion from dB).
            isFormInitialize = False
            optLinear.Checked = True
            ScrollHChart.Value = 0

            ' SelectOptLinear is called directly because the CheckedChanged handler returns early
            ' when PlotMode is already LinearPlot, as it is when the form was already linear.
            If optLinear.Checked Then
                SelectOptLinear()
            Else
                SelectOptLinear()
                SelectOptDB()
            End If
            isFormInitialize = True
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.power.ProbeSetting, Nothing)
            ' Here the probe label is written with EditChartInfo into the existing chart dataset
            ' instead of being added, so repeated display changes do not stack up rows.
            _chartingRef.EditChartInfo(atd.power.pw_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            ' no implementation here
        End Try

    End Sub
    ''' <summary>
    ''' Reapplies each checkbox's current state to the newly fetched series and legend entries,
    ''' which also replots and refreshes the On/Off buttons.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim cbX() As CheckBox = {chk1, chk2, chk3, chkTotal}
        Dim idx As Short
        For idx = 0 To cbX.GetUpperBound(0) Step 1
            ChgSeriesStatus(cbX(idx))
            ChgSeriesStatus(cbX(idx))
        Next idx

    End Sub
    ''' <summary>
    ''' Builds the asset nameplate panel, keeps its first child control as the grid used for
    ''' printing, and docks the panel into PanelNP. Errors are rethrown.
    ''' </summary>
    Private Sub InitializeNamePlateData()
        Try
            Dim pnlAssetSummary As Panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, , True, atd.com.m_AssetSummayPanel)
            gridNamePlate = pnlAssetSummary.Controls(0)

            PanelNP.Controls.Add(pnlAssetSummary)
            pnlAssetSummary.Dock = DockStyle.Fill
        Catch ex As Exception
            Throw (ex)
        End Try
    End Sub
    ''' <summary>
    ''' Applies the zoom factor for the chosen index and stores the index on the harmonics data. It
    ''' does nothing during setup while isFormInitialize is False.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged

        If isFormInitialize Then
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), cboScale.SelectedIndex, ScrollHChart)
            atd.power.pw_Harm.ScaleIndex = sender.SelectedIndex
        End If
    End Sub
    ''' <summary>
    ''' Pans the zoomed X axis to the slider position. It is skipped before initialization
    ''' completes.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.power.pw_Harm.chGroup_Prm)), ScrollHChart)
        End If
    End Sub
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
    Private Sub chkTotal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTotal.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    ''' <summary>
    ''' Any control whose name contains "off" (case-insensitive) clears the three phase boxes, and
    ''' any other control sets them. The Total box is never changed. Each change raises that box's
    ''' CheckedChanged, and the chart is replotted.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)

        Dim chkwait As Boolean = True
        If c.Name.ToLower.Contains("off") Then
            chkwait = False
        End If

        chk1.Checked = chkwait
        chk2.Checked = chkwait
        chk3.Checked = chkwait
    End Sub
    ''' <summary>
    ''' A checked box shows its series and legend entry, and an unchecked one excludes both. An
    ''' unknown box name exits before the replot and the button update.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)
        ' this changes the appearance of the chart by changing the style of the lines for each phase
        ' it also sets the buttons on top that allow you to turn on or off particular lines
        Dim PatternNumber As Integer = -1
        Dim mystatus As Boolean = c.Checked

        Dim lineStyle As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Exclude
        If mystatus Then
            lineStyle = C1.Win.C1Chart.SeriesDisplayEnum.Show
        End If

        Select Case c.Name
            Case "chk1"
                cLine_Phase1.Display = lineStyle
                cLinelegend_Phase1.LegendEntry = mystatus
            Case "chk2"
                cLine_Phase2.Display = lineStyle
                cLinelegend_Phase2.LegendEntry = mystatus
            Case "chk3"
                cLine_Phase3.Display = lineStyle
                cLinelegend_Phase3.LegendEntry = mystatus
            Case "chkTotal"
                cLine_Total.Display = lineStyle
                cLinelegend_Total.LegendEntry = mystatus
            Case Else : Exit Sub
        End Select
        ' The replot uses the current PlotMode, so hiding or showing a line keeps the linear or dB
        ' scale.
        PowerHarmonicsChartPlotting.ReplotChart(atd, chart, PlotMode)

        cmdButtonDisplay(c.Name)
    End Sub

    ''' <summary>
    ''' Enables the phase On/Off buttons from how many of the three phase boxes are checked. The
    ''' name argument is not used in the decision.
    ''' </summary>
    Private Sub cmdButtonDisplay(ByVal name As String)
        ' this makes the top row of buttons (nameed with a number sign(#).  If no phases are selected
        ' on is disabled; if all phases are selected off is disaabled
        Dim state As String = MultiLang.Translate("On")
        ' Val of a checked box gives -1, Visual Basic's numeric True. All three checked sum to -3,
        ' so only Off is enabled. None checked gives 0, so only On is enabled. Two checked give
        ' -2, so both buttons are enabled.
        Dim permitt As Integer = Val(chk1.Checked) + Val(chk2.Checked) + Val(chk3.Checked)
        If permitt = -3 Then
            cmdPhaseOff.Enabled = True
            cmdPhaseOn.Enabled = False
        ElseIf permitt = 0 Then
            cmdPhaseOff.Enabled = False
            cmdPhaseOn.Enabled = True
        Else
            cmdPhaseOff.Enabled = True
            cmdPhaseOn.Enabled = True
        End If
    End Sub


#Region "Report Section"


    ''' <summary>
    ''' Appends seven label rows (title, test name, reporter, created date, test date, asset name,
    ''' asset location) to the ReportInfo table. Each row takes its Display_Name from row 0 of the
    ''' DataAnalysis_Header table in the report label definitions. An exception leaves whatever rows
    ''' were already added and is silently ignored.
    ''' </summary>
    Private Sub AddReportInfo()
        ' This subroutine puts information on the title or other text items into the dataset used
        ' by the report generation module (report).

        Try
            ' set up temporary variables
            Dim chartData As Data.DataTable
            chartData = atd.power.pw_Harm.dsChartXML.Tables("ReportInfo")
            Dim rowLabel As Data.DataRow
            Dim rotorData As Data.DataSet = Report.getReportLabelDef

            rowLabel = chartData.NewRow
            ' ----------- Title line ------------
            rowLabel("Name") = "Title"
            rowLabel("Display_Name") = rotorData.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim ShortTitle As String = ReportTitle.Generate(assemblyLocation, atd.power.pw_Harm.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' The title combines the short form title with the asset name and test time, for
            ' example "ShortTitle (Motor A - time)".
            rowLabel("Value") = ShortTitle & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            chartData.Rows.Add(rowLabel)

            ' ------------ Test Name ---------------
            rowLabel = chartData.NewRow
            rowLabel("Name") = "TestName"
            rowLabel("Display_Name") = rotorData.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            rowLabel("Value") = ReportTitle.Generate(assemblyLocation, atd.power.pw_Harm.FormID(atd.com.m_TestTypeId), "FullTitle")
            chartData.Rows.Add(rowLabel)
            ' --------------- Reported By line -------------
            rowLabel = chartData.NewRow
            rowLabel("Name") = "Reporter"
            rowLabel("Display_Name") = rotorData.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            rowLabel("Value") = atd.com.m_AgentName
            chartData.Rows.Add(rowLabel)
            ' --------------- Created Date line ----------------
            rowLabel = chartData.NewRow
            rowLabel("Name") = "CreatedDate"
            rowLabel("Display_Name") = rotorData.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is the time of printing, not of the test, written as
            ' month/day/year.
            rowLabel("Value") = Format(Now, "MM/dd/yyyy")
            chartData.Rows.Add(rowLabel)

            ' --------------- Test Date line ----------------
            rowLabel = chartData.NewRow
            rowLabel("Name") = "TestDate"
            rowLabel("Display_Name") = rotorData.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            rowLabel("Value") = atd.com.m_GMTDisplayTestDateTime
            chartData.Rows.Add(rowLabel)

            ' ------------- Asset Name & Location -------------
            rowLabel = chartData.NewRow
            rowLabel("Name") = "AssetName"
            rowLabel("Display_Name") = rotorData.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            rowLabel("Value") = atd.com.m_AssetName
            chartData.Rows.Add(rowLabel)

            rowLabel = chartData.NewRow
            rowLabel("Name") = "AssetLocation"
            rowLabel("Display_Name") = rotorData.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            rowLabel("Value") = atd.com.m_AssetLocation
            chartData.Rows.Add(rowLabel)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds the probe setting and the health level to the chart info. With a known health level
    ''' (not -1) it adds the health name with its color. Otherwise it adds the control's
    ''' HealthLevelID without a color. Errors are ignored.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(atd.power.pw_Harm.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
            If Not (atd.com.m_HealthLevelID = -1) Then
                _chartingRef.AddChartInfo(atd.power.pw_Harm.dsChartXML, MultiLang.Translate("Health Level"), Me.ConditionCodeControl1.HealthName, "", False, atd.com.m_HealthColor)
            Else
                _chartingRef.AddChartInfo(atd.power.pw_Harm.dsChartXML, MultiLang.Translate("Health Level"), Me.ConditionCodeControl1.HealthLevelID, "", True)
            End If
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Adds the single GraphInfo row that UpdateGraphInfo later edits. Displayed_Data and Scale
    ''' start empty and are filled from the current view afterwards.
    ''' </summary>
    Private Sub AddGraphInfo()

        Try

            Dim chartData As DataTable = atd.power.pw_Harm.dsChartXML.Tables("GraphInfo")
            Dim rowLabel As DataRow
            Dim rotorData As DataSet = Report.getReportLabelDef
            ' mark the graph as selected by default
            rowLabel = chartData.NewRow()
            rowLabel("ShowGraph") = "True"
            rowLabel("Name") = "Power Harmonics"
            rowLabel("Type") = "Bar"
            rowLabel("Displayed_Data") = ""
            rowLabel("Scale_Display_Name") = rotorData.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            rowLabel("Scale") = ""
            chartData.Rows.Add(rowLabel)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Records the current view on GraphInfo row 0. It writes "Linear" only when PlotMode is
    ''' LinearPlot and "DB" otherwise. The scale is empty at full zoom, or the combo text (for
    ''' example "x 4") when zoomed.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Try
            Dim chartData As DataTable = atd.power.pw_Harm.dsChartXML.Tables("GraphInfo")

            If PlotMode = LinearPlot Then
                chartData.Rows(0).Item("Displayed_Data") = "Linear"
            Else
                chartData.Rows(0).Item("Displayed_Data") = "DB"

            End If

            If cboScale.SelectedIndex = 0 Then
                chartData.Rows(0).Item("Scale") = ""
            Else
                chartData.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Fires for both checking and unchecking. It acts only when the button becomes checked and the
    ''' chart is not already linear, which avoids converting twice.
    ''' </summary>
    Private Sub optLinear_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles optLinear.CheckedChanged
        If PlotMode = LinearPlot Or Not optLinear.Checked Then Exit Sub
        SelectOptLinear()
    End Sub
    ''' <summary>
    ''' Converts the plotted data to linear and then resets the zoom. At index 0 it re-zooms
    ''' directly. Otherwise it sets index 0, and the combo's handler then does the zoom once the
    ''' form is initialized.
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
    Private Sub optDB_Checked(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDB.CheckedChanged
        If PlotMode = dBPlot Or Not optDB.Checked Then Exit Sub
        SelectOptDB()
    End Sub
    ''' <summary>
    ''' Same as SelectOptLinear but converts to dB. PlotMode is updated only after the conversion
    ''' has run.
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
#Region "Context Menu Code"
    ''' <summary>
    ''' Attaches a two-item context menu, "Show Graph Only" and "Show All", to the form. It starts
    ''' in the Show All state, matching the initially visible panels.
    ''' </summary>
    Public Sub AddContextMenus()
        Try
            ' This subroutine is required at the end of the initialization section (in startup) to 
            ' add the ability to get the show only chart form control.  The way it works is that it
            ' adds a pair of context menu items (ctxtMenuShowGraphOnly and ctxtMenuShowAll) that can be activated
            ' by selecting an object on the form created by this designer tool, right (or secondary)
            ' clicking on it and getting a popup menu with the choices described earlier.
            ' This works on the control selected and all its children.

            ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
            ctxtMenuShowAll.Checked = True

            showGraphMenu = New ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            ContextMenu = showGraphMenu

        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub
    ''' <summary>
    ''' The checked-state guard makes each switch happen once. Repeating it would keep growing the
    ''' form by the panel sizes. The form grows by the right panel's width and the top and bottom
    ''' panels' heights, so the chart keeps its size; for a 200-pixel right panel the width
    ''' increases by 200.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If ctxtMenuShowAll.Checked Then Exit Sub
        PanelTop.Visible = True
        PanelBottom.Visible = True
        PanelRight.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        Me.Width = Me.Width + PanelRight.Width
        Me.Height = Me.Height + (PanelTop.Height + PanelBottom.Height)
    End Sub
    ''' <summary>
    ''' The mirror of MenuShowAll: it hides the three panels and shrinks the form by their sizes, so
    ''' the chart area keeps its dimensions.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If ctxtMenuShowGraphOnly.Checked Then Exit Sub
        PanelTop.Visible = False
        PanelBottom.Visible = False
        PanelRight.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        Me.Width = Me.Width - PanelRight.Width
        Me.Height = Me.Height - (PanelTop.Height + PanelBottom.Height)
    End Sub
    Private Sub ctxtMenuShowAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub
    Private Sub chart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chart.Click
        MyBase.BringToFront()
    End Sub
    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        MyBase.BringToFront()
    End Sub
#End Region
    ''' <summary>
    ''' Starts a chart drag with the left button held, when Control is pressed or the pointer is
    ''' over the plot area. The current zoom index is passed along with it.
    ''' </summary>
    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove

        If e.Button = MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.PlotArea Then
                Dim chartArray() As C1.Win.C1Chart.C1Chart = {chart, ChartLegend}
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, atd.power.pw_Harm.FormID(atd.com.m_TestTypeId), atd.power.pw_Harm.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Saves the power test data through SavePowerData and always reports True.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function
    ''' <summary>
    ''' Starts as Minimized, so the first change to Normal only records the state. Axis units are
    ''' saved only on a Normal-to-Maximized change, not when going straight from Minimized to
    ''' Maximized.
    ''' </summary>
    Dim LastWindowState As FormWindowState = FormWindowState.Minimized
    Private prevXMajor, prevXMinor, prevYMajor, prevYMinor, prevY2Major, prevY2Minor As Double

    ''' <summary>
    ''' Acts only when the window state actually changes. Going from Normal to Maximized saves the
    ''' major and minor units of the X, Y and Y2 axes. Going from Maximized back to Normal restores
    ''' them and turns auto scaling back on.
    ''' </summary>
    Private Sub FormPowerHarmonics_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not (Me.WindowState = LastWindowState) Then
            ' Check if being maximized. Save Major/Minor unit values
            If (Me.WindowState = FormWindowState.Maximized) AndAlso (LastWindowState = FormWindowState.Normal) Then
                If (Not chart Is Nothing) Then
                    prevXMajor = chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = chart.ChartArea.AxisY2.UnitMinor
                End If
            End If
            ' Check if being restored to normal size...
            If (Me.WindowState = FormWindowState.Normal) AndAlso (LastWindowState = FormWindowState.Maximized) Then
                ' Check if this is a chart
                If Not chart Is Nothing Then
                    ' Restore Major/Minor unit values
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                    ' Restore to AutoScale
                    chart.ChartArea.AxisX.AutoMajor = True
                    chart.ChartArea.AxisX.AutoMinor = True
                    chart.ChartArea.AxisX.AutoOrigin = True
                    chart.ChartArea.AxisY.AutoMajor = True
                    chart.ChartArea.AxisY.AutoMinor = True
                    chart.ChartArea.AxisY.AutoOrigin = True
                    chart.ChartArea.AxisY2.AutoMajor = True
                    chart.ChartArea.AxisY2.AutoMinor = True
                    chart.ChartArea.AxisY2.AutoOrigin = True

                    ' This probably doesn't do too much, but we'll call
                    ' it anyway.
                    Me.Update()
                    Me.Refresh()
                End If
            End If
            ' Updating the stored state is what lets the next resize tell which transition took
            ' place.
            LastWindowState = Me.WindowState
        End If
    End Sub

    Private Sub ScrollHChart_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ScrollHChart.Scroll

    End Sub
End Class
