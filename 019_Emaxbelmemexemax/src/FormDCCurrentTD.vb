' Displays a DC current time-domain chart for the active test data (`atd`) and wraps it in a form
' with menus, a legend, an RMS grid, a nameplate panel and report metadata. The expected call
' order is: construct with the shared references, set `ActiveTestData`, the assembly location and
' the report reference, then call `FormInitialize` before showing the form. `FormInitialize` runs
' `RotEval.CalcTimeDomain` and has `DCGraphs` draw the chart and legend. It then fills the grid
' and the `dsChartXML` DataSet that printing and report output read. State is shared through
' `atd.RotEval.TD`, which holds the primary chart group index, the chart DataSet and the chosen
' scale index. `DisplayChanged` redraws everything after data corrections, and the
' `isFormInitialize` flag keeps the scale and scroll handlers idle until the first build has
' finished.
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects
Imports ZenroLin.belmemex.emax
Imports Emax.belmemex.emax.calculations

Public Class FormDCCurrentTD
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    ''' <summary>
    ''' Calculation object created in `FormInitialize` from the UI references and `atd`; its
    ''' `CalcTimeDomain` result decides whether the form can be shown at all.
    ''' </summary>
    Private rotEvalCalc As RotEval
    Private _refs As ReferenceObjects
    Public isFormInitialize As Boolean
    ''' <summary>
    ''' Draws the time-domain series into both the main chart and the legend chart; `FormInitialize`
    ''' and `DisplayChanged` both use it.
    ''' </summary>
    Private _dcGraphs As DCGraphs
    Private _pdo
    Private Report
    ''' <summary>
    ''' Late-bound charting component; it is set in the constructor and set again from `UI` in
    ''' `FormInitialize`, and handles sliders, zoom, patterns, markers, image saving and the chart
    ''' DataSet.
    ''' </summary>
    Private _chartingRef
    Friend assemblyLocation As String
    Friend gridNamePlate As FpSpread
    ''' <summary>
    ''' Handles to series 0 of the primary chart group in the chart and legend; they must be re-read
    ''' after every redraw because `CurrentTimeDomain` rebuilds the series.
    ''' </summary>
    Private cLineChart_I1 As ChartDataSeries
    Private cLinelegend_I1 As ChartDataSeries
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem
    Private menuBar As New MenuStrip
    Public WithEvents ViewMenu As ToolStripMenuItem
    Public WithEvents ConditionCodeMenu As ToolStripMenuItem
    Public WithEvents BaselineMenu As ToolStripMenuItem
    Public WithEvents showGraphMenu As ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New MenuItem
    Public WithEvents ctxtMenuShowAll As New MenuItem

    ''' <summary>
    ''' Stores the references before `InitializeComponent` so designer-created controls and the base
    ''' class can reach them; the graphs helper and charting component are created right after.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        InitializeComponent()
        _dcGraphs = New DCGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    Public WriteOnly Property setLocation As String
        Set(value As String)
            assemblyLocation = value
        End Set
    End Property

    Public Sub setpdoRef(ByRef pdo As Object)
        _pdo = pdo
    End Sub

    Public WriteOnly Property setReportRef As Object
        Set(value As Object)
            Report = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the `atd` field held by the base class; it must be set before `FormInitialize`,
    ''' because menu building and all calculations read `atd.com` and `atd.RotEval`.
    ''' </summary>
    Public Property ActiveTestData As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = value
        End Set
    End Property

    ''' <summary>
    ''' Always True, telling callers that this form supports the graph-only layout given by the
    ''' context menu.
    ''' </summary>
    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Records this form's hash code as the selected open form and sets the active selection group,
    ''' so shared UI code can tell which form has focus.
    ''' </summary>
    Protected Overloads Overrides Sub OnGotFocus(e As EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus; the View entries, the baseline items
    ''' and the window list come from shared helpers keyed by the test name and the form ID for the
    ''' current test type.
    ''' </summary>
    Private Sub initMenu()
        Dim editMenu As ToolStripMenuItem
        Dim fileMenu = DirectCast(menuBar.Items.Add("&" + MultiLang.Translate("File")), ToolStripMenuItem)
        Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
        Dim saveChartDataAsMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, Keys.Control Or Keys.Alt Or Keys.S)
        Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)
        Dim closeMenu As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, Keys.Control Or Keys.X)
        Dim closeAllMenu As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, Keys.Control Or Keys.Shift Or Keys.X)
        With fileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveChartDataAsMenu)
            .Add(saveBitmapMenu)
            .Add(New ToolStripSeparator())
            .Add(printPreviewMenu)
            .Add(printMenu)
            .Add(New ToolStripSeparator())
            .Add(closeMenu)
            .Add(closeAllMenu)
        End With
        ' Lets the shared helper enable or disable the save items from the current test data
        ' state, so it must run after both save items exist.
        isSaveDataEnabled(Me, atd)

        editMenu = DirectCast(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)
        Dim composeMessageMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)
        With editMenu.DropDownItems
            .Add(composeMessageMenu)
        End With

        ViewMenu = DirectCast(menuBar.Items.Add(MultiLang.Translate("View")), ToolStripMenuItem)
        ' View items are generated per form ID; clicking one goes to
        ' `formControlMenuButton_Click`, which opens or closes that form.
        buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.RotEval.TD.FormID(atd.com.m_TestTypeId))


        Dim Options As ToolStripMenuItem = DirectCast(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)
        Dim CorrectDisplayedData As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)
        Options.DropDownItems.Add(CorrectDisplayedData)
        CorrectDisplayedData.Enabled = True
        Options.DropDownItems.Add(New ToolStripSeparator())
        ConditionCodeMenu = DirectCast(Options.DropDownItems.Add(MultiLang.Translate("Set Condition Code")), ToolStripMenuItem)
        BaselineMenu = DirectCast(Options.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)
        ' Fills the Base Line submenu created on the line above, so the menu item must exist
        ' before this call.
        CreateSetBaseLineMenu(Me, atd)

        Dim GraphLineStyle = DirectCast(Options.DropDownItems.Add(MultiLang.Translate("Graph Line Style")), ToolStripMenuItem)
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With GraphLineStyle
            .DropDownItems.Add(ShowPatternsMenu)
            .DropDownItems.Add(ShowMarkersMenu)
        End With

        menuBar.Items.Add(WindowsMenu)
        ' Adds a Windows entry for this form to every open form's window list, keyed by the same
        ' form ID as the View menu.
        AddWindowItemToAll(Me, atd, atd.RotEval.TD.FormID(atd.com.m_TestTypeId))


        Controls.Add(menuBar)
        MainMenuStrip = menuBar

        MainMenuStrip = New MenuStrip
    End Sub

    Private Sub showInClipBoardMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub closeMenu_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the shared `CloseAll` flag before closing; `Form_Closed` reads it and releases the
    ''' child forms as well.
    ''' </summary>
    Private Sub closeAllMenu_Click(sender As Object, e As EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    Private Sub SaveTestDataMenu_Click(sender As Object, e As EventArgs)
        SaveTestData()
    End Sub

    Private Sub SaveChangedDataMenu_Click(sender As Object, e As EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Exports the primary chart group's series to a new FpSpread through `ExportToExcel`, then
    ''' writes it to the file the user picks; a failed save shows a message, and an exception is
    ''' thrown again to the caller.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(sender As Object, e As EventArgs)
        Try
            Dim SaveExcelSS As New FarPoint.Win.Spread.FpSpread
            Dim sfd As New SaveFileDialog
            sfd.DefaultExt = "xml"
            sfd.CheckFileExists = False
            ' The dialog starts in the last used save folder, and after OK the chosen path becomes
            ' the new default through `UpdateDefaultSaveLocation`.
            sfd.InitialDirectory = UI.GetFileSaveLocation
            sfd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            sfd.Title = MultiLang.Translate("Save Data")
            ' The default file name embeds the current time as yyyyMMddHHmmss, so repeated exports
            ' do not suggest the same name.
            sfd.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If sfd.ShowDialog() = DialogResult.OK Then
                UI.UpdateDefaultSaveLocation(sfd.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Text, SaveExcelSS, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList, 0, 3, Nothing, -1, 0)
                If Not SaveExcelSS.SaveExcel(sfd.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"), MultiLang.Translate("Save Status"))
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Save as bmp
    ''' </summary>
    ''' <param name="sender">The Event sender.</param>
    ''' <param name="e">An EventArgs object that contains the event data.</param>
    Private Sub saveBitmapMenu_Click(sender As Object, e As EventArgs)

        Try
            ' The form caption becomes the chart header and the file name hint; a caption such as
            ' "Pump 3 | Current TD" splits into exactly two parts and yields "Current TD", while
            ' any other caption is used whole.
            Dim fileext As String = Text
            Dim separator = {"|"c}
            Dim parts As String() = fileext.Split(separator)
            If parts.Length = 2 Then
                fileext = parts(1).Trim()
            End If
            chart.Header.Text = fileext
            ' The header is shown only while the image is saved and is hidden again on both the
            ' normal and the exception path, so the on-screen chart stays without a title.
            chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(chart, fileext)
            chart.Header.Visible = False
        Catch ex As Exception
            chart.Header.Visible = False
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub printMenu_Click(sender As Object, e As EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' `UpdateGraphInfo` runs first so the scale shown in the report matches the current zoom;
    ''' print-ready copies of the chart, legend, nameplate and RMS grid then go with `dsChartXML` to
    ''' the report component, which either previews or prints.
    ''' </summary>
    Private Sub print(IsPreview As Boolean)
        UpdateGraphInfo()
        Dim ChartToPrint = PrintingPreparation.PrepareChart(chart)
        Dim ChartLegendToPrint = PrintingPreparation.PrepareChart(ChartLegend)
        Dim NamePlateToPrint = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        Dim TotalRMSToPrint = PrintingPreparation.PrepareGrid(gridRMS, True, False)
        Report.showCurrrentTimeDomainReport(ChartToPrint, ChartLegendToPrint, NamePlateToPrint, TotalRMSToPrint, atd.RotEval.TD.dsChartXML, IsPreview)
    End Sub

    Private Sub saveAsExcelMenu_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Packs asset and test identifiers from `atd.com` into a `composeDiagnosticMsg` object and
    ''' hands it by method name to the Messaging component; any error is shown through
    ''' `Debug.DisplayError` rather than thrown.
    ''' </summary>
    Private Sub NotesMenu_Click(sender As Object, e As EventArgs)
        Dim MessagingRef
        Dim NotesInterfaceObject As New composeDiagnosticMsg
        Try
            MessagingRef = UI.getComponentRef("Messaging")
            With NotesInterfaceObject
                .AssetOrgSite = atd.com.m_AssetOrgSite
                .MsgTypeId = 1
                .BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
                .TestTypeID = atd.com.m_TestTypeId
                .AssetName = atd.com.m_AssetName
                .AssetUUID = atd.com.m_AssetUUID

            End With

            MessagingRef.methodInterface("composeDiagnosticMsg", NotesInterfaceObject)

        Catch ex As Exception
            Debug.DisplayError(ex, "")

        End Try
    End Sub
    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)
        ' When the active selection's tech type id is 9, corrections are refused with an
        ' information box and no dialog opens.
        If (_refs.UI.activeselection.testHistory.tech_type_id = 9) Then
            Dim myresult = MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The corrections dialog gets the test data, this form as parent, the UI reference and the
        ' assembly location, and `FormInitialize` must run before it is shown modally; it is
        ' disposed once it closes.
        Dim CF = New FormCorrectionsDialog(_refs, Me)
        CF.SetActiveTestData = atd
        CF.SetParentForm = Me
        CF.setUiRef(UI)
        CF.SetAssemblyLocation = assemblyLocation
        CF.FormInitialize()
        CF.StartPosition = FormStartPosition.CenterParent
        CF.ShowDialog(Me)
        CF.Dispose()
    End Sub

    ''' <summary>
    ''' Public entry that recomputes `RotEval` for the current test data through `DisplayUpdater`
    ''' with the same mode 2 used by `CalcTimeDomain`, then marks the data as not saved so the save
    ''' items and prompts know changes exist.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdateRotEval(atd, isFormInitialize, 2)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Flips the check mark of a menu item; the Show Patterns and Show Markers handlers read the
    ''' new state right after this call.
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

    Private Sub ShowPatternsMenu_Click(sender As Object, e As EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        ' Applies the same pattern setting to the main chart and the legend, so legend swatches
        ' match the plotted lines; both charts are refreshed afterwards.
        _chartingRef.SetPatternUse(chart, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        _chartingRef.SetPatternUse(ChartLegend, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    Private Sub ShowMarkersMenu_Click(sender As Object, e As EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        ' Same as the pattern toggle but for point markers, applied to the chart and the legend
        ' together.
        _chartingRef.SetMarkerUse(chart, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        _chartingRef.SetMarkerUse(ChartLegend, atd.RotEval.TD.chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        chart.Refresh()
        ChartLegend.Refresh()
    End Sub

    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        ' The clicked window item's text identifies which open form to bring to the front.
        SendFormToFront(atd, sender.text)
    End Sub

    ''' <summary>
    ''' A checked View item means that form is already open, so it is found by its caption in the
    ''' form list and closed; an unchecked item is resolved to a form name from the XML definition,
    ''' then built and shown.
    ''' </summary>
    Public Sub formControlMenuButton_Click(sender As Object, e As System.EventArgs)
        If sender.checked Then
            Dim frm = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, atd)
            If Not frm Is Nothing Then
                frm.Close()
            End If
        Else
            Dim FormName = FormControlSharedMethods.GetNameFromXML(sender.text, atd)
            Dim objForm = FormInitializer.InitForm(atd, FormName)
            If Not objForm Is Nothing Then
                objForm.show()
                'UI was not refreshing after showing file
                UI.refresh()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Child forms are released only when Close All started the close; a plain Close leaves the
    ''' other forms open.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If atd.com.CloseAll Then
            ReleaseChildren(atd)
        End If

    End Sub

    ''' <summary>
    ''' Returns early when the health level is unchanged; otherwise it updates the stored name,
    ''' level and color only when both the asset UUID and org site match this form's asset, then
    ''' redraws the health display. Any exception is swallowed.
    ''' </summary>
    Public Sub UpdateAssetHealth(asset_UUID As String, asset_org_site As String, HealthName As String, HealthRGBColor As String, HealthLevelID As String)
        Try
            If atd.com.m_HealthLevelID = HealthLevelID Then
                Exit Sub
            End If
            If (atd.com.m_AssetUUID = asset_UUID And atd.com.m_AssetOrgSite = asset_org_site) Then
                atd.com.m_HealthLevelID = HealthLevelID
                atd.com.m_HealthName = HealthName
                atd.com.m_HealthColor = Global.belmemex.util.General.convertRGBStringToInteger(HealthRGBColor)
                UpdatehealthLevel(atd, False, HealthName, HealthRGBColor)
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Sub showForm()
        Me.Show()
    End Sub
    ''' <summary>
    ''' Returns False without building the chart when `CalcTimeDomain` finds no data; the caller
    ''' should then not show the form. Other failures are thrown again.
    ''' </summary>
    Public Function FormInitialize() As Boolean
        '-----------------------------------------------------------------------------
        'Description: Initializes the graphics window.
        '-----------------------------------------------------------------------------
        Try

            ' The RMS grid is set read-only before the data is written into it by
            ' `InitGridSpectrum`.
            Spreads.defaultGridSetup(gridRMS, OperationMode.ReadOnly)
            initMenu()
            AddContextMenus()
            _chartingRef = UI.getComponentRef("Charting")

            rotEvalCalc = New RotEval(ReferenceObjects.CreateReferenceObject(UI), atd)

            'Generate the graphic based on the selected data.
            Dim bHaveData As Boolean
            bHaveData = rotEvalCalc.CalcTimeDomain(2)
            If Not bHaveData Then
                Return False
            End If
            ' Draws the chart and legend; the series handles below can only be taken after this,
            ' because drawing creates the series.
            _dcGraphs.CurrentTimeDomain(chart, ChartLegend, atd)


            GetResultsArrayData()
            InitGridSpectrum()


            ' Caches series 0 of the primary group for `ChgSeriesStatus`; checking `chkI1` further
            ' down raises `CheckedChanged`, which needs these handles to be set.
            With chart.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
                cLineChart_I1 = .Item(0)
            End With
            With ChartLegend.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
                cLinelegend_I1 = .Item(0)
            End With

            'cboScale
            cboScale.Items.Add("Full")
            For i As Integer = 1 To 8
                cboScale.Items.Add(("X " & Str((2 ^ i))))
            Next
            ' Selecting index 7 raises `SelectedIndexChanged`, but `isFormInitialize` is still
            ' False here, so the handler does nothing and the slider is set up directly on the
            ' next line instead.
            cboScale.SelectedIndex = 7
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            InitializeNamePlateData()

            chkI1.Checked = True

            Me.lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, Nothing)

            SetReportTitle(assemblyLocation, atd.RotEval.TD, atd)

            ' A fresh DataSet replaces any previous one on the shared TD object; the charting
            ' component creates its tables, which the three Add methods below fill and `print`
            ' later reads.
            atd.RotEval.TD.dsChartXML = New DataSet("CurrentTimeDomain")
            _chartingRef.CreateChartDataSet(atd.RotEval.TD.dsChartXML)

            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()
            ' From here on the scale combo and the scroll bar handlers act on the chart.
            isFormInitialize = True

            MultiLang.TranslateSpreadSheet(gridNamePlate)
            MultiLang.TranslateSpreadSheet(gridRMS)

            ChartLegend.Header.Text = MultiLang.Translate("Legend")


            ' Sets the base class form ID from the test type so drag and drop and the shared
            ' window logic know which form this is.
            FormId = atd.RotEval.TD.FormID(atd.com.m_TestTypeId)
            ConditionCodeControl1.Initialize(_refs, _refs.ActiveAsset, Nothing)
            Return True
        Catch e As Exception
            Throw e
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds values, the grid and both charts after the data changes, then takes the new series
    ''' handles and reapplies the check box state. It resets the zoom to index 7 and updates the
    ''' probe setting in the chart DataSet. Errors are shown, not thrown.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            GetResultsArrayData()
            InitGridSpectrum()
            _dcGraphs.CurrentTimeDomain(chart, ChartLegend, atd)
            With chart.ChartGroups.Item(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
                cLineChart_I1 = .Item(0)
            End With
            With ChartLegend.ChartGroups(atd.RotEval.TD.chGroup_Prm).ChartData.SeriesList
                cLinelegend_I1 = .Item(0)
            End With

            setLinesToShow()
            ' With `isFormInitialize` True, changing the index runs the zoom handler and stores
            ' the scale index; when the index is already 7 no event fires, so the slider is also
            ' set explicitly below.
            cboScale.SelectedIndex = 7
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), ScrollHChart, cboScale.SelectedIndex)
            Me.lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, atd.RotEval.ProbeSetting, Nothing)
            _chartingRef.EditChartInfo(atd.RotEval.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch e As Exception
            Debug.DisplayError(e, "")
        End Try
    End Sub
    ''' <summary>
    ''' Reapplies each series check box to the newly created series; currently only `chkI1` is
    ''' listed, and both calls apply the same checked state.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim chkAllBoxes() As CheckBox = {chkI1}
        Dim i As Short
        For i = 0 To chkAllBoxes.GetUpperBound(0)
            Me.ChgSeriesStatus(chkAllBoxes(i))
            Me.ChgSeriesStatus(chkAllBoxes(i))
        Next
    End Sub
    Private Sub InitializeNamePlateData()
        Try
            Dim np As Panel
            ' Builds a nameplate panel from the asset summary; its first control is kept as
            ' `gridNamePlate` because printing and translation use that grid.
            np = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, , True)
            gridNamePlate = DirectCast(np.Controls(0), FpSpread)
            PanelNP.Controls.Add(np)
            np.Dock = DockStyle.Fill
        Catch e As Exception
            Throw e
        End Try
    End Sub

    ''' <summary>
    ''' Adds one row per report header field to the ReportInfo table. The display names come from
    ''' the report label definitions, and the values come from the asset, the agent and the test
    ''' date. Any exception ends the method silently and keeps the rows already added.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim table As DataTable = atd.RotEval.TD.dsChartXML.Tables("ReportInfo")
            Dim row As DataRow
            Dim dsLabels As DataSet = Report.getReportLabelDef()

            row = table.NewRow()
            row("Name") = "Title"
            row("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("Title")
            Dim FullTitleShort As String = ReportTitle.Generate(assemblyLocation, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), "ShortTitle")
            ' The title value combines the short report title with the asset name and the
            ' displayed GMT test time in the form "Title (Asset - time)".
            row("Value") = FullTitleShort & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"
            table.Rows.Add(row)

            row = table.NewRow()
            row("Name") = "TestName"
            row("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("TestName")
            row("Value") = ReportTitle.Generate(assemblyLocation, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), "FullTitle")
            table.Rows.Add(row)

            row = table.NewRow()
            row("Name") = "Reporter"
            row("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("Reporter")
            row("Value") = atd.com.m_AgentName
            table.Rows.Add(row)

            row = table.NewRow()
            row("Name") = "CreatedDate"
            row("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
            ' The created date is the current local date in MM/dd/yyyy form, not the test date.
            row("Value") = Format(Now, "MM/dd/yyyy")
            table.Rows.Add(row)

            row = table.NewRow()
            row("Name") = "TestDate"
            row("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("TestDate")
            row("Value") = atd.com.m_GMTTestDateTime
            table.Rows.Add(row)

            row = table.NewRow()
            row("Name") = "AssetName"
            row("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("AssetName")
            row("Value") = atd.com.m_AssetName
            table.Rows.Add(row)

            row = table.NewRow()
            row("Name") = "AssetLocation"
            row("Display_Name") = dsLabels.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
            row("Value") = atd.com.m_AssetLocation
            table.Rows.Add(row)

        Catch e As Exception

        End Try

    End Sub
    Private Sub AddChartInfo()
        Try
            ' Writes the probe setting label and value into the chart DataSet; failures are
            ' ignored so the form still opens.
            _chartingRef.AddChartInfo(atd.RotEval.TD.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch e As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds the single GraphInfo row; `UpdateGraphInfo` later edits `Rows(0)` of this table, so
    ''' this row must exist first.
    ''' </summary>
    Private Sub AddGraphInfo()
        Try
            Dim table As DataTable = atd.RotEval.TD.dsChartXML.Tables("GraphInfo")
            Dim row As DataRow
            Dim dsLabels As DataSet = Report.getReportLabelDef()
            row = table.NewRow()
            row("ShowGraph") = "True"
            row("Name") = "Current Time Domain"
            row("Type") = "XYPlot"
            row("Displayed_Data") = ""
            row("Scale_Display_Name") = dsLabels.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
            row("Scale") = ""
            table.Rows.Add(row)

        Catch e As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies the zoom choice into the GraphInfo row: index 0 ("Full") stores an empty scale, and
    ''' any other index stores the item text such as "X  128".
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Try
            Dim table As DataTable = atd.RotEval.TD.dsChartXML.Tables("GraphInfo")

            If Me.cboScale.SelectedIndex = 0 Then
                table.Rows(0)("Scale") = ""
            Else
                table.Rows(0)("Scale") = Me.cboScale.SelectedItem
            End If
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Scrolling pans the x axis only after initialization; earlier value changes are ignored.
    ''' </summary>
    Private Sub ScrollHChart_ValueChanged(sender As Object, e As EventArgs) Handles ScrollHChart.ValueChanged
        If Me.isFormInitialize Then
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), ScrollHChart)
        End If
    End Sub
    Private Sub CboScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScale.SelectedIndexChanged
        If Me.isFormInitialize Then
            ' Zooms the x axis to the selected level and stores the index on the shared TD object,
            ' so other code sees the current scale.
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(atd.RotEval.TD.chGroup_Prm), cboScale.SelectedIndex, ScrollHChart)
            atd.RotEval.TD.ScaleIndex = sender.SelectedIndex
        End If
    End Sub
    Private Sub chkI1_CheckChanged(sender As Object, e As EventArgs) Handles chkI1.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub
    ''' <summary>
    ''' A checked box maps to `Show` and an unchecked one to `Hide` for the chart series, and the
    ''' legend entry follows the same flag; check boxes with other names do nothing.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)

        Dim blnFlag As Boolean
        Dim display As SeriesDisplayEnum
        blnFlag = c.Checked
        display = SeriesDisplayEnum.Hide
        If blnFlag = True Then display = SeriesDisplayEnum.Show

        Select Case (c.Name)
            Case "chkI1" : cLineChart_I1.Display = display : cLinelegend_I1.LegendEntry = blnFlag
            Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' Copies the three total RMS current values from `atd.com.vType` into the time-domain object;
    ''' only the first is cast to Single.
    ''' </summary>
    Private Sub GetResultsArrayData()
        atd.RotEval.TD.CurrentTotRMS1_TimeDomain =
            CType(atd.com.vType.CurrentTotRMS1_32, Single)
        atd.RotEval.TD.CurrentTotRMSAvg_TimeDomain =
            atd.com.vType.CurrentTotRMSavg_44

        atd.RotEval.TD.CurrentTotRMSImbal_TimeDomain =
                    atd.com.vType.CurrentTotRMSImbal_106

    End Sub

    ''' <summary>
    '''  Initializes the grid for spectrum data.
    ''' </summary>
    Private Sub InitGridSpectrum()

        ' Select the current sheet.
        With gridRMS.ActiveSheet
            ' The value is formatted with "#.00", which keeps two decimals but drops a leading
            ' zero: 3.5 shows as "3.50" and 0.5 as ".50".
            .Cells(1, 1).Text =
            Format(atd.RotEval.TD.CurrentTotRMS1_TimeDomain, "#.00")

        End With
    End Sub
#Region "Context Menu - Show Graph Only"
    ' If ctxtMenuShowGraphOnly is clicked, then only display form and graph, otherwise display the complete form
    Public Sub AddContextMenus()
        ' Builds the two-item context menu with Show All checked, matching the full layout the
        ' form opens with.
        Try
            ctxtMenuShowGraphOnly.Text = "Show Graph Only"
            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Text = "Show All"
            ctxtMenuShowAll.Checked = True
            showGraphMenu = New System.Windows.Forms.ContextMenu
            showGraphMenu.MenuItems.Add(ctxtMenuShowGraphOnly)
            showGraphMenu.MenuItems.Add(ctxtMenuShowAll)
            Me.ContextMenu = showGraphMenu
        Catch e As Exception
            Throw e
        End Try

    End Sub
    ''' <summary>
    ''' Applies the full layout only when it is not already active, so the panel sizes are added
    ''' back exactly once. For example, a right panel 200 wide plus top and bottom panels of 50 and
    ''' 80 grow the form by 200 by 130.
    ''' </summary>
    Public Overrides Sub MenuShowAll()
        If Not ctxtMenuShowAll.Checked Then
            PanelTop.Visible = True
            PanelBottom.Visible = True
            PanelRight.Visible = True

            ctxtMenuShowGraphOnly.Checked = False
            ctxtMenuShowAll.Checked = True
            Width += PanelRight.Width
            Height += PanelTop.Height + PanelBottom.Height
        End If
    End Sub

    ''' <summary>
    ''' Hides the surrounding panels and shrinks the form by their sizes so the chart keeps its
    ''' size; the checked guard stops repeated clicks from shrinking the form twice.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()
        If Not ctxtMenuShowGraphOnly.Checked Then
            PanelTop.Visible = False
            PanelBottom.Visible = False
            PanelRight.Visible = False

            ctxtMenuShowGraphOnly.Checked = True
            ctxtMenuShowAll.Checked = False
            Width -= PanelRight.Width
            Height -= PanelTop.Height + PanelBottom.Height
        End If
    End Sub
    Private Sub ctxtMenuShowAll_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(sender As Object, e As EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub
    Private Sub chart_Click(sender As Object, e As EventArgs) Handles chart.Click
        BringToFront()

    End Sub
    Private Sub showGraphMenu_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        BringToFront()
    End Sub
    Private Sub chart_MouseMove(sender As Object, e As MouseEventArgs) Handles chart.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Drag and drop starts on a left-button move when Ctrl alone is held or the pointer is
            ' over the plot area; it passes the form ID and the current zoom index.
            If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
                PerformChartDoDragDrop(atd, chart, atd.RotEval.TD.FormID(atd.com.m_TestTypeId), atd.RotEval.TD.FormID(atd.com.m_TestTypeId), cboScale.SelectedIndex, Me)
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Wraps the current test data in a `SaveRotorEvaluationData` and saves it through the base
    ''' class; it returns True regardless of what the save did.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SaveRotorEvaluationData(atd))
        Return True
    End Function
    ''' <summary>
    ''' Starts as Minimized so the first resize after opening counts as a state change and records
    ''' the real state without saving any axis units.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized
    ''' <summary>
    ''' Axis major and minor units saved when the form is maximized from Normal, and put back when
    ''' it returns to Normal.
    ''' </summary>
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double
    Private Sub FormDCCurrentTD_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Not Me.WindowState = LastWindowState Then     'Window state changed
            ' MAXIMIZE IN PROGRESS
            ' record the original settings so we can refer to later when i can go back down!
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

            ' Restore in progress
            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                If Not chart Is Nothing Then
                    chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                    ' turn back on autoscaling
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

            ' The current state is remembered only when it changed, so plain size changes in the
            ' same state skip both branches.
            LastWindowState = Me.WindowState
        End If
    End Sub
End Class
