' Shows one inrush/start-up current recording as a chart with a movable vertical cursor, a
' spectrum grid that compares the peak with the cursor position, and a duration grid holding start
' time, start amplitude, end time and duration. The constructor wires the chart mouse handlers and
' the graph builder, and FormInitialize must run next: it builds the chart, keeps references to
' the current and cursor series, and fills the combos and grids. It also estimates the start-up
' when no start is stored and creates the report dataset. Cursor buttons, keys and the Start/End
' buttons then write the cursor position into the shared test data and store the duration straight
' away. DisplayChanged repeats the chart build after a recalculation, and the menus route to
' saving, export, printing, messaging and the corrections dialog.
Option Explicit On

Imports ZenroLin
Imports ZenroLin.belmemex.emax
Imports ZenroLin.Simplified
Imports belmemex.util
Imports belmemex.util.methodInterfaceObjects

Imports System.IO
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports Emax.belmemex.emax.inrush
Imports Emax.belmemex.emax.calculations

Partial Public Class InRushForm
    Inherits ClsFormControlUtil
    Implements ISaveTestData, IFormStackable


    ''' <summary>
    ''' The chart exists only after InitializeComponent, so its mouse handlers are added after that
    ''' call. The references and test data are stored before it, because later calls in the
    ''' constructor read them.
    ''' </summary>
    Sub New(ByRef activeTestData As ActiveTestData, ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        atd = activeTestData
        InitializeComponent()
        ' A click on the chart puts the cursor there, a drag moves it (ClsFormControlUtil).
        AddHandler chart.MouseDown, AddressOf chart_MouseDown
        AddHandler chart.MouseMove, AddressOf chart_MouseMove

        ' Built once here because both FormInitialize and DisplayChanged rebuild the chart through
        ' this same object.
        _inrushGraphs = New InRushGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub
    ''' <summary>
    ''' Typed as Object, so every call made through it is late-bound and a missing member fails only
    ''' at run time.
    ''' </summary>
    Private ReadOnly Property UI() As Object
        Get
            Return _refs.UI
        End Get
    End Property

    Dim _refs As ReferenceObjects
    Private _inrushGraphs As InRushGraphs
    ''' <summary>
    ''' Stays False until FormInitialize completes, so the scale and scroll handlers do nothing
    ''' while the scale combo is being filled and before the slider is set up. After that, any
    ''' change of the scale index, including the reset in DisplayChanged, zooms the chart.
    ''' </summary>
    Public isFormInitialize As Boolean

    '---------------------
    ' Global Vars
    '---------------------
    '-------------------------------------------
    ' Note: moved from local to global
    '       since CustomGrid was used
    '-------------------------------------------
    ' ChartData Object
    Dim Pdo As Object
    Dim _chartingRef As Object
    Dim Report As Object
    ''' <summary>
    ''' Created in FormInitialize, so DisplayChanged and EstimateStartUp can run only after it.
    ''' </summary>
    Dim inrushCalcs As calculations.InRush

    Dim child As Object
    ''' <summary>
    ''' Private and written only by setCursorName and the double-click handler. The rename dialog
    ''' gets this form, so a new name reaches this field only through setCursorName before the
    ''' dialog returns OK.
    ''' </summary>
    Dim CursorName As String
    ''' <summary>
    ''' Index of the data point matched to the cursor's X value. It is recomputed from the cursor
    ''' before every use rather than kept in step with cursor moves.
    ''' </summary>
    Dim selectedPoint As Long

#Region "SaveTestDataMenu_Click"
    Friend assemblyLocation As String


    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread

    ''' <summary>
    ''' Both references are fetched again after every InRushGraphs.InRush call, so the handlers
    ''' always work on the series the chart holds at that moment.
    ''' </summary>
    Private cLineChart_VLine As C1.Win.C1Chart.ChartDataSeries
    Private cLineChart_I1 As C1.Win.C1Chart.ChartDataSeries

    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem

    Private ShowPatternsMenu As ToolStripMenuItem
    Private ShowMarkersMenu As ToolStripMenuItem

    Private rawDataButton As ToolStripMenuItem

    ''' <summary>
    ''' Created with the form. initMenu fills it and attaches it to the form.
    ''' </summary>
    Private menuBar As New MenuStrip

#End Region

#Region "Properties"
    ''' <summary>
    ''' The location is passed on to ReportTitle.Generate, the corrections dialog and
    ''' DisplayUpdater. It must be set before FormInitialize, which builds the report titles from
    ''' it.
    ''' </summary>
    WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            assemblyLocation = value
        End Set
    End Property

    Sub setpdoRef(ByRef pdo As Object)
        Me.Pdo = pdo
    End Sub

    ''' <summary>
    ''' Late-bound report object. AddReportInfo and AddGraphInfo read label definitions from it
    ''' during FormInitialize, and print hands it the prepared copies, so it must be set before
    ''' FormInitialize.
    ''' </summary>
    WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            Report = value
        End Set
    End Property
    WriteOnly Property setCursorName() As String
        Set(ByVal Value As String)
            CursorName = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Builds the File, Edit, View, Options and Windows menus. Several shared helpers receive the
    ''' form itself, so each public menu field they may reach is assigned before that helper is
    ''' called.
    ''' </summary>
    Private Sub initMenu()
        Dim fileMenu As ToolStripMenuItem = CType(menuBar.Items.Add("&" & MultiLang.Translate("File")), ToolStripMenuItem)
        Dim trendSaveDataMenu As New ToolStripMenuItem(MultiLang.Translate("Save Data As"), Nothing, AddressOf saveChartDataAsMenu_Click, CType(Keys.Control Or Keys.S, Keys))
        SaveTestDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Test Data"), Nothing, AddressOf SaveTestDataMenu_Click, CType(Keys.Control Or Keys.S, Keys))
        SaveChangedDataMenu = New ToolStripMenuItem(MultiLang.Translate("Save Changed Data"), Nothing, AddressOf SaveChangedDataMenu_Click, CType(Keys.Control Or Keys.S, Keys))
        Dim trendSaveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim trendPrintPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim trendPrintMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim closeMenuItem As New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click, CType(Keys.Control Or Keys.X, Keys))
        Dim closeAllMenuItem As New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing, AddressOf closeAllMenu_Click, CType(Keys.Control Or Keys.X, Keys))

        With fileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(trendSaveDataMenu)
            .Add(trendSaveBitmapMenu)
            .Add(New ToolStripSeparator)
            .Add(trendPrintPreviewMenu)
            .Add(trendPrintMenu)
            .Add(New ToolStripSeparator)

            .Add(closeMenuItem)
            .Add(closeAllMenuItem)
        End With

        ' Called only after SaveTestDataMenu and SaveChangedDataMenu exist and sit in the File
        ' menu, so anything it reaches through the form finds them set.
        FormControlSharedMethods.isSaveDataEnabled(Me, atd)

        Dim editMenu As ToolStripMenuItem = CType(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)

        Dim notesButton As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, CType(Keys.Control Or Keys.M, Keys))
        With editMenu.DropDownItems
            .Add(notesButton)
        End With

        ' ViewMenu is assigned before buildFormViewMenuButtons fills it. The count check below
        ' then hides both View and Windows when no view was added.
        ViewMenu = CType(menuBar.Items.Add(MultiLang.Translate("View")), ToolStripMenuItem)
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, atd, atd.com.controlDefTestName, atd.inrush.Spec.FormID(atd.com.m_TestTypeId))

        'test menu
        Dim optionsMenu As ToolStripMenuItem = CType(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)

        Dim CorrectDisplayedDataMenuItem As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing, AddressOf CorrectDisplayedDataMenu_click)

        With optionsMenu.DropDownItems
            .Add(CorrectDisplayedDataMenuItem)
            .Add(New ToolStripSeparator())
        End With

        ' BaselineMenu is assigned before CreateSetBaseLineMenu gets the form, so the helper can
        ' add its entries under it.
        BaselineMenu = CType(optionsMenu.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)
        Call CreateSetBaseLineMenu(Me, atd)

        Dim graphLineStyle As ToolStripMenuItem = CType(optionsMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style")), ToolStripMenuItem)
        ShowPatternsMenu = New ToolStripMenuItem(MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With graphLineStyle.DropDownItems
            .Add(ShowPatternsMenu)
            .Add(ShowMarkersMenu)
        End With

        ' add the "windows list"
        menuBar.Items.Add(WindowsMenu)
        ' add this form to the windows list
        AddWindowItemToAll(Me, atd, atd.inrush.Spec.FormID(atd.com.m_TestTypeId))

        ' Disable view and windows if there are no views or windows
        If ViewMenu.DropDownItems.Count = 0 Then
            ViewMenu.Visible = False
            WindowsMenu.Visible = False
        End If

        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar
        Me.MainMenuStrip = New MenuStrip()
    End Sub

    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The flag lives on the shared test data. Form_Closed reads it to decide whether child
        ' forms are released.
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
    ''' Exports every series of the primary chart group into a new spreadsheet and saves it as an
    ''' Excel file. The chosen folder is remembered through UI before the export runs. A False
    ''' result from SaveExcel only shows a message, while an exception is displayed and then thrown
    ''' again to the caller.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim FormSpreadSheet As New FarPoint.Win.Spread.FpSpread
            Dim COMDLG As New System.Windows.Forms.SaveFileDialog
            COMDLG.DefaultExt = "xml"
            COMDLG.CheckFileExists = False
            COMDLG.InitialDirectory = UI.GetFileSaveLocation
            COMDLG.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            COMDLG.Title = MultiLang.Translate("Save Data")
            ' The default name stamps the current time as 14 digits, from year down to second.
            COMDLG.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"

            If COMDLG.ShowDialog = DialogResult.OK Then
                UI.UpdateDefaultSaveLocation(COMDLG.FileName)
                ExportToExcel.SaveChartDataToExcel(atd, Me.Text, FormSpreadSheet, chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList, 0, 1, Nothing, -1, 0)
                If Not FormSpreadSheet.SaveExcel(COMDLG.FileName) Then
                    MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                End If
            End If
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Shows the chart header only while the image is saved and hides it again afterwards, also on
    ''' error. The header is the part of the window title after a single bar: for "A | B" the split
    ''' gives two parts and the header is "B". A title with no bar, or with two bars, is used whole.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim headerText As String

            headerText = Me.Text

            Dim splittedStr As String() = headerText.Split(New Char() {"|"c})
            If (splittedStr.Length = 2) Then
                headerText = splittedStr(1).Trim()
            End If

            chart.Header.Text = headerText
            chart.Header.Visible = True

            Call _chartingRef.saveChartToFileDialog(chart, headerText)
            chart.Header.Visible = False

        Catch ex As Exception
            chart.Header.Visible = False
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

#Region "InRush"

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        print(True)
    End Sub
    ''' <summary>
    ''' UpdateGraphInfo runs first so the report's Scale entry matches the zoom on screen. The chart
    ''' and the three grids are handed to the report as prepared copies from PrintingPreparation,
    ''' together with the chart dataset built in FormInitialize.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)
        UpdateGraphInfo()
        Dim pChart As C1.Win.C1Chart.C1Chart, pNameplate As FarPoint.Win.Spread.FpSpread, pSpectrum As FarPoint.Win.Spread.FpSpread, pDuration As FarPoint.Win.Spread.FpSpread

        pChart = PrintingPreparation.PrepareChart(chart)
        pNameplate = PrintingPreparation.PrepareGrid(gridNamePlate, False, False)
        pSpectrum = PrintingPreparation.PrepareGrid(gridSpectrum, True, False)
        pDuration = PrintingPreparation.PrepareGrid(gridDuration, False, False)

        Report.showInRushStartUpReport(pChart, pNameplate, pSpectrum, pDuration, atd.inrush.Spec.dsChartXML, IsPreview)
    End Sub

    ''' <summary>
    ''' Fills a message with the asset and test fields of the shared test data and passes it,
    ''' through the late-bound methodInterface call, to the Messaging component. Errors are
    ''' displayed but not thrown again. The local child hides the field of the same name.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim msg As New composeDiagnosticMsg
        Dim child As Object
        Try
            child = UI.getComponentRef("Messaging")

            msg.AssetOrgSite = atd.com.m_AssetOrgSite
            msg.MsgTypeId = CStr(1)
            msg.BelmemexAssetSectionId = CStr(atd.com.m_BelmemexAssetSectionId)
            msg.TestTypeID = CInt(atd.com.m_TestTypeId)
            msg.AssetName = atd.com.m_AssetName
            msg.AssetUUID = atd.com.m_AssetUUID
            child.methodInterface("composeDiagnosticMsg", msg)

        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' For one tech type id of the active selection, only a notice is shown. Otherwise the
    ''' corrections dialog gets this form, the test data, UI and assembly location, is initialised,
    ''' shown modally and disposed once it closes.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' holding area for correcting displayed data

        If _refs.UI.activeselection.testHistory.tech_type_id = 9 Then
            MessageBox.Show("Not Available", "Correct Displayed Data", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim childFormDialog As New FormCorrectionsDialog(_refs, Me)
            childFormDialog.SetActiveTestData = atd
            childFormDialog.SetParentForm = Me
            childFormDialog.setUiRef(_refs.UI)
            childFormDialog.SetAssemblyLocation = assemblyLocation
            childFormDialog.FormInitialize()

            childFormDialog.StartPosition = FormStartPosition.CenterParent
            childFormDialog.ShowDialog(Me)
            childFormDialog.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the inrush display through DisplayUpdater with the current test data and assembly
    ''' location. It then marks the data unsaved, which blocks saving it as previously saved data.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdateInRush(atd, assemblyLocation)
        ' block saving previously saved data
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Flips the menu tick. Both line-style handlers call this first, so the Checked value they
    ''' pass on is the new state.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        ' change menu select button to checked/unchecked
        With menuitem
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowPatternsMenu)
        With atd.inrush.Spec
            ' The new tick state goes to the charting component for the primary group, so patterns
            ' follow the menu. The Refresh below redraws the chart.
            _chartingRef.SetPatternUse(chart, .chGroup_Prm, 0, 3, ShowPatternsMenu.Checked)
        End With
        chart.Refresh()
    End Sub
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        With atd.inrush.Spec
            ' Same as the pattern handler, but for markers. The chart is refreshed after the call.
            _chartingRef.SetMarkerUse(chart, .chGroup_Prm, 0, 3, ShowMarkersMenu.Checked)
        End With
        chart.Refresh()
    End Sub

    Public Property ActiveTestData() As ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal value As ActiveTestData)
            atd = value
        End Set
    End Property

    ''' <summary>
    ''' Always True for this form.
    ''' </summary>
    ReadOnly Property ResizeGraphOnlyAllowed() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub windowItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The late-bound Text of the clicked window item names the form that is brought to the
        ' front.
        SendFormToFront(atd, sender.text)
    End Sub

    Public Sub formControlMenuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        FormControlGuiGeneration.formControlMenuButton_Click(sender, e, atd)
    End Sub
    ''' <summary>
    ''' Child forms are released only when Close All set the flag. A plain Close leaves them open.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If atd.com.CloseAll = True Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    '-----------------------------------------------
    ' Function: showForm()
    ' Purpose: shows the this form
    '
    Public Sub showForm()
        MyBase.Show()
    End Sub

    '------------------------------------------------
    ' Function: InRushFormInitialize()
    ' Purpose: initializes the form
    '
    Public Function FormInitialize() As Boolean
        ' Steps run in a fixed order: the grid setup, the charting reference and the calculations
        ' come first, then the chart build, because later steps read the series it creates. If the
        ' chart build returns False the method returns False at once and isFormInitialize stays
        ' False. Any exception is displayed and thrown again.
        Dim cnt As Integer


        Try
            Call Spreads.defaultGridSetup(gridSpectrum, FarPoint.Win.Spread.OperationMode.ReadOnly)
            _chartingRef = _refs.GetComponentRef("Charting")
            inrushCalcs = New calculations.InRush(_refs, atd)

            ' default the selected channel-> dialog boxes of menus using this initialize to input channel
            ' other dialog boxes may differentiate between prm, main, seg, and selected
            atd.inrush.SelectedChannel = atd.inrush.Channel

            ' Initialize the chart group properties -- UseMarkers and UsePatterns
            If Not _inrushGraphs.InRush(chart, ChartLegend, atd) Then Return False

            ' Series 0 is the I1 current trace and series 1 is the vertical cursor line.
            cLineChart_I1 = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList(0)
            cLineChart_VLine = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList(1)

            ' Index 0 is "Full", and indexes 1 to 4 show 2^1 to 2^4, that is "x 2", "x 4", "x 8"
            ' and "x 16". The handler is still gated, so choosing index 0 here does not zoom the
            ' chart.
            cboScale.Items.Add(MultiLang.Translate("Full"))
            For cnt = 1 To 4
                cboScale.Items.Add(MultiLang.TranslateFormat("x {0}", Math.Pow(2, cnt)))
            Next cnt
            cboScale.SelectedIndex = 0

            ' The slider is set for the full scale (index 0) before the zoom handler is enabled.
            _chartingRef.SetSlider(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)), ScrollHChart, cboScale.SelectedIndex)


            For cnt = 3 To 21
                cboTolerance.Items.Add(cnt)
            Next
            cboTolerance.SelectedIndex = 3

            'initialize spreadsheet that displays amplitude and time cursors
            Call InitializeGridSpectrum()

            ' The probe label must be filled before AddChartInfo, which copies its text into the
            ' report dataset.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.inrush.ProbeSetting), Nothing)

            ' When this changes the state, chkVerticle_CheckStateChanged runs: it shows the cursor
            ' series and enables the cursor and start/end buttons.
            chkVerticle.Checked = True

            'if none are found, this estimate the start up using the Y data points
            If atd.inrush.StartTime < 0 Or atd.com.m_Mode = 2 Then EstimateStartUp()


            ' If no start time was stored, for example -1, the estimate runs first. The grid is
            ' filled only when the start time is no longer -1 afterwards, so an estimate that
            ' finds nothing leaves the duration grid empty.
            If atd.inrush.StartTime <> -1 Then
                InitGridDuration()
            End If

            ' The cursor may have been moved by InitGridDuration, so the index is taken again from
            ' its current X value.
            selectedPoint = ChartDataPoints.FindPoint(DirectCast(atd.inrush.m_xPointData, Double(,)), cLineChart_VLine.X(0), atd.com.m_Mode)

            ' A new dataset replaces any earlier one. CreateChartDataSet must run before the three
            ' Add calls, because they look up the ReportInfo and GraphInfo tables in it by name.
            atd.inrush.Spec.dsChartXML = New DataSet("InRushStartUp")
            Call _chartingRef.CreateChartDataSet(atd.inrush.Spec.dsChartXML)
            Call AddReportInfo()
            Call AddChartInfo()
            Call AddGraphInfo()

            ' Set only after every step above has succeeded, which enables the scale and scroll
            ' handlers.
            isFormInitialize = True

            MultiLang.TranslateSpreadSheet(gridDuration)
            MultiLang.TranslateSpreadSheet(gridSpectrum)
            ChartLegend.Header.Text = MultiLang.Translate("Legend")
            FormId = atd.inrush.Spec.FormID(atd.com.m_TestTypeId)
            ' The form starts in graph-only view. The call does nothing if that view is already
            ' ticked.
            MenuShowGraphOnly()
            Return True
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Needs FormInitialize to have run, because it uses the calculations object and the chart
    ''' dataset. The spectrum is recalculated first; only if that and the chart rebuild both succeed
    ''' are the series references, grids, start-up estimate and probe label refreshed. The chart
    ''' info already in the dataset is then edited rather than added again. Errors are displayed but
    ''' not thrown.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            If inrushCalcs.CalcSpectrum(False, 1, False, Nothing, False) Then
                If _inrushGraphs.InRush(chart, ChartLegend, atd) Then
                    cLineChart_I1 = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList(0)

                    cLineChart_VLine = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList(1)

                    ' The form is already initialised, so this reset to "Full" runs the scale
                    ' handler and zooms out.
                    cboScale.SelectedIndex = 0
                    InitializeGridSpectrum()
                    If atd.inrush.StartTime < 0 Or atd.com.m_Mode = 2 Then EstimateStartUp()
                    If atd.inrush.StartTime <> -1 Then
                        InitGridDuration()
                    End If

                    lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.inrush.ProbeSetting), Nothing)

                    _chartingRef.EditChartInfo(atd.inrush.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
                End If
            End If
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

    '-------------------------------------------------------
    ' Function: InitializeGridSpectrum()
    ' Purpose:
    '   initalizes the spectrum grid
    Private Sub InitializeGridSpectrum()
        ' Column 1 holds the peak values and column 2 the cursor values. With "#.00" the leading
        ' zero is dropped, so a peak of 0.5 shows as ".50".
        Dim Grid As SheetView = gridSpectrum.ActiveSheet

        Grid.Cells(1, 1).Text = Format(atd.inrush.m_PeakTime, "#.00")
        Grid.Cells(2, 1).Text = Format(atd.inrush.m_PeakAmp, "#.00")

        Call UpdateGridSpectrumCursor()
    End Sub

    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        Dim GrpIndex As Byte
        Dim PeakTime As Single
        Dim SelectedPointTime As Single

        If isFormInitialize Then
            ' Zooms the X axis to the chosen scale, stores the scale index in the spec, then
            ' centres the axis on the cursor.
            _chartingRef.ChartZoom(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)), cboScale.SelectedIndex, ScrollHChart)
            ' save the scale index
            atd.inrush.Spec.ScaleIndex = CShort(sender.SelectedIndex)

            GrpIndex = atd.inrush.Spec.chGroup_Prm
            ' Despite its name, PeakTime holds the index that FindPoint returns. The X value at
            ' that index on series 0 becomes the centre of the axis.
            PeakTime = ChartDataPoints.FindPoint(DirectCast(atd.inrush.m_xPointData, Double(,)), cLineChart_VLine.X(0), atd.com.m_Mode)
            SelectedPointTime = CSng(chart.ChartGroups(GrpIndex).ChartData.SeriesList(0).X(CInt(PeakTime)))

            _chartingRef.CenterAxisOnPoint(chart, SelectedPointTime, GrpIndex, 0)

        End If
    End Sub

    Private Sub ScrollHChart_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScrollHChart.ValueChanged
        If isFormInitialize Then
            ' Moves the visible X range of the primary group to the slider's new position.
            _chartingRef.SliderScroll(chart.ChartArea.AxisX, chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)), ScrollHChart)
        End If
    End Sub

    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        ' Both buttons move the cursor the same way as the arrow keys in FormInRush_KeyDown.
        MoveRMSCursor(Global.Emax.belmemex.emax.inrush.MoveDirection.Left)
    End Sub
    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        MoveRMSCursor(Global.Emax.belmemex.emax.inrush.MoveDirection.Right)
    End Sub
    ''' <summary>
    ''' Must follow every cursor move. The X cell shows the cursor's own X value, while the
    ''' amplitude cell shows the I1 value at the data point FindPoint matched, so the two can differ
    ''' when the cursor sits between samples.
    ''' </summary>
    Private Sub UpdateGridSpectrumCursor()
        Dim Grid As SheetView = gridSpectrum.ActiveSheet

        selectedPoint = ChartDataPoints.FindPoint(DirectCast(atd.inrush.m_xPointData, Double(,)), cLineChart_VLine.X(0), atd.com.m_Mode)

        Grid.Cells(1, 2).Text = Format(cLineChart_VLine.X(0), "#.00")
        Grid.Cells(2, 2).Text = Format(cLineChart_I1.Y(CInt(selectedPoint)), "#.00")
    End Sub

    Private Sub cmdFindPeak_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindPeak.Click
        Dim cursorValue As Double
        Dim collection As C1.Win.C1Chart.ChartDataSeriesCollection
        ' Series 0 of the primary group is searched around the cursor's X value. The cursor then
        ' moves to the X value returned, and the grid is refreshed.
        collection = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList

        ' cboTolerance holds 3 to 21 at indexes 0 to 18, so the width passed is the shown value.
        ' The default index 3 shows and passes 6.
        cursorValue = _chartingRef.GetPeakAtX(collection(0), cLineChart_VLine.X(0), cboTolerance.SelectedIndex + 3)

        _chartingRef.MoveVerticle(cLineChart_VLine, cursorValue)

        UpdateGridSpectrumCursor()
    End Sub

#Region "Table/Labels"
    Private Sub cmdAddTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddTables.Click
        Call AddTableLabel(True, False)
    End Sub

    Private Sub cmdAddLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddLabels.Click
        Call AddTableLabel(False, True)
    End Sub

    Private Sub cmdAddBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddBoth.Click
        Call AddTableLabel(True, True)
    End Sub

    Private Sub cmdClearLabels_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearLabels.Click
        ' Clears chart labels only.
        Call ClearTableLabel(False, True)
    End Sub

    Private Sub cmdClearTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearTables.Click
        ' Clears the added tables only; the label flag keeps its default of False.
        Call ClearTableLabel(True)
    End Sub

    Private Sub cmdClearBoth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearBoth.Click
        Call ClearTableLabel(True, True)
    End Sub

    ''' <summary>
    ''' Columns 0 to 2 are the fixed columns, and every column from 3 on is an added cursor table.
    ''' With 5 columns, 2 are removed starting at index 3; with exactly 3 columns, none are removed.
    ''' Labels are removed from the last one down, so removing an item never shifts the index of an
    ''' item still to be visited.
    ''' </summary>
    Private Sub ClearTableLabel(Optional ByVal ClearTable As Boolean = False, Optional ByVal ClearLabel As Boolean = False)
        If ClearTable Then
            With gridSpectrum.ActiveSheet.Columns
                .Remove(3, CShort(.Count) - 3)
            End With
        End If

        If ClearLabel Then
            ' remove the labels
            With chart.ChartLabels.LabelsCollection
                Dim i As Integer
                For i = CShort(.Count) - 1 To 0 Step -1
                    .RemoveAt(i)
                Next i
            End With
        End If
    End Sub
#End Region

#Region "addDataSourceToGraphXML"
    Private Sub AddReportInfo()
        Try
            ' Adds seven Name/Display_Name/Value rows. Each display name comes from the first row
            ' of the DataAnalysis_Header table in the report label definitions. On error the rows
            ' already added stay in the table and the error is only displayed.
            Dim dtExpHeader As DataTable = atd.inrush.Spec.dsChartXML.Tables("ReportInfo")
            Dim drExpHeader As DataRow
            Dim dsLabelDefs As DataSet

            dsLabelDefs = Report.getReportLabelDef()

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("Name") = "Title"
            drExpHeader.Item("Display_Name") = dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            Dim testname As String = ReportTitle.Generate(assemblyLocation, CInt(atd.inrush.Spec.FormID(atd.com.m_TestTypeId)), "ShortTitle")
            ' The Title value has the form "short title (asset name - test date)".
            drExpHeader.Item("Value") = testname & " (" & atd.com.m_AssetName & " - " & atd.com.m_GMTDisplayTestDateTime & ")"

            dtExpHeader.Rows.Add(drExpHeader)

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("Name") = "TestName"
            drExpHeader.Item("Display_Name") = dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            drExpHeader.Item("Value") = ReportTitle.Generate(assemblyLocation, CInt(atd.inrush.Spec.FormID(atd.com.m_TestTypeId)), "FullTitle")
            dtExpHeader.Rows.Add(drExpHeader)

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("Name") = "Reporter"
            drExpHeader.Item("Display_Name") = dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            drExpHeader.Item("Value") = atd.com.m_AgentName
            dtExpHeader.Rows.Add(drExpHeader)

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("Name") = "CreatedDate"
            drExpHeader.Item("Display_Name") = dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            ' The created date is the date of this call, not the test date.
            drExpHeader.Item("Value") = Format(Now, "MM/dd/yyyy")
            dtExpHeader.Rows.Add(drExpHeader)

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("Name") = "TestDate"
            drExpHeader.Item("Display_Name") = dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            drExpHeader.Item("Value") = atd.com.m_GMTDisplayTestDateTime
            dtExpHeader.Rows.Add(drExpHeader)

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("Name") = "AssetName"
            drExpHeader.Item("Display_Name") = dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            drExpHeader.Item("Value") = atd.com.m_AssetName
            dtExpHeader.Rows.Add(drExpHeader)

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("Name") = "AssetLocation"
            drExpHeader.Item("Display_Name") = dsLabelDefs.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            drExpHeader.Item("Value") = atd.com.m_AssetLocation
            dtExpHeader.Rows.Add(drExpHeader)

        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try

    End Sub

    Private Sub AddChartInfo()
        Try
            ' Copies the probe label and its value into the chart dataset. The value label was
            ' filled just before this call in FormInitialize.
            _chartingRef.AddChartInfo(atd.inrush.Spec.dsChartXML, lblProbeSetting.Text, lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try

    End Sub
    Private Sub AddGraphInfo()
        Try
            ' Adds the single GraphInfo row, which UpdateGraphInfo later edits as row 0. The Scale
            ' field starts empty, which stands for the full view.
            Dim dtExpHeader As DataTable = atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
            Dim drExpHeader As DataRow
            Dim dsLabelDefs As DataSet

            dsLabelDefs = Report.getReportLabelDef()

            drExpHeader = dtExpHeader.NewRow()
            drExpHeader.Item("ShowGraph") = "True"
            drExpHeader.Item("Name") = "InRush/Startup"
            drExpHeader.Item("Type") = "XYPlot"
            drExpHeader.Item("Displayed_Data") = ""
            drExpHeader.Item("Scale_Display_Name") = dsLabelDefs.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            drExpHeader.Item("Scale") = ""
            dtExpHeader.Rows.Add(drExpHeader)

        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try

    End Sub
    Private Sub UpdateGraphInfo()
        Dim dt As DataTable
        Try
            dt = atd.inrush.Spec.dsChartXML.Tables("GraphInfo")
            ' Index 0 ("Full") leaves Scale empty. Any other scale stores its shown text, so index
            ' 2 stores "x 4".
            If cboScale.SelectedIndex = 0 Then
                dt.Rows(0).Item("Scale") = ""
            Else
                dt.Rows(0).Item("Scale") = cboScale.SelectedItem
            End If

        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
        End Try
    End Sub

#End Region


#Region "Grid Cursor"

    ''' <summary>
    ''' Starts with Show All ticked and Show Graph Only unticked, and makes the two items the form's
    ''' context menu.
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
            Call Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub
    Public Overrides Sub MenuShowAll()
        ' The early return keeps a second click from growing the form by the panel height again.
        ' For example, a 500-pixel form with a 150-pixel panel becomes 650 only once.
        If ctxtMenuShowAll.Checked Then Return

        PanelBottom.Visible = True
        ctxtMenuShowGraphOnly.Checked = False
        ctxtMenuShowAll.Checked = True
        'allows the form to expand as PanelBottom grows, otherwise form stays at bottom
        Me.Width = Me.Width
        Me.Height = Me.Height + PanelBottom.Height
    End Sub

    Public Overrides Sub MenuShowGraphOnly()
        ' The early return keeps the form from shrinking twice. The height removed is the panel
        ' height, matching what MenuShowAll adds back.
        If ctxtMenuShowGraphOnly.Checked Then Return

        PanelBottom.Visible = False
        ctxtMenuShowGraphOnly.Checked = True
        ctxtMenuShowAll.Checked = False
        'allows the form to contract as PanelBottom shrinks
        Me.Width = Me.Width
        Me.Height = Me.Height - PanelBottom.Height
    End Sub

    Private Sub ctxtMenuShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowAll.Click
        MenuShowAll()
    End Sub
    Private Sub ctxtMenuShowGraphOnly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ctxtMenuShowGraphOnly.Click
        MenuShowGraphOnly()
    End Sub
#End Region

    Private Sub chart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chart.Click
        ' making it so the mouse will select the GUI
        Me.BringToFront()
    End Sub

#Region "Cursor Bar"

    ''' <summary>
    ''' Shows or hides the cursor series and enables or disables, in step with it, every button that
    ''' works from the cursor position.
    ''' </summary>
    Private Sub chkVerticle_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVerticle.CheckStateChanged
        Dim Vis As Boolean
        Dim Dis As C1.Win.C1Chart.SeriesDisplayEnum
        Vis = CBool(sender.Checked)
        Dis = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
        If Vis Then Dis = C1.Win.C1Chart.SeriesDisplayEnum.Show

        cLineChart_VLine.Display = Dis

        cmdAddBoth.Enabled = Vis
        cmdAddLabels.Enabled = Vis
        cmdAddTables.Enabled = Vis
        cmdLeft.Enabled = Vis
        cmdRight.Enabled = Vis
        cmdFindPeak.Enabled = Vis
        cmdStart.Enabled = Vis
        cmdEnd.Enabled = Vis
    End Sub
#End Region

#Region "Start Up Time Estimation"

    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        SetStartUpDuration(True)
    End Sub

    Private Sub cmdEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEnd.Click
        SetStartUpDuration(False)
    End Sub

    ''' <summary>
    ''' The Start button stores the cursor X value as StartTime and the I1 value at the matched
    ''' point as StartAmp. The End button only writes the end cell. Whichever cell moves, the other
    ''' is pulled level with it when the order would break: an end click at 2.10 with a start shown
    ''' as 3.00 sets both cells to "2.10", giving a duration of 0. The new duration is stored at
    ''' once and the data marked unsaved.
    ''' </summary>
    Private Sub SetStartUpDuration(ByVal isStart As Boolean)
        Try
            selectedPoint = ChartDataPoints.FindPoint(DirectCast(atd.inrush.m_xPointData, Double(,)), cLineChart_VLine.X(0), atd.com.m_Mode)


            With gridDuration.ActiveSheet()
                If isStart Then
                    atd.inrush.StartTime = cLineChart_VLine.X(0)
                    .Cells(0, 1).Text = Format(atd.inrush.StartTime, "#.00")

                    atd.inrush.StartAmp = CSng(cLineChart_I1.Y(selectedPoint))
                    .Cells(1, 1).Text = Format(atd.inrush.StartAmp, "#.00")
                    ' make sure the end time is greater than the start time
                    If .Cells(2, 1).Text = "" Then
                        .Cells(2, 1).Text = .Cells(0, 1).Text
                    Else
                        Dim endTime As Double = MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text)
                        Dim startTime As Double = MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text)
                        If (endTime < startTime) Then
                            .Cells(2, 1).Text = .Cells(0, 1).Text
                        End If
                    End If
                Else
                    .Cells(2, 1).Text = CStr(Format(cLineChart_VLine.X(0), "#.00"))
                    ' make sure the start time is less than the end time
                    If (MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text) < MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text)) Then
                        .Cells(0, 1).Text = .Cells(2, 1).Text
                    End If
                End If
                ' Duration is worked out from the two-decimal texts in the grid, not from the raw
                ' cursor values. For example, a start of 1.234 shows as "1.23" and an end of 2.5
                ' shows as "2.50", so the duration is 1.27. The texts are parsed in the same
                ' culture they were formatted in.
                atd.inrush.Duration = CSng(MultiLang.ParseNumberToInvariantCulture(.Cells(2, 1).Text) - MultiLang.ParseNumberToInvariantCulture(.Cells(0, 1).Text))
                ' With "0.##" a duration of 1.5 shows as "1.5", with no trailing zero.
                .Cells(3, 1).Text = Format(atd.inrush.Duration, "0.##")

                Dim duration As New SaveInRushData(atd)
                duration.Update_InRush_StartUp_Duration()
                FormControlSharedMethods.setDataSaved(atd, False)
            End With

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred: ") + ex.Message, MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#Region "Inrush Estimation"


    '-------------------------------------------------------------
    ' Function: EstimateStartUp()
    ' Purpose:
    '   estimates the start up using the Y array of points where the I1 value is
    '   less than PARAM_EstimateStartupPercentage
    Private Sub EstimateStartUp()
        ' The calculation works on the I1 series and reports whether it changed the test data.
        ' Only then is the duration stored and the data marked unsaved, so a run that changes
        ' nothing leaves the saved state alone.
        Dim dataChanged As Boolean
        dataChanged = inrushCalcs.calcEstimateStartUp(cLineChart_I1)
        If dataChanged Then
            Dim duration As New SaveInRushData(atd)
            duration.Update_InRush_StartUp_Duration()
            FormControlSharedMethods.setDataSaved(atd, False)
        End If
    End Sub
#End Region

#Region "Start Up Time Grid"
    '----------------------------------------------------------------
    ' Sub: InitGridDuration()
    ' Purpose:
    '   fills the grid with the start time, start amplitude, end time and duration
    Private Sub InitGridDuration()

        ' The end time is derived from start plus duration, so a start of 1.2 with a duration of
        ' 0.8 shows an end of "2.00". The cursor is then moved to the start, and the spectrum
        ' cursor cells follow it.
        Try
            With gridDuration.ActiveSheet

                ' Fill in the thresholds on the chart
                .Cells(0, 1).Text = Format(atd.inrush.StartTime, "#.00")
                .Cells(1, 1).Text = Format(atd.inrush.StartAmp, "#.00")

                .Cells(2, 1).Text = Format(atd.inrush.StartTime + atd.inrush.Duration, "#.00")
                .Cells(3, 1).Text = Format(atd.inrush.Duration, "0.##")

                ' move the verticle cursor as well
                _chartingRef.MoveVerticle(cLineChart_VLine, atd.inrush.StartTime)
                UpdateGridSpectrumCursor()
            End With
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
#End Region
#End Region


#Region "Cursor functionality"

    ' prefixes
    ' c = cursor
    ' p = point

    '*******************************************
    ' helper functions
    '*******************************************
    Private Sub showGraphMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles showGraphMenu.Popup
        ' making it so the mouse will select the GUI
        Me.BringToFront()
    End Sub

    Private Sub gridSpectrum_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridSpectrum.MouseEnter
        ' Gives the grid focus on hover, so it takes keyboard input without a click.
        gridSpectrum.Select()
    End Sub

    ''' <summary>
    ''' Only a left double-click on an added cursor table (column 3 or later) opens the rename
    ''' dialog. Row 0 of that column holds the cursor name, which is passed to the dialog and
    ''' written back only when the dialog returns OK. Errors are displayed and thrown again.
    ''' </summary>
    Private Sub gridSpectrum_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles gridSpectrum.CellDoubleClick
        Dim Grid As SheetView
        Dim ThisColumn As Short

        Try
            With e
                If .Button = MouseButtons.Left And .Column > 2 Then
                    ThisColumn = CShort(.Column)
                    Grid = gridSpectrum.ActiveSheet
                    CursorName = Grid.Cells(0, ThisColumn).Text
                    Dim cursorNewName As New formCursorInterface()
                    cursorNewName.FormInitialize(Me, CursorName)
                    cursorNewName.ShowDialog()
                    If cursorNewName.DialogResult = DialogResult.OK Then
                        Grid.Cells(0, ThisColumn).Text = CursorName
                    End If
                    cursorNewName = Nothing

                End If
            End With
        Catch ex As Exception
            Call Debug.DisplayError(ex, "")
            Throw ex
        End Try
    End Sub
    '*******************************************
    ' key press handler to move cursor
    '*******************************************
    Private Sub FormInRush_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The two keys come from MoveCursorLeftKey and MoveCursortRightKey rather than fixed arrow
        ' keys. Marking the event handled keeps the default handling of those keys from running as
        ' well.
        Dim Left As Keys = MoveCursorLeftKey
        Dim Right As Keys = MoveCursortRightKey

        If e.KeyCode = Right Or e.KeyCode = Left Then
            e.Handled = True

            If e.KeyCode = Right Then
                MoveRMSCursor(Global.Emax.belmemex.emax.inrush.MoveDirection.Right)
            ElseIf e.KeyCode = Left Then
                MoveRMSCursor(Global.Emax.belmemex.emax.inrush.MoveDirection.Left)
            End If
        End If
    End Sub

#End Region

#Region "Current - Voltage Buttons"
    Private Sub btnCurrent1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The current buttons pass channels 1 to 3 and the voltage buttons pass channels 4 to 6.
        ToggleChannelDisplay(1)
    End Sub

    Private Sub btnVoltage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(4)
    End Sub

    Private Sub btnCurrent2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(2)
    End Sub

    Private Sub btnVoltage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(5)
    End Sub

    Private Sub btnCurrent3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(3)
    End Sub

    Private Sub btnVoltage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ToggleChannelDisplay(6)
    End Sub


    ''' <summary>
    ''' Series 0 of the secondary group is hidden on every call. The series toggled in the primary
    ''' group is channel minus one, so channel 4 toggles series 3. Any exception, such as a channel
    ''' with no matching series, is ignored, and changes already made stay in place.
    ''' </summary>
    Private Sub ToggleChannelDisplay(ByVal channelNumber As Integer)
        Try
            Dim countPrimary As Integer = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList.Count
            Dim countSecondary As Integer = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Sec)).ChartData.SeriesList.Count

            chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Sec)).ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hidden

            ' Primary Chart Group 
            ' Voltage and current
            Dim cSeries As C1.Win.C1Chart.ChartDataSeries
            cSeries = chart.ChartGroups(CInt(atd.inrush.Spec.chGroup_Prm)).ChartData.SeriesList(channelNumber - 1)
            If cSeries.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show Then
                cSeries.Display = C1.Win.C1Chart.SeriesDisplayEnum.Hidden
            Else
                cSeries.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End If
        Catch ex As Exception
            ' do nothing
        End Try
    End Sub

#End Region

#Region "Save Form Data"

    ' save form data only
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        ' The data is saved through the shared SaveTest path using an inrush data saver built on
        ' the current test data. True is returned whatever that call does, as long as it does not
        ' throw.
        Call SaveTest(New SaveInRushData(atd))
        Return True
    End Function

#End Region


    Public Sub CloseFormStackable() Implements Simplified.IFormStackable.CloseFormStackable
        ' Closes this form when the form stack asks it to.
        Close()
    End Sub

    Public Shadows Sub Show() Implements IFormStackable.Show
        ' Shadows the base Show so the IFormStackable call goes straight to the ordinary form
        ' Show.
        MyBase.Show()
    End Sub

#End Region

End Class
