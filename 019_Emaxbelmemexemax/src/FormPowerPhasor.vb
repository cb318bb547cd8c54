' Shows a three-phase power phasor chart for the active test, together with a read-only grid of
' current and voltage values, a nameplate panel and rotation indicators, and offers saving, Excel
' export, image export, printing and view switching. FormInitialize must run once after
' construction. It builds the menus, draws the chart, caches its series, labels and legend entries
' in the cLine_, cLabel_ and cLineLegend_ fields, sets the check boxes and fills the grid.
' DisplayChanged later redraws the chart and caches the same objects again. Each check box drives
' ChgSeriesStatus, which shows or hides one quantity's primary and marker series, label and legend
' entry, and then lets cmdButtonDisplay enable the group On/Off buttons. The values and the report
' data set dsChartXML are held on atd.power.Phasor and feed both the grid and the rows that print
' builds.
Imports belmemex.util

Public Class FormPowerPhasor
    Inherits ClsFormControlUtil
    Implements ISaveTestData

    Public isFormInitialize As Boolean
    ''' <summary>
    ''' Also passed to the base constructor; supplies the power graph helper, the charting and
    ''' report components and the active asset used by the condition codes.
    ''' </summary>
    Dim _refs As ReferenceObjects
    ''' <summary>
    ''' Holds the "Charting" component as an untyped Object, so every call on it
    ''' (CreateChartDataSet, SetMarkerUseForPower, AddChartInfo, EditChartInfo,
    ''' saveChartToFileDialog) is late bound and a wrong name or argument only fails at run time.
    ''' </summary>
    Dim _chartingRef
    ''' <summary>
    ''' Only written by setTestSelectionRef; no method here reads it.
    ''' </summary>
    Dim TestSelection

    Private _powerGraphs As PowerGraphs
    ''' <summary>
    ''' Set by saveDataToExcel when building the export sheet throws; saveChartDataAsMenu_Click
    ''' checks it right after that call to skip writing the file.
    ''' </summary>
    Private _exportFailed As Boolean
    Friend assemblyLocation As String
    ''' <summary>
    ''' Assigned in InitializeNameplate from the nameplate panel and stays Nothing until then, so
    ''' translating and printing it depend on FormInitialize having run.
    ''' </summary>
    Friend gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Each array has three slots. Slot 0 is the quantity's primary series at position n in the
    ''' chart group's SeriesList, and slots 1 and 2 are its marker series at n+9 and n+18. The value
    ''' of n runs I1=0, I2=1, I3=2, V1=3, V2=4, V3=5, V12=6, V23=7, V13=8, so for example cLine_V1
    ''' holds series 3, 12 and 21.
    ''' </summary>
    Dim cLine_I1(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_I2(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_I3(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V1(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V2(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V3(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V12(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V23(2) As C1.Win.C1Chart.ChartDataSeries
    Dim cLine_V13(2) As C1.Win.C1Chart.ChartDataSeries

    ''' <summary>
    ''' Labels 0 to 8 of the main chart in the same I1 to V13 order as the series; ChgSeriesStatus
    ''' hides each label together with its series.
    ''' </summary>
    Dim cLabel_I1 As C1.Win.C1Chart.Label
    Dim cLabel_I2 As C1.Win.C1Chart.Label
    Dim cLabel_I3 As C1.Win.C1Chart.Label
    Dim cLabel_V1 As C1.Win.C1Chart.Label
    Dim cLabel_V2 As C1.Win.C1Chart.Label
    Dim cLabel_V3 As C1.Win.C1Chart.Label
    Dim cLabel_V12 As C1.Win.C1Chart.Label
    Dim cLabel_V23 As C1.Win.C1Chart.Label
    Dim cLabel_V13 As C1.Win.C1Chart.Label

    ''' <summary>
    ''' Series 0 to 8 of ChartLegend in the same order; only their LegendEntry flag is switched.
    ''' </summary>
    Dim cLineLegend_I1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_I2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_I3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V1 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V2 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V3 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V12 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V23 As C1.Win.C1Chart.ChartDataSeries
    Dim cLineLegend_V13 As C1.Win.C1Chart.ChartDataSeries

    Dim ShowPatternsMenu As ToolStripMenuItem
    ''' <summary>
    ''' Created by initMenu. ChgSeriesStatus reads its Checked state, so initMenu must run before
    ''' any series check box changes.
    ''' </summary>
    Dim ShowMarkersMenu As ToolStripMenuItem

    ''' <summary>
    ''' refs is kept in _refs and also handed to the base class. gridPhasor can only be translated
    ''' after InitializeComponent has created it. The form is not usable until FormInitialize is
    ''' called.
    ''' </summary>
    Public Sub New(ByRef refs As ReferenceObjects)
        MyBase.New(refs)
        _refs = refs
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Call Global.belmemex.util.MultiLang.TranslateSpreadSheet(Me.gridPhasor)

        _powerGraphs = New PowerGraphs(_refs)
        _chartingRef = _refs.GetComponentRef("Charting")
    End Sub

    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents BaselineMenu As System.Windows.Forms.ToolStripMenuItem
    Public SaveTestDataMenu As ToolStripMenuItem
    Public SaveChangedDataMenu As ToolStripMenuItem
    Dim menuBar As New System.Windows.Forms.MenuStrip()
    ''' <summary>
    ''' Holds Show Graph Only and Show All and is created in AddContextMenus. The items are declared
    ''' WithEvents so that their Click handlers are wired through Handles clauses.
    ''' </summary>
    Public WithEvents showGraphMenu As System.Windows.Forms.ContextMenu
    Public WithEvents ctxtMenuShowGraphOnly As New System.Windows.Forms.MenuItem
    Public WithEvents ctxtMenuShowAll As New System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Builds the File, Edit, View and Options menus and the window list on menuBar. Several shared
    ''' helpers receive Me and atd, so atd must already be set when FormInitialize calls this.
    ''' </summary>
    Private Sub initMenu()

        'Add file menu and submenu items
        Dim fileMenu As ToolStripMenuItem =
            DirectCast(menuBar.Items.Add("&" & MultiLang.Translate("File")), ToolStripMenuItem)

        ' The shortcuts are Ctrl+Shift+S to export, Ctrl+S to save the test, Ctrl+Alt+S to save
        ' changed data, and Ctrl+X and Ctrl+Shift+X to close this form or all forms.
        Dim saveDataAsItem As ToolStripMenuItem = New ToolStripMenuItem(
            MultiLang.Translate("Save Data As"), Nothing,
                        New System.EventHandler(AddressOf Me.saveChartDataAsMenu_Click), Keys.Control Or Keys.Shift Or Keys.S)
        SaveTestDataMenu = New ToolStripMenuItem(
            MultiLang.Translate("Save Test Data"), Nothing,
                        New System.EventHandler(AddressOf Me.SaveTestDataMenu_Click), Keys.Control Or Keys.S)
        SaveChangedDataMenu = New ToolStripMenuItem(
            MultiLang.Translate("Save Changed Data"), Nothing,
                        New System.EventHandler(AddressOf Me.SaveChangedDataMenu_Click), Keys.Control Or Keys.Alt Or Keys.S)

        Dim saveBitmapItem As ToolStripMenuItem =
            New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing,
                                 New System.EventHandler(AddressOf Me.saveBitmapMenu_Click))

        Dim printPreviewItem As ToolStripMenuItem = New ToolStripMenuItem(
            MultiLang.Translate("Print Preview"), Nothing,
                            New System.EventHandler(AddressOf Me.printPreviewMenu_Click))
        Dim printItem As ToolStripMenuItem =
            New ToolStripMenuItem(
                MultiLang.Translate("Print..."), Nothing,
                New System.EventHandler(AddressOf Me.printMenu_Click))

        Dim closeItem As ToolStripMenuItem =
            New ToolStripMenuItem(MultiLang.Translate("Close"), Nothing,
                                 New System.EventHandler(AddressOf Me.closeMenu_Click), Keys.Control Or Keys.X)
        Dim closeAllItem As ToolStripMenuItem =
            New ToolStripMenuItem(MultiLang.Translate("Close All"), Nothing,
                                 New System.EventHandler(AddressOf Me.closeAllMenu_Click), Keys.Control Or Keys.Shift Or Keys.X)

        ' Items appear in the File menu in this order, with separators grouping the save, print
        ' and close actions.
        With fileMenu.DropDownItems
            .Add(SaveTestDataMenu)
            .Add(SaveChangedDataMenu)
            .Add(saveDataAsItem)
            .Add(saveBitmapItem)
            .Add(New ToolStripSeparator())
            .Add(printPreviewItem)
            .Add(printItem)
            .Add(New ToolStripSeparator())
            .Add(closeItem)
            .Add(closeAllItem)
        End With

        'Set access level for save data menu button
        FormControlSharedMethods.isSaveDataEnabled(Me, Me.atd)

        'Add edit menu and submenu items
        Dim editMenu As ToolStripMenuItem =
            DirectCast(menuBar.Items.Add(MultiLang.Translate("Edit")), ToolStripMenuItem)
        Dim messageItem As ToolStripMenuItem = New ToolStripMenuItem(
            MultiLang.Translate("Compose Message"), Nothing,
                        New System.EventHandler(AddressOf Me.NotesMenu_Click), Keys.Control Or Keys.M)
        With editMenu.DropDownItems
            .Add(messageItem)
        End With

        'Add View Menu and menu items
        ViewMenu =
            DirectCast(menuBar.Items.Add(MultiLang.Translate("View")), ToolStripMenuItem)

        'Must pass in the test name as it is stored in belmemex_module_table.text for the code to work correctly.
        FormControlGuiGeneration.buildFormViewMenuButtons(Me, Me.atd, Me.atd.com.controlDefTestName, Me.atd.power.Phasor.FormID(atd.com.m_TestTypeId))

        'Option Menu
        Dim onlineDiagnosticMenu = DirectCast(menuBar.Items.Add(MultiLang.Translate("Options")), ToolStripMenuItem)
        ' The Options menu gets the corrections entry, a separator, the Base Line submenu and the
        ' Graph Line Style submenu that holds the marker toggle.
        Dim CorrectDisplayedDataMenu As New ToolStripMenuItem(MultiLang.Translate("Correct Displayed Data"), Nothing,
                        New System.EventHandler(AddressOf Me.CorrectDisplayedDataMenu_click))
        With onlineDiagnosticMenu.DropDownItems
            .Add(CorrectDisplayedDataMenu)
        End With
        onlineDiagnosticMenu.DropDownItems.Add(New ToolStripSeparator())
        BaselineMenu = DirectCast(onlineDiagnosticMenu.DropDownItems.Add(MultiLang.Translate("Base Line")), ToolStripMenuItem)
        ' Called after BaselineMenu is assigned, so the submenu already exists in the public field
        ' when the helper receives this form.
        Me.CreateSetBaseLineMenu(Me, Me.atd)

        Dim SetGraphMenu As ToolStripMenuItem =
            DirectCast(onlineDiagnosticMenu.DropDownItems.Add(MultiLang.Translate("Graph Line Style")), ToolStripMenuItem)
        ' ShowMarkersMenu starts unchecked, so marker series stay hidden until the user toggles
        ' it.
        Me.ShowMarkersMenu = New ToolStripMenuItem(MultiLang.Translate("Show Markers"), Nothing,
                            New System.EventHandler(AddressOf Me.ShowMarkersMenu_Click))
        With SetGraphMenu
            .DropDownItems.Add(ShowMarkersMenu)
        End With

        ' WindowsMenu is not created in this class; AddWindowItemToAll is given this form's ID for
        ' the current test type.
        menuBar.Items.Add(Me.WindowsMenu)
        AddWindowItemToAll(Me, Me.atd, Me.atd.power.Phasor.FormID(atd.com.m_TestTypeId))

        'If no objects are in the view menu make them not visible, otherwise make them visible
        If Me.ViewMenu.DropDownItems.Count = 0 Then
            Me.ViewMenu.Visible = False
            Me.WindowsMenu.Visible = False
        End If

        Me.Controls.Add(menuBar)
        Me.MainMenuStrip = menuBar
        Me.MainMenuStrip = New System.Windows.Forms.MenuStrip()
    End Sub

    ''' <summary>
    ''' The order of the steps matters. initMenu must come first because the check box events read
    ''' ShowMarkersMenu. BuildChart must come before SetCurrentAndVoltageCheckValues because those
    ''' events write to the cached series, labels and legend entries. The function always returns
    ''' True; a failure in any step surfaces as an exception instead.
    ''' </summary>
    Public Function FormInitialize() As Boolean

        ' Puts gridPhasor in read-only mode before FillPhasorGrid writes any values.
        Global.belmemex.util.Spreads.defaultGridSetup(Me.gridPhasor, FarPoint.Win.Spread.OperationMode.ReadOnly)

        initMenu()

        AddContextMenus()

        BuildChart()

        ' Here the probe label is built with the active selection's server probe list;
        ' DisplayChanged passes Nothing instead.
        Me.lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), UI.activeSelection.dsServerProbes)

        SetCurrentAndVoltageCheckValues()

        FillPhasorGrid(Me.atd.power.Phasor.DisplayData)

        InitializeNameplate()
        SetReportTitle(assemblyLocation, atd.power.Phasor, atd)

        ' Each call replaces any earlier data set with a new one. The charting component then
        ' builds its structure, which print clears and refills.
        Me.atd.power.Phasor.dsChartXML = New DataSet("InRushStartUp")

        _chartingRef.CreateChartDataSet(atd.power.Phasor.dsChartXML)

        isFormInitialize = True

        MultiLang.TranslateSpreadSheet(Me.gridNamePlate)
        MultiLang.TranslateSpreadSheet(Me.gridPhasor)

        ' Uses the same form ID as the View menu and the window list.
        FormId = atd.power.Phasor.FormID(atd.com.m_TestTypeId)

        ' The Retest button is hidden for auto tests, for saved tests, and for unsaved tests whose
        ' test history marks them as EAM tests. Because Or and And do not short-circuit, every
        ' part of the condition is evaluated.
        If (atd.com.isAutoTest Or atd.com.m_IsTestSaved Or (Not atd.com.m_IsTestSaved And atd.GetUIRef.activeselection.testhistory.eamTest = True)) Then
            Me.btnRetest.Visible = False
        End If

        'Load condition codes
        ConditionCodeControl1.Initialize(refs:=_refs, asset:=_refs.ActiveAsset, dsLevels:=Nothing)

        Return True
    End Function
    Private Sub closeMenu_Click(ByVal sender As Object,
    ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' CloseAll is set on the shared atd before closing, so Form_Closed sees it and releases the
    ''' child forms.
    ''' </summary>
    Private Sub closeAllMenu_Click(ByVal sender As Object,
    ByVal e As System.EventArgs)
        atd.com.CloseAll = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' For EAM tests the shared routine does the saving and this form closes. Otherwise the test is
    ''' saved through SaveTestData and the form stays open.
    ''' </summary>
    Private Sub SaveTestDataMenu_Click(ByVal sender As Object,
ByVal e As System.EventArgs)
        If UI.activeselection.testhistory.eamtest Then
            FormControlSharedMethods.updateSaveEAMUnsavedTestRoutine(UI, atd)
            Me.Close()
        Else
            SaveTestData()
        End If
    End Sub
    Private Sub SaveChangedDataMenu_Click(ByVal sender As Object,
 ByVal e As System.EventArgs)
        SaveChangedData(Me, atd, False)
    End Sub

    ''' <summary>
    ''' Exports the asset summary and the phasor grid to an .xls file. The save location is
    ''' remembered even if the export then fails, because UpdateDefaultSaveLocation runs before
    ''' saveDataToExcel.
    ''' </summary>
    Private Sub saveChartDataAsMenu_Click(ByVal sender As Object,
    ByVal e As System.EventArgs)

        Dim newGrid As New FarPoint.Win.Spread.FpSpread

        Dim saveFileDialog1 As New SaveFileDialog
        With saveFileDialog1
            .DefaultExt = "xml"
            .CheckFileExists = False
            .InitialDirectory = UI.GetFileSaveLocation()
            .Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
            .Title = MultiLang.Translate("Save Data")
            ' The suggested name is "data_" followed by the current local time as a 14-digit
            ' year-to-second stamp.
            .FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                UI.UpdateDefaultSaveLocation(.FileName)
                ' The sheet is built into newGrid before SaveExcel. When the asset summary lacks
                ' q_belmemex_as_sum, no sheet is added.
                saveDataToExcel(newGrid)

                ' The error was already shown by saveDataToExcel, so no file is written and no
                ' second message appears.
                If _exportFailed Then
                    Exit Sub
                End If
                ' The Boolean result of SaveExcel decides between the error message and the
                ' success message.
                If Not newGrid.SaveExcel(saveFileDialog1.FileName) Then
                    System.Windows.Forms.MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                Else
                    InformUser.Info(MultiLang.Translate("Excel file saved successfully."), MultiLang.Translate("File Saved"))
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Builds one sheet and adds it to newGrid only when the asset summary contains
    ''' q_belmemex_as_sum. Row 0 is a two-column title, row 1 the asset type, then one row per
    ''' summary point, one blank row, and then a copy of gridPhasor's cells. Any exception is
    ''' reported and leaves _exportFailed True.
    ''' </summary>
    Private Sub saveDataToExcel(ByVal newGrid As FarPoint.Win.Spread.FpSpread)

        Dim newSheet As New FarPoint.Win.Spread.SheetView()
        ' Reset first, so a failure from an earlier export does not block this one.
        _exportFailed = False

        newSheet.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        newSheet.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

        Dim i, row As Integer
        Dim assetSummary As DataSet
        Dim assetData As DataSet

        Dim pdo = atd.GetPDORef
        Dim uiRef = atd.GetUIRef

        ' The same org site and UUID from the active selection identify the asset for both the
        ' summary query and the asset list query.
        Dim assetOrgSite As String = uiRef.activeSelection.test.asset_org_site
        Dim assetUUID As String = uiRef.activeSelection.test.asset_UUID

        assetSummary = pdo.getBelmeMexAssetSummaryList(assetOrgSite, assetUUID)

        Try
            If assetSummary.Tables.Contains("q_belmemex_as_sum") Then

                'Get asset data
                assetData = pdo.getAssetsList(assetOrgSite, assetUUID)

                Dim assetType As Integer

                'Populate summary table with asset data
                assetType = assetData.Tables("asset").Rows(0).Item("belmemex_as_type_id")

                ' Merges row 0 across columns 0 and 1 for the title cell.
                newSheet.Models.Span.Add(0, 0, 1, 2)
                newSheet.Cells.Item(0, 0).Value = MultiLang.Translate("Nameplate Information")
                newSheet.Cells.Item(0, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

                newSheet.Cells.Item(1, 0).Value = MultiLang.Translate("Type")
                Dim assetTypeName As String

                ' Maps type values 1 to 8 to translated abbreviations; any other value, including
                ' 0, shows "N/A".
                Select Case assetType
                    Case 1
                        assetTypeName = MultiLang.Translate("AC Mtr.")
                    Case 2
                        assetTypeName = MultiLang.Translate("Sync Mtr.")
                    Case 3
                        assetTypeName = MultiLang.Translate("Wound Mtr.")
                    Case 4
                        assetTypeName = MultiLang.Translate("DC Mtr.")
                    Case 5
                        assetTypeName = MultiLang.Translate("AC Gen.")
                    Case 6
                        assetTypeName = MultiLang.Translate("Sync Gen.")
                    Case 7
                        assetTypeName = MultiLang.Translate("Wound Gen.")
                    Case 8
                        assetTypeName = MultiLang.Translate("DC Gen.")
                    Case Else
                        assetTypeName = MultiLang.Translate("N/A")
                End Select

                newSheet.Cells.Item(1, 1).Value = assetTypeName

                newSheet.Cells.Item(1, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                newSheet.Cells.Item(1, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right

                ' Summary rows start at row 2, directly below the type row.
                row = 2

                'Define another variable
                Dim row_ As DataRow

                'Loop each row
                For Each row_ In (assetSummary.Tables("q_belmemex_as_sum")).Rows
                    newSheet.Cells.Item(row, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    newSheet.Cells.Item(row, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right

                    newSheet.Cells.Item(row, 0).Value = row_.Item("belmemex_point_name_abbr").ToString
                    newSheet.Cells.Item(row, 1).Value = row_.Item("data_value").ToString
                    row += 1
                Next row_

                ' The extra increment leaves one blank row. For example, with 5 summary rows they
                ' fill rows 2 to 6, row is 7 after the loop and becomes 8, so gridPhasor cell
                ' (0,0) lands at row 8, column 0.
                row = row + 1

                'Fill in phasor table of data
                Dim rowCount As Integer = 0
                Dim colCount As Integer = 0
                ' Copies the values, not the formatting, of every cell in gridPhasor, shifted down
                ' by row.
                For rowCount = 0 To gridPhasor_Sheet1.RowCount - 1
                    For colCount = 0 To gridPhasor_Sheet1.ColumnCount - 1
                        newSheet.Cells.Item(rowCount + row, colCount).Value = gridPhasor_Sheet1.Cells.Item(rowCount, colCount).Value
                    Next
                Next

                ' Every column gets the largest preferred width found, so all columns are equal.
                ' For example, preferred widths of 80, 120 and 60 give 120 for each.
                Dim j, maxWidth As Integer

                maxWidth = 0

                For j = 0 To newSheet.ColumnCount - 1
                    If maxWidth < newSheet.Columns(j).GetPreferredWidth Then
                        maxWidth = CInt(newSheet.Columns(j).GetPreferredWidth)
                    End If
                Next

                For j = 0 To newSheet.ColumnCount - 1
                    newSheet.Columns(j).Width = maxWidth
                Next

                'Do not protect the sheet
                newSheet.Protect = False

                newGrid.Sheets.Add(newSheet)

            End If
        Catch ex As Exception
            _exportFailed = True
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the form title as the chart header only while the image is saved, then hides it again
    ''' after both success and error.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim titleString As String = Me.Text
            ' A title such as "Power Phasor | Motor 7" splits into two parts and uses "Motor 7". A
            ' title with no "|", or with more than one, is used unchanged.
            Dim nameArray() As String = titleString.Split(New [Char]() {"|"c})
            If nameArray.Length = 2 Then
                titleString = nameArray(1).Trim()
            End If
            Me.chart.Header.Text = titleString
            Me.chart.Header.Visible = True
            _chartingRef.saveChartToFileDialog(Me.chart, titleString)
            Me.chart.Header.Visible = False
        Catch ex As Exception
            Me.chart.Header.Visible = False
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    Private Sub printMenu_Click(ByVal sender As Object,
    ByVal e As System.EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object,
    ByVal e As System.EventArgs)
        print(True)
    End Sub

    ''' <summary>
    ''' Builds the report data and printable copies of both charts and both grids, then hands them
    ''' to the report component; IsPreview chooses between preview and printing. dsChartXML must
    ''' already exist from FormInitialize. It is cleared here and refilled in a fixed order: chart
    ''' info, then report info, then graph info.
    ''' </summary>
    Private Sub print(ByVal IsPreview As Boolean)

        Dim chart, legendChart As C1.Win.C1Chart.C1Chart
        Dim nameplateGrid, gridPhasorGrid As FarPoint.Win.Spread.FpSpread

        'creates a chart dataset
        Me.atd.power.Phasor.dsChartXML.Clear()
        AddChartInfo()
        AddReportInfo()
        AddGraphInfo()

        'Prepare chart for printing
        chart = PrintingPreparation.PrepareChart(Me.chart)
        legendChart = PrintingPreparation.PrepareChart(Me.ChartLegend)
        nameplateGrid = PrintingPreparation.PrepareGrid(Me.gridNamePlate, False, False)
        gridPhasorGrid = PrintingPreparation.PrepareGrid(Me.gridPhasor, False, False)

        _refs.Report.showPowerPhasorReport(chart, legendChart, nameplateGrid, gridPhasorGrid,
            atd.power.Phasor.dsChartXML, IsPreview)

    End Sub
    ''' <summary>
    ''' Fills a composeDiagnosticMsg with the current test's asset and test identifiers and passes
    ''' it by name to the Messaging component. Any failure, including a missing component, is shown
    ''' through Debug.DisplayError.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object,
     ByVal e As System.EventArgs)

        Dim messagingComponent As Object
        Dim msg As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            messagingComponent = UI.getComponentRef("Messaging")

            msg.AssetOrgSite = atd.com.m_AssetOrgSite
            msg.MsgTypeId = 1
            msg.BelmemexAssetSectionId = atd.com.m_BelmemexAssetSectionId
            msg.TestTypeID = atd.com.m_TestTypeId
            msg.AssetName = atd.com.m_AssetName
            msg.AssetUUID = atd.com.m_AssetUUID

            messagingComponent.methodInterface("composeDiagnosticMsg", msg)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Toggles marker visibility. After the charting component updates marker use on the main chart
    ''' and the legend, each of the nine primary series that is currently shown gets its two marker
    ''' series (index+9 and index+18) shown or hidden to match. Marker series of hidden quantities
    ''' are left as they are. For example, V1 at index 3, if shown, switches series 12 and 21.
    ''' </summary>
    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(ShowMarkersMenu)
        _chartingRef.SetMarkerUseForPower(chart, atd.power.Phasor.chGroup_Prm, 9, 9, ShowMarkersMenu.Checked, , 5)
        _chartingRef.SetMarkerUseForPower(ChartLegend, atd.power.Phasor.chGroup_Prm, 0, 9, ShowMarkersMenu.Checked, , 8)
        Dim index As Short
        For index = 0 To 9 - 1
            With Me.chart.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData
                If .SeriesList(index).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show Then
                    If ShowMarkersMenu.Checked = True Then
                        .SeriesList(index + 9).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                        .SeriesList(index + 18).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                    Else
                        .SeriesList(index + 9).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                        .SeriesList(index + 18).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                    End If

                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Opens the modal corrections dialog with this form as both parent and owner. It receives atd,
    ''' the UI reference and assemblyLocation before its own FormInitialize runs.
    ''' </summary>
    Private Sub CorrectDisplayedDataMenu_click(sender As Object, e As EventArgs)

        ' For BelmemexTechTypeId 9 the corrections dialog is never opened.
        If atd.power.BelmemexTechTypeId = 9 Then

            Call MessageBox.Show("Not Available", "Correct Displayed Data",
                                 MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Sub
        End If

        Dim frm As New FormCorrectionsDialog(_refs, Me)
        With frm
            .SetActiveTestData = Me.atd
            .SetParentForm = Me
            .setUiRef(Me.UI)
            .SetAssemblyLocation = assemblyLocation
            .FormInitialize()
            .StartPosition = FormStartPosition.CenterParent
            .ShowDialog(Me)
        End With

    End Sub

    ''' <summary>
    ''' Recomputes the power display data through DisplayUpdater with argument 1, then flags atd as
    ''' not saved.
    ''' </summary>
    Public Sub CorrectDisplayUpdated()
        DisplayUpdater.UpdatePower(Me.atd, 1)
        FormControlSharedMethods.setDataSaved(atd, False)
    End Sub

    ''' <summary>
    ''' Flips a menu item's Checked flag; ShowMarkersMenu_Click calls it before reading the new
    ''' state.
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
    ''' <summary>
    ''' Must be set before FormInitialize, because SetReportTitle reads assemblyLocation there.
    ''' Report titles and the corrections dialog use the same value.
    ''' </summary>
    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            assemblyLocation = Value
        End Set
    End Property
    Public Sub setpdoRef(ByRef pdo As Object)

    End Sub
    Public WriteOnly Property setReportRef() As Object
        Set(ByVal Value As Object)

        End Set
    End Property
    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal Value As Object)
            TestSelection = Value
        End Set
    End Property

    ''' <summary>
    ''' Whenever the form gains focus, records it by hash code as the selected form and sets the
    ''' active selection group.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        UI.openFormData.selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Emax.name
    End Sub

    ''' <summary>
    ''' Setting this replaces the atd test data that every method here reads.
    ''' </summary>
    Public Property ActiveTestData() As ZenroLin.belmemex.emax.ActiveTestData
        Get
            Return atd
        End Get
        Set(ByVal Value As ZenroLin.belmemex.emax.ActiveTestData)
            atd = Value
        End Set
    End Property

    Public ReadOnly Property ResizeGraphOnlyAllowed As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Brings to the front the form named by the clicked item's text.
    ''' </summary>
    Public Overrides Sub windowItem_Click(sender As Object, e As EventArgs)
        SendFormToFront(atd, sender.text)
    End Sub

    ''' <summary>
    ''' sender is late bound and must expose Checked, Text and Tag. If the item is checked, the form
    ''' found in atd's form list by the item's text is closed, if there is one; otherwise the form
    ''' named by its Tag is created and shown.
    ''' </summary>
    Public Sub formControlMenuButton_Click(sender As Object, e As EventArgs)
        If sender.checked Then
            Dim frm = FormControlSharedMethods.GetFormObjectFromFormList(sender.Text, Me.atd)
            If frm IsNot Nothing Then
                frm.Close()
            End If
        Else
            InitializeSeperateViewForm(atd, sender.tag)
        End If

    End Sub

    ''' <summary>
    ''' If FormInitializer returns Nothing, nothing is shown; otherwise the form is shown and the UI
    ''' refreshed.
    ''' </summary>
    Private Sub InitializeSeperateViewForm(atd As ZenroLin.belmemex.emax.ActiveTestData, interfaceName As String)
        Dim frm = FormInitializer.InitForm(atd, interfaceName)
        If Not frm Is Nothing Then
            If Not frm Is Nothing Then
                frm.show()
                UI.refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only a Close All request releases atd's child forms; a plain close leaves them open.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Me.atd.com.CloseAll Then
            FormControlSharedMethods.ReleaseChildren(atd)
        End If
    End Sub

    Public Sub showForm()
        MyBase.Show()
    End Sub
    ''' <summary>
    ''' Redraws the chart through PowerGraphs, then repeats the lookups of BuildChartLines,
    ''' BuildChartLegend and BuildChartLabels so the cached fields match what the chart now holds.
    ''' setLinesToShow then reapplies the check box states. Any exception is shown and the remaining
    ''' refresh steps are skipped.
    ''' </summary>
    Public Sub DisplayChanged()
        Try
            _powerGraphs.Phasor(chart, ChartLegend, atd)

            Dim cLine As C1.Win.C1Chart.ChartDataSeriesCollection
            cLine = chart.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList

            Dim index As Short
            For index = 0 To 3 - 1
                cLine_I1(index) = cLine(0 + (index * 9))
                cLine_I2(index) = cLine(1 + (index * 9))
                cLine_I3(index) = cLine(2 + (index * 9))
                cLine_V1(index) = cLine(3 + (index * 9))
                cLine_V2(index) = cLine(4 + (index * 9))
                cLine_V3(index) = cLine(5 + (index * 9))
                cLine_V12(index) = cLine(6 + (index * 9))
                cLine_V23(index) = cLine(7 + (index * 9))
                cLine_V13(index) = cLine(8 + (index * 9))
            Next

            cLine = ChartLegend.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList

            cLineLegend_I1 = cLine(0)
            cLineLegend_I2 = cLine(1)
            cLineLegend_I3 = cLine(2)
            cLineLegend_V1 = cLine(3)
            cLineLegend_V2 = cLine(4)
            cLineLegend_V3 = cLine(5)
            cLineLegend_V12 = cLine(6)
            cLineLegend_V23 = cLine(7)
            cLineLegend_V13 = cLine(8)

            Dim cLabel As C1.Win.C1Chart.ChartLabels
            cLabel = chart.ChartLabels
            cLabel_I1 = cLabel(0)
            cLabel_I2 = cLabel(1)
            cLabel_I3 = cLabel(2)
            cLabel_V1 = cLabel(3)
            cLabel_V2 = cLabel(4)
            cLabel_V3 = cLabel(5)
            cLabel_V12 = cLabel(6)
            cLabel_V23 = cLabel(7)
            cLabel_V13 = cLabel(8)

            setLinesToShow()
            FillPhasorGrid(Me.atd.power.Phasor.DisplayData)
            ' Unlike FormInitialize, no server probe list is passed here.
            lblValProbeSetting.Text = FormControlSharedMethods.GetProbeIdDisplay(Me, CShort(atd.power.ProbeSetting), Nothing)

            ' Updates the probe setting entry of dsChartXML with the current label texts.
            _chartingRef.EditChartInfo(atd.power.Phasor.dsChartXML,
                                               lblProbeSetting.Text,
                                               lblValProbeSetting.Text, "", True)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs ChgSeriesStatus for each of the nine check boxes, reapplying its current Checked state
    ''' to the series, label, legend entry and group buttons without changing the box itself.
    ''' </summary>
    Private Sub setLinesToShow()
        Dim chkBox() As CheckBox = {chkI1, chkI2, chkI3, chkV1, chkV2, chkV3, chkV12, chkV13, chkV23}
        Dim index As Short
        For index = 0 To chkBox.GetUpperBound(0)
            ChgSeriesStatus(chkBox(index))
            ChgSeriesStatus(chkBox(index))
        Next
    End Sub

    ''' <summary>
    ''' Column 1 takes the total RMS values from atd.com.vType and column 2 takes entries of
    ''' DisplayData. Rows 1 to 9 hold I1, I2, I3, V1, V2, V3, V12, V23 and V13, each formatted with
    ''' two decimals. DisplayData needs at least 18 elements, since index 17 is read.
    ''' </summary>
    Private Sub FillPhasorGrid(DisplayData() As Double)
        With gridPhasor.Sheets(0)

            .Cells(1, 1).Text = Format$(atd.com.vType.CurrentTotRMS1_32, "0.00") 'I1 Line Amp 1
            .Cells(2, 1).Text = Format$(atd.com.vType.CurrentTotRMS2_36, "0.00") 'I2 Line Amp 1
            .Cells(3, 1).Text = Format$(atd.com.vType.CurrentTotRMS3_40, "0.00") 'I3 Line Amp 1

            .Cells(4, 1).Text = Format$(atd.com.vType.VoltLtNTotRMS1_18, "0.00") 'V1 Line - Neutral
            .Cells(5, 1).Text = Format$(atd.com.vType.VoltLtNTotRMS2_22, "0.00") 'V2 Line - Neutral
            .Cells(6, 1).Text = Format$(atd.com.vType.VoltLtNTotRMS3_26, "0.00") 'V3 Line - Neutral
            .Cells(7, 1).Text = Format$(atd.com.vType.VoltLtLTotRMS1_1, "0.00") 'V12 Line - Line
            .Cells(8, 1).Text = Format$(atd.com.vType.VoltLtLTotRMS2_5, "0.00") 'V23 Line - Line
            .Cells(9, 1).Text = Format$(atd.com.vType.VoltLtLTotRMS3_9, "0.00") 'V13 Line - Line

            ' Column 2 reads every fourth entry for the currents (3, 7, 11) and the line-neutral
            ' voltages (1, 5, 9), then every second entry for the line-line voltages (13, 15, 17).
            .Cells(1, 2).Text = Format$(DisplayData(3), "0.00") 'I1 Line Amp 1
            .Cells(2, 2).Text = Format$(DisplayData(7), "0.00") 'I2 Line Amp 1
            .Cells(3, 2).Text = Format$(DisplayData(11), "0.00") 'I3 Line Amp 1

            .Cells(4, 2).Text = Format$(DisplayData(1), "0.00") 'V1 Line - Neutral
            .Cells(5, 2).Text = Format$(DisplayData(5), "0.00") 'V2 Line - Neutral
            .Cells(6, 2).Text = Format$(DisplayData(9), "0.00") 'V3 Line - Neutral
            .Cells(7, 2).Text = Format$(DisplayData(13), "0.00") 'V12 Line - Line
            .Cells(8, 2).Text = Format$(DisplayData(15), "0.00") 'V23 Line - Line
            .Cells(9, 2).Text = Format$(DisplayData(17), "0.00") 'V13 Line - Line

            ' A negative PhaseRotationSeq selects counter clockwise; zero or positive selects
            ' clockwise. Exactly one picture of each pair is visible.
            If atd.power.PhaseRotationSeq < 0 Then
                PicSelClock.Visible = False
                picselCounter.Visible = True
                lblSelectedRot.Text = MultiLang.Translate("Counter Clockwise")
            Else
                PicSelClock.Visible = True
                picselCounter.Visible = False
                lblSelectedRot.Text = MultiLang.Translate("Clockwise")
            End If
            ' Compares the V3 and V2 values of column 2. If DisplayData(9) is larger the rotation
            ' is counter clockwise, otherwise clockwise, so equal values count as clockwise. For
            ' example, 240 against 120 gives counter clockwise.
            If DisplayData(9) > DisplayData(5) Then
                picActualClock.Visible = False
                picActualCounter.Visible = True
                lblActualRot.Text = MultiLang.Translate("Counter Clockwise")
            Else
                picActualClock.Visible = True
                picActualCounter.Visible = False
                lblActualRot.Text = MultiLang.Translate("Clockwise")
            End If
        End With
    End Sub

    ''' <summary>
    ''' All twelve On/Off group buttons share this handler; PhaseSelection acts on the button's
    ''' name.
    ''' </summary>
    Private Sub cmdToggleIOff_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles cmdToggleIOn.Click, cmdToggleIOff.Click, cmdToggleVOn.Click, cmdToggleVOff.Click, cmdToggleVVOn.Click, cmdToggleVVOff.Click, cmdTogglePhase1On.Click, cmdTogglePhase1Off.Click, cmdTogglePhase2On.Click, cmdTogglePhase2Off.Click, cmdTogglePhase3On.Click, cmdTogglePhase3Off.Click
        PhaseSelection(sender)
    End Sub

    ''' <summary>
    ''' Every series check box routes here; ChgSeriesStatus acts on the box's name.
    ''' </summary>
    Private Sub chkI3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkI1.CheckedChanged,
         chkI2.CheckedChanged, chkI3.CheckedChanged, chkV1.CheckedChanged, chkV2.CheckedChanged, chkV2.CheckedChanged, chkV3.CheckedChanged, chkV12.CheckedChanged, chkV23.CheckedChanged, chkV13.CheckedChanged
        ChgSeriesStatus(sender)
    End Sub

    ''' <summary>
    ''' Any name containing "off" in lower case unchecks the boxes; all other names check them. Each
    ''' box whose value actually changes raises CheckedChanged, which updates its series and the
    ''' buttons. A name not listed changes nothing, so renaming a button means changing the matching
    ''' Case string too.
    ''' </summary>
    Private Sub PhaseSelection(ByVal c As Control)
        Dim state As Boolean = True
        If c.Name.ToLower.Contains("off") Then
            state = False
        End If
        Select Case c.Name
            Case "cmdToggleIOff", "cmdToggleIOn"
                chkI1.Checked = state
                chkI2.Checked = state
                chkI3.Checked = state
            Case "cmdToggleVOff", "cmdToggleVOn"
                chkV1.Checked = state
                chkV2.Checked = state
                chkV3.Checked = state
            Case "cmdToggleVVOff", "cmdToggleVVOn"
                chkV12.Checked = state
                chkV23.Checked = state
                chkV13.Checked = state
            ' The phase groups pair each current with its line-neutral voltage and one line-line
            ' voltage: I1, V1, V12; then I2, V2, V23; then I3, V3, V13.
            Case "cmdTogglePhase1Off", "cmdTogglePhase1On"
                chkI1.Checked = state
                chkV1.Checked = state
                chkV12.Checked = state
            Case "cmdTogglePhase2Off", "cmdTogglePhase2On"
                chkI2.Checked = state
                chkV2.Checked = state
                chkV23.Checked = state
            Case "cmdTogglePhase3Off", "cmdTogglePhase3On"
                chkI3.Checked = state
                chkV3.Checked = state
                chkV13.Checked = state
        End Select
    End Sub

    ''' <summary>
    ''' Shows or hides one quantity, chosen by check box name. Slot 0 follows the box. Slots 1 and 2
    ''' show only when both the box and Show Markers are checked. The chart label and the legend
    ''' entry follow the box. Names other than the nine exit before cmdButtonDisplay. For example,
    ''' unchecking chkV2 hides series 4, 13 and 22 and removes legend entry 4.
    ''' </summary>
    Private Sub ChgSeriesStatus(ByVal c As CheckBox)

        Dim index As Integer = -1
        Dim state As Boolean = c.Checked
        Dim displayPrm As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide
        Dim displayMarkers As C1.Win.C1Chart.SeriesDisplayEnum = C1.Win.C1Chart.SeriesDisplayEnum.Hide

        If state Then
            displayPrm = C1.Win.C1Chart.SeriesDisplayEnum.Show

            ' ShowMarkersMenu must already exist here, so this must not run before initMenu.
            If ShowMarkersMenu.Checked Then
                displayMarkers = C1.Win.C1Chart.SeriesDisplayEnum.Show
            End If
        End If

        Select Case c.Name
            Case "chkI1"
                cLine_I1(0).Display = displayPrm
                cLine_I1(1).Display = displayMarkers
                cLine_I1(2).Display = displayMarkers
                cLabel_I1.Visible = state
                cLineLegend_I1.LegendEntry = state
            Case "chkI2"
                cLine_I2(0).Display = displayPrm
                cLine_I2(1).Display = displayMarkers
                cLine_I2(2).Display = displayMarkers
                cLabel_I2.Visible = state
                cLineLegend_I2.LegendEntry = state
            Case "chkI3"
                cLine_I3(0).Display = displayPrm
                cLine_I3(1).Display = displayMarkers
                cLine_I3(2).Display = displayMarkers
                cLabel_I3.Visible = state
                cLineLegend_I3.LegendEntry = state
            Case "chkV1"
                cLine_V1(0).Display = displayPrm
                cLine_V1(1).Display = displayMarkers
                cLine_V1(2).Display = displayMarkers
                cLabel_V1.Visible = state
                cLineLegend_V1.LegendEntry = state
            Case "chkV2"
                cLine_V2(0).Display = displayPrm
                cLine_V2(1).Display = displayMarkers
                cLine_V2(2).Display = displayMarkers
                cLabel_V2.Visible = state
                cLineLegend_V2.LegendEntry = state
            Case "chkV3"
                cLine_V3(0).Display = displayPrm
                cLine_V3(1).Display = displayMarkers
                cLine_V3(2).Display = displayMarkers
                cLabel_V3.Visible = state
                cLineLegend_V3.LegendEntry = state
            Case "chkV12"
                cLine_V12(0).Display = displayPrm
                cLine_V12(1).Display = displayMarkers
                cLine_V12(2).Display = displayMarkers
                cLabel_V12.Visible = state
                cLineLegend_V12.LegendEntry = state
            Case "chkV23"
                cLine_V23(0).Display = displayPrm
                cLine_V23(1).Display = displayMarkers
                cLine_V23(2).Display = displayMarkers
                cLabel_V23.Visible = state
                cLineLegend_V23.LegendEntry = state
            Case "chkV13"
                cLine_V13(0).Display = displayPrm
                cLine_V13(1).Display = displayMarkers
                cLine_V13(2).Display = displayMarkers
                cLabel_V13.Visible = state
                cLineLegend_V13.LegendEntry = state
            Case Else
                Exit Sub
        End Select

        cmdButtonDisplay(c.Name)

    End Sub

    Private Sub cmdButtonDisplay(ByVal name As String)

        Dim text, textOn As String
        Dim val As Integer

        textOn = Global.belmemex.util.MultiLang.Translate("On")
        Select Case name
            Case "chkI1", "chkI2", "chkI3"
                val =
                    CInt(Microsoft.VisualBasic.Val(chkI1.Checked) + Microsoft.VisualBasic.Val(chkI2.Checked) + Microsoft.VisualBasic.Val(chkI3.Checked))
                If val = -3 Then
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = False
                ElseIf val = 0 Then
                    cmdToggleIOff.Enabled = False
                    cmdToggleIOn.Enabled = True
                Else
                    cmdToggleIOff.Enabled = True
                    cmdToggleIOn.Enabled = True
                End If
            Case "chkV1", "chkV2", "chkV3"
                val =
                    CInt(Microsoft.VisualBasic.Val(chkV1.Checked) + Microsoft.VisualBasic.Val(chkV2.Checked) + Microsoft.VisualBasic.Val(chkV3.Checked))
                If val = -3 Then
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = False
                ElseIf val = 0 Then
                    cmdToggleVOff.Enabled = False
                    cmdToggleVOn.Enabled = True
                Else
                    cmdToggleVOff.Enabled = True
                    cmdToggleVOn.Enabled = True
                End If
            Case "chkV12", "chkV23", "chkV13"
                val =
                    CInt(Microsoft.VisualBasic.Val(chkV12.Checked) + Microsoft.VisualBasic.Val(chkV23.Checked) +
                         Microsoft.VisualBasic.Val(chkV13.Checked))
                If val = -3 Then
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = False
                ElseIf val = 0 Then
                    cmdToggleVVOff.Enabled = False
                    cmdToggleVVOn.Enabled = True
                Else
                    cmdToggleVVOff.Enabled = True
                    cmdToggleVVOn.Enabled = True
                End If
            Case Else
                Exit Sub
        End Select

        textOn = Global.belmemex.util.MultiLang.Translate("On")
        Select Case name
            Case "chkI1", "chkV1", "chkV12"
                val = CInt(Microsoft.VisualBasic.Val(chkI1.Checked) + Microsoft.VisualBasic.Val(chkV1.Checked) + Microsoft.VisualBasic.Val(chkV12.Checked))
                If val = -3 Then
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = False
                ElseIf val = 0 Then
                    cmdTogglePhase1Off.Enabled = False
                    cmdTogglePhase1On.Enabled = True
                Else
                    cmdTogglePhase1Off.Enabled = True
                    cmdTogglePhase1On.Enabled = True
                End If
            Case "chkI2", "chkV2", "chkV23"
                val = CInt(Microsoft.VisualBasic.Val(chkI2.Checked) + Microsoft.VisualBasic.Val(chkV2.Checked) + Microsoft.VisualBasic.Val(chkV23.Checked))
                If val = -3 Then
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = False
                ElseIf val = 0 Then
                    cmdTogglePhase2Off.Enabled = False
                    cmdTogglePhase2On.Enabled = True
                Else
                    cmdTogglePhase2Off.Enabled = True
                    cmdTogglePhase2On.Enabled = True
                End If
            Case "chkI3", "chkV3", "chkV13"
                val = CInt(Microsoft.VisualBasic.Val(chkI3.Checked) + Microsoft.VisualBasic.Val(chkV3.Checked) + Microsoft.VisualBasic.Val(chkV13.Checked))
                If val = -3 Then
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = False
                ElseIf val = 0 Then
                    cmdTogglePhase3Off.Enabled = False
                    cmdTogglePhase3On.Enabled = True
                Else
                    cmdTogglePhase3Off.Enabled = True
                    cmdTogglePhase3On.Enabled = True
                End If
            Case Else
                Exit Sub
        End Select
    End Sub
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes the first control of the nameplate panel as the nameplate grid. Errors are passed on
    ''' to the caller, so FormInitialize stops at this step.
    ''' </summary>
    Private Sub InitializeNameplate()
        Try
            Dim am As Panel = Spreads.CreateNamePlatePanel(UI, atd.com.m_AssetSummary, True, True, True, , True, atd.com.m_AssetSummayPanel)
            gridNamePlate = CType(am.Controls(0), FarPoint.Win.Spread.FpSpread)
            PanelNamePlate.Controls.Add(am)
            am.Dock = DockStyle.Fill
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Adds seven rows to ReportInfo. Each row has a Name, a Display_Name taken from the first row
    ''' of the DataAnalysis_Header label table, and a Value. CreatedDate is today's local date as
    ''' MM/dd/yyyy, while TestDate uses the test's GMT display string. An error partway through is
    ''' shown and leaves the rows added before it in place.
    ''' </summary>
    Private Sub AddReportInfo()
        Try
            Dim dataTable = Me.atd.power.Phasor.dsChartXML.Tables("ReportInfo")
            Dim dataRow As DataRow

            Dim lblCaptions As DataSet = _refs.Report.getReportLabelDef

            'Title
            dataRow = dataTable.NewRow
            dataRow.Item("Name") = "Title"
            dataRow.Item("Display_Name") = lblCaptions.Tables("DataAnalysis_Header").Rows(0).Item("Title")
            ' The Title value is the short title followed by the asset name and test time in
            ' parentheses, separated by " - ".
            Dim title As String = ReportTitle.Generate(Me.assemblyLocation, Me.atd.power.Phasor.FormID(atd.com.m_TestTypeId), "ShortTitle")
            dataRow.Item("Value") = title & " (" & Me.atd.com.m_AssetName & " - " & Me.atd.com.m_GMTDisplayTestDateTime & ")"
            dataTable.Rows.Add(dataRow)

            dataRow = dataTable.NewRow
            dataRow.Item("Name") = "TestName"
            dataRow.Item("Display_Name") = lblCaptions.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
            dataRow.Item("Value") = ReportTitle.Generate(Me.assemblyLocation, Me.atd.power.Phasor.FormID(atd.com.m_TestTypeId), "FullTitle")
            dataTable.Rows.Add(dataRow)

            dataRow = dataTable.NewRow
            dataRow.Item("Name") = "Reporter"
            dataRow.Item("Display_Name") = lblCaptions.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
            dataRow.Item("Value") = Me.atd.com.m_AgentName
            dataTable.Rows.Add(dataRow)

            dataRow = dataTable.NewRow
            dataRow.Item("Name") = "CreatedDate"
            dataRow.Item("Display_Name") = lblCaptions.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
            dataRow.Item("Value") = Format(Now, "MM/dd/yyyy")
            dataTable.Rows.Add(dataRow)

            dataRow = dataTable.NewRow
            dataRow.Item("Name") = "TestDate"
            dataRow.Item("Display_Name") = lblCaptions.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
            dataRow.Item("Value") = Me.atd.com.m_GMTDisplayTestDateTime
            dataTable.Rows.Add(dataRow)

            dataRow = dataTable.NewRow
            dataRow.Item("Name") = "AssetName"
            dataRow.Item("Display_Name") = lblCaptions.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
            dataRow.Item("Value") = Me.atd.com.m_AssetName
            dataTable.Rows.Add(dataRow)

            dataRow = dataTable.NewRow
            dataRow.Item("Name") = "AssetLocation"
            dataRow.Item("Display_Name") = lblCaptions.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
            dataRow.Item("Value") = Me.atd.com.m_AssetLocation
            dataTable.Rows.Add(dataRow)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Adds the probe setting row, then a Health Level row. When m_HealthLevelID is anything but
    ''' -1, that row shows the condition code control's HealthName in m_HealthColor; otherwise it
    ''' shows the control's HealthLevelID with no color.
    ''' </summary>
    Private Sub AddChartInfo()
        Try
            _chartingRef.AddChartInfo(Me.atd.power.Phasor.dsChartXML,
            lblProbeSetting.Text,
            lblValProbeSetting.Text, "", True)

            If Me.atd.com.m_HealthLevelID <> -1 Then
                _chartingRef.AddChartInfo(Me.atd.power.Phasor.dsChartXML,
                                           MultiLang.Translate("Health Level"),
                                           Me.ConditionCodeControl1.HealthName, "", False, Me.atd.com.m_HealthColor)
            Else
                _chartingRef.AddChartInfo(Me.atd.power.Phasor.dsChartXML,
                                           MultiLang.Translate("Health Level"),
                                           Me.ConditionCodeControl1.HealthLevelID, "", True)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds a single GraphInfo row that marks the phasor graph for display on the report with type
    ''' "Pie", an empty scale and the scale caption from the DataAnalysis_Report label table.
    ''' </summary>
    Private Sub AddGraphInfo()
        'Add infomation to show the graph on the report
        Try
            Dim dataTable = Me.atd.power.Phasor.dsChartXML.Tables("GraphInfo")
            Dim dataRow As DataRow

            Dim lblCaptions As DataSet
            lblCaptions = _refs.Report.getReportLabelDef

            'Title
            dataRow = dataTable.NewRow
            dataRow.Item("ShowGraph") = "True"
            dataRow.Item("Name") = "Power Phasor"
            dataRow.Item("Type") = "Pie"
            dataRow.Item("Displayed_Data") = ""
            dataRow.Item("Scale_Display_Name") =
                lblCaptions.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
            dataRow.Item("Scale") = ""
            dataTable.Rows.Add(dataRow)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The form starts in the Show All state, which is the flag MenuShowAll and MenuShowGraphOnly
    ''' test. Assigning ContextMenu on the form makes the menu available when right-clicking
    ''' anywhere on the form.
    ''' </summary>
    Public Sub AddContextMenus()
        'Creates context menu when clicking on graph
        Me.ctxtMenuShowGraphOnly.Text = MultiLang.Translate("Show Graph Only")
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Text = MultiLang.Translate("Show All")
        Me.ctxtMenuShowAll.Checked = True
        Me.showGraphMenu = New System.Windows.Forms.ContextMenu
        Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowGraphOnly)
        Me.showGraphMenu.MenuItems.Add(Me.ctxtMenuShowAll)
        Me.ContextMenu = Me.showGraphMenu
    End Sub

    ''' <summary>
    ''' Returns early when everything is already shown, so the size grows only once per switch. It
    ''' reverses MenuShowGraphOnly, adding back the right panel's width and the top and bottom
    ''' panels' heights.
    ''' </summary>
    Public Overrides Sub MenuShowAll()

        If Me.ctxtMenuShowAll.Checked Then Exit Sub

        Me.panelTop.Visible = True
        Me.PanelBottom.Visible = True
        Me.panelRight.Visible = True
        Me.ctxtMenuShowGraphOnly.Checked = False
        Me.ctxtMenuShowAll.Checked = True

        Me.Width = Me.Width + Me.panelRight.Width
        Me.Height = Me.Height + Me.panelTop.Height + Me.PanelBottom.Height

    End Sub

    ''' <summary>
    ''' Hides the three panels and shrinks the form by their sizes. For example, with a right panel
    ''' 200 wide and top and bottom panels 60 and 140 high, a 900 by 700 form becomes 700 by 500.
    ''' Show All restores 900 by 700 as long as the panel sizes have not changed.
    ''' </summary>
    Public Overrides Sub MenuShowGraphOnly()

        If Me.ctxtMenuShowGraphOnly.Checked Then Exit Sub

        Me.panelTop.Visible = False
        Me.PanelBottom.Visible = False
        Me.panelRight.Visible = False
        Me.ctxtMenuShowGraphOnly.Checked = True
        Me.ctxtMenuShowAll.Checked = False

        Me.Width = Me.Width - Me.panelRight.Width
        Me.Height = Me.Height - Me.panelTop.Height - Me.PanelBottom.Height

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

    ''' <summary>
    ''' Opening the context menu also raises the form, just as clicking the chart does.
    ''' </summary>
    Private Sub showGraphMenu_Popup(sender As Object, e As EventArgs) Handles showGraphMenu.Popup
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' A chart drag starts while the left button is held and either only Ctrl is pressed or the
    ''' pointer is over the chart area. The form ID for the current test type is passed twice, with
    ''' -1 after it.
    ''' </summary>
    Private Sub chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chart.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys = Keys.Control Or chart.ChartRegionFromCoord(e.X, e.Y) = C1.Win.C1Chart.ChartRegionEnum.ChartArea Then
                Dim cht As C1.Win.C1Chart.C1Chart() = {chart, ChartLegend}
                FormControlSharedMethods.PerformChartDoDragDrop(atd, chart, Me.atd.power.Phasor.FormID(atd.com.m_TestTypeId), atd.power.Phasor.FormID(atd.com.m_TestTypeId), -1, Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Retest is a late-bound "testpower" call on the UI component registered as "2". Auto tests
    ''' are refused with a message. Any exception shows both the detailed error and a general retest
    ''' message.
    ''' </summary>
    Private Sub btnRetest_Click(sender As Object, e As EventArgs) Handles btnRetest.Click
        Try
            If atd.com.isAutoTest = False Then
                UI.getComponentRef("2").methodInterface("testpower", Nothing)
            Else
                MessageBox.Show(MultiLang.Translate("Retest not allowed on auto tests"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to run a Power Retest."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnShowTimeDomain_Click(sender As Object, e As EventArgs) Handles btnShowTimeDomain.Click
        InitializeSeperateViewForm(atd, "PowerTimeDomain")
    End Sub

    Private Sub btnShowResults_Click(sender As Object, e As EventArgs) Handles btnShowResults.Click
        InitializeSeperateViewForm(atd, "PowerResults")
    End Sub

    ''' <summary>
    ''' Passes a SavePowerData built from atd to SaveTest and returns True whatever SaveTest did.
    ''' </summary>
    Public Function SaveTestData() As Boolean Implements ISaveTestData.SaveTestData
        SaveTest(New SavePowerData(atd))
        Return True
    End Function

    ''' <summary>
    ''' All nine boxes are checked first, then the three line-line boxes are cleared. Each of those
    ''' three therefore ends with a True-to-False change and raises CheckedChanged at least once, so
    ''' ChgSeriesStatus hides their series whatever the designer default was.
    ''' </summary>
    Private Sub SetCurrentAndVoltageCheckValues()

        chkI1.Checked = True
        chkI2.Checked = True
        chkI3.Checked = True
        chkV1.Checked = True
        chkV2.Checked = True
        chkV3.Checked = True

        chkV12.Checked = True
        chkV23.Checked = True
        chkV13.Checked = True

        'Turn off Phase to Phase Voltages
        chkV12.Checked = False
        chkV23.Checked = False
        chkV13.Checked = False
    End Sub

    ''' <summary>
    ''' Draws the phasor chart, caches its series, legend series and labels, then hides the Y axis
    ''' tick labels. It must run before any check box changes, because ChgSeriesStatus uses the
    ''' cached objects.
    ''' </summary>
    Private Sub BuildChart()
        _powerGraphs.Phasor(chart, ChartLegend, atd)
        BuildChartLines()
        BuildChartLegend()
        BuildChartLabels()

        chart.ChartArea.AxisY.TickLabels = C1.Win.C1Chart.TickLabelsEnum.None
    End Sub

    ''' <summary>
    ''' The group's SeriesList must hold at least 27 series: nine primary series followed by two
    ''' blocks of nine marker series. Index 26 is read in the last pass.
    ''' </summary>
    Private Sub BuildChartLines()
        Dim cLine As C1.Win.C1Chart.ChartDataSeriesCollection
        cLine = chart.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList

        Dim index As Short
        For index = 0 To 3 - 1
            cLine_I1(index) = cLine(0 + (index * 9))
            cLine_I2(index) = cLine(1 + (index * 9))
            cLine_I3(index) = cLine(2 + (index * 9))
            cLine_V1(index) = cLine(3 + (index * 9))
            cLine_V2(index) = cLine(4 + (index * 9))
            cLine_V3(index) = cLine(5 + (index * 9))
            cLine_V12(index) = cLine(6 + (index * 9))
            cLine_V23(index) = cLine(7 + (index * 9))
            cLine_V13(index) = cLine(8 + (index * 9))
        Next
    End Sub

    ''' <summary>
    ''' Caches legend series 0 to 8 in the same quantity order as the main chart.
    ''' </summary>
    Private Sub BuildChartLegend()
        Dim cLine As C1.Win.C1Chart.ChartDataSeriesCollection
        ChartLegend.Header.Text = MultiLang.Translate("Legend")

        cLine = ChartLegend.ChartGroups(atd.power.Phasor.chGroup_Prm).ChartData.SeriesList

        cLineLegend_I1 = cLine(0)
        cLineLegend_I2 = cLine(1)
        cLineLegend_I3 = cLine(2)
        cLineLegend_V1 = cLine(3)
        cLineLegend_V2 = cLine(4)
        cLineLegend_V3 = cLine(5)
        cLineLegend_V12 = cLine(6)
        cLineLegend_V23 = cLine(7)
        cLineLegend_V13 = cLine(8)
    End Sub

    ''' <summary>
    ''' Caches the main chart's first nine labels; the chart must hold at least nine.
    ''' </summary>
    Private Sub BuildChartLabels()
        Dim cLabel As C1.Win.C1Chart.ChartLabels

        cLabel = chart.ChartLabels
        cLabel_I1 = cLabel(0)
        cLabel_I2 = cLabel(1)
        cLabel_I3 = cLabel(2)
        cLabel_V1 = cLabel(3)
        cLabel_V2 = cLabel(4)
        cLabel_V3 = cLabel(5)
        cLabel_V12 = cLabel(6)
        cLabel_V23 = cLabel(7)
        cLabel_V13 = cLabel(8)

    End Sub

    ''' <summary>
    ''' Starts as Minimized, so the first Resize that reports another state only records it. Saving
    ''' needs a Normal-to-Maximized change and restoring needs Maximized-to-Normal.
    ''' </summary>
    Dim LastWindowState As FormWindowState = FormWindowState.Minimized
    Private prevXMajor As Double
    Private prevXMinor As Double
    Private prevYMajor As Double
    Private prevYMinor As Double
    Private prevY2Major As Double
    Private prevY2Minor As Double

    ''' <summary>
    ''' Acts only when the window state changes; resizes within the same state do nothing. Normal to
    ''' Maximized saves the major and minor units of all three axes, and Maximized to Normal writes
    ''' them back and turns the axes to automatic again. Changes to or from Minimized only update
    ''' LastWindowState.
    ''' </summary>
    Private Sub FormPowerPhasor_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize

        If Me.WindowState <> LastWindowState Then
            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                ' if the chart axes are set to auto, then these properties will
                ' not return the correct values when the form is resized...  
                If Not Me.chart Is Nothing Then
                    prevXMajor = Me.chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = Me.chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = Me.chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = Me.chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = Me.chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = Me.chart.ChartArea.AxisY2.UnitMinor
                End If
            End If

            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                ' if the chart axes are set to auto, then setting these properties
                ' will throw an exception.  
                ' This will disable the auto scaling, even when the Form is maximized.
                If Not Me.chart Is Nothing Then
                    Me.chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    Me.chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    Me.chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    Me.chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    Me.chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    Me.chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                    ' workaround
                    Me.chart.ChartArea.AxisX.AutoMajor = True
                    Me.chart.ChartArea.AxisX.AutoMinor = True
                    Me.chart.ChartArea.AxisX.AutoOrigin = True
                    Me.chart.ChartArea.AxisY.AutoMajor = True
                    Me.chart.ChartArea.AxisY.AutoMinor = True
                    Me.chart.ChartArea.AxisY.AutoOrigin = True
                    Me.chart.ChartArea.AxisY2.AutoMajor = True
                    Me.chart.ChartArea.AxisY2.AutoMinor = True
                    Me.chart.ChartArea.AxisY2.AutoOrigin = True

                    Me.Update()
                    Me.Refresh()
                End If
            End If

            LastWindowState = Me.WindowState
        End If
    End Sub
End Class
