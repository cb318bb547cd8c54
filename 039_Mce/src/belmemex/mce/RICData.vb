' Shows one test's phase-to-phase inductance readings for an asset section as an XY chart and a
' polar chart, with scalar averages, deviation figures and a nameplate grid beside them.
' FormInitialize does the setup in a fixed order: it reads scalar values into labels, loads the
' overrange limits, builds the gap-filled _rawData and compact _rawData2 arrays, computes the
' standard deviation from _rawData2 and passes it to chart initialization. Afterwards, the menu
' items, the three phase checkboxes and the resize handler change series visibility, splitter
' position and axis units through shared handle fields. Export paths read back what the charts and
' labels hold: an image file, a print, an Excel sheet, report tables in _ricChartDS and
' drag-and-drop codes.
Imports System.Math
Imports System.ComponentModel
Imports C1.Win.C1Chart
Imports belmemex
Imports belmemex.util
Imports belmemex.util.selection
Imports belmemex.data
Imports belmemex.util.controls
Imports belmemex.util.methodInterfaces


Namespace belmemex.mce
Partial Public Class RICData

    ''' <summary>
    ''' Declared WithEvents so that handlers in the partial class can attach to it through Handles
    ''' clauses.
    ''' </summary>
    Public WithEvents ConditionCodeMenu As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Gap-filled grid: the first index picks the quantity, and the second index is the slot
    ''' number, position divided by the increment. Every slot that has no sample, or whose sample
    ''' was over range, holds -1. It starts as a 4x1 placeholder and is redimensioned each time
    ''' setGlobalRawData runs.
    ''' </summary>
    Private _rawData(,) As Single = New Single(3, 0) {}
    ''' <summary>
    ''' Compact copy of every sample in arrival order, over-range samples included; the standard
    ''' deviation is computed from this array, not from _rawData.
    ''' </summary>
    Private _rawData2(,) As Single = New Single(3, 0) {}
    ''' <summary>
    ''' Upper limit for phase 1-2 readings. It is only consulted when _overRangeExists_Ind12 is
    ''' True, because the value is left untouched when no limit row is found.
    ''' </summary>
    Private _overRangeVal_Ind12 As Single
    Private _overRangeExists_Ind12 As Boolean
    ''' <summary>
    ''' Same pairing of limit and flag for phase 1-3.
    ''' </summary>
    Private _overRangeVal_Ind13 As Single
    Private _overRangeExists_Ind13 As Boolean
    ''' <summary>
    ''' Same pairing for phase 2-3; here the flag is named _overExists_Ind23.
    ''' </summary>
    Private _overRangeVal_Ind23 As Single
    Private _overExists_Ind23 As Boolean

    ''' <summary>
    ''' Three-slot graph description; ShowXYPlotMenu_Click reapplies series visibility only when
    ''' slot 2 holds the text PhToPh.
    ''' </summary>
    Private _graphInfoXY(2) As String
    Private _graphInfoP(2) As String
    Private _grpMain As Integer = 0
    ''' <summary>
    ''' Chart group indexes shared by ChartXY and ChartLegend: group 0 carries the three inductance
    ''' lines and the two deviation lines, and group 1 carries the imbalance line.
    ''' </summary>
    Private _chartGroupPrm As Integer = 0
    Private _chartGroupSec As Integer = 1
    ''UI_group
    Private _menuBar As MenuStrip = New MenuStrip()
    '' Menu items shared across multiple menus

    Private _showPhToPhInductanceMenu As ToolStripMenuItem
    ''' <summary>
    ''' These menu items are kept as fields because click handlers, calcChartWidth, UpdateGraphInfo
    ''' and the drag handlers read their Checked state later.
    ''' </summary>
    Private _showIndImbalanceMenu As ToolStripMenuItem
    Private _showXYPlotMenu As ToolStripMenuItem
    Private _showPolarMenu As ToolStripMenuItem
    Private _showPatternsMenu As ToolStripMenuItem
    Private _showMarkersMenu As ToolStripMenuItem
    Private _showStdDeviationMenu As ToolStripMenuItem
    ''' <summary>
    ''' Per-phase series handles. Each phase has one series in the XY chart, one in the polar chart
    ''' and one in the legend chart, and the matching SetSeries method switches all three together.
    ''' </summary>
    Private _cLineXYInd_12, _cLineXYInd_13, _cLineXYInd_23 As C1.Win.C1Chart.ChartDataSeries
    Private _cLinePolarInd_12, _cLinePolarInd_13, _cLinePolarInd_23 As C1.Win.C1Chart.ChartDataSeries
    Private _cLinelegendInd_12 As C1.Win.C1Chart.ChartDataSeries
    Private _cLineLegendInd_13 As C1.Win.C1Chart.ChartDataSeries
    Private _cLineLegendInd_23 As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Handles to the two deviation lines in each chart; SetStdDev shows or excludes all six of
    ''' them together.
    ''' </summary>
    Private _cLineXY3StdDev, _cLineXY4StdDev As C1.Win.C1Chart.ChartDataSeries
    Private _cLinePolar3StdDev, _cLinePolar4StdDev As C1.Win.C1Chart.ChartDataSeries
    Private _cLineLegend3StdDev, _cLineLegend4StdDev As C1.Win.C1Chart.ChartDataSeries
    Private _cLineLegendIndImbalance As C1.Win.C1Chart.ChartDataSeries
    ''' <summary>
    ''' Built in FormInitialize through _charting.CreateChartDataSet; AddReportInfo, AddGraphInfo
    ''' and UpdateGraphInfo look up their tables in it.
    ''' </summary>
    Private _ricChartDS As DataSet
    ''' <summary>
    ''' 1 selects the Data History title wording and any other value gives Test Results; the value
    ''' is kept so updateAssetInfo can rebuild the same title.
    ''' </summary>
    Private _mode As Byte = 1

    ''' <summary>
    ''' Axis units of ChartPolar, saved when the window goes from Normal to Maximized and written
    ''' back on the reverse change.
    ''' </summary>
    Private prevXMajor As Double = 0, prevXMinor As Double = 0, prevYMajor As Double = 0, prevYMinor As Double = 0, prevY2Major As Double = 0, prevY2Minor As Double = 0
    ''' <summary>
    ''' Same saved axis units for ChartXY, handled in the same transitions.
    ''' </summary>
    Private prevXMajorChartXY As Double = 0, prevXMinorChartXY As Double = 0, prevYMajorChartXY As Double = 0, prevYMinorChartXY As Double = 0, prevY2MajorChartXY As Double = 0, prevY2MinorChartXY As Double = 0
    ''' <summary>
    ''' Starts as Minimized, so the first change seen from that state neither saves nor restores
    ''' axis units and only records the real state.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized

    ''' <summary>
    ''' Designer controls exist only after InitializeComponent, so FormInitialize has to be called
    ''' after construction and does not run from here.
    ''' </summary>
    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns False, after showing a message, when there is no raw data or when any step throws.
    ''' On success the labels, nameplate grid, charts and chart dataset are populated. mode is
    ''' stored in _mode and only changes the title wording.
    ''' </summary>
    Public Function FormInitialize(ByVal mode As Byte) As Boolean
        FormInitialize = True
        Dim msg As String = ""
        Dim DeviationFactor As Single
        Dim Average As Single
        Dim AlertLimits As Integer = 0

        Dim AnyRowIsOver As Boolean = False
        Dim DeviationFactorAlarmStatus, DeviationFactorDP As Integer
        Dim AverageAlarmStatus, AverageDP As Integer
        Dim Eccen As Boolean, LIR As Boolean


        ' Every step below sits in one Try. A Select that finds no row throws when index 0 is
        ' read, and that exception lands in the Catch, which reports the error and returns False.
        Try
            ' Runs before any of the datasets below are read.
            setglobalProperties()


            '**************************************************
            ''check raw data
            '**************************************************
            If _testDataDS.Tables("q_belmemex_test_raw_data").Rows.Count <= 0 Then
                ' An empty raw data table stops here, before the title, menus or charts are built.
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Raw Data not available"), Global.belmemex.util.MultiLang.Translate("RIC Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            _mode = mode
            If mode = 1 Then
                Me.Text = MultiLang.TranslateFormat("Data History | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)
            Else
                Me.Text = MultiLang.TranslateFormat("Test Results | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)
            End If
            ' Fetched now but only used later, to build the nameplate panel.
            Dim ric_ds As DataSet = MyBase.PdO.getBelmeMexAssetSummaryList(_assetSiteId, _assetUUID)
            ''setup graph info
            initMenu()
            ''set motor/section frequency info

            Dim datarows() As DataRow = _testDataDS.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 91")
            ' The first type-91 row gives the position step. It is shown as the increment and also
            ' maps raw samples onto slots in setGlobalRawData. If no row matches, this line
            ' throws.
            Dim increment As Single = CSng(datarows(0)("data_value"))
            datarows = _testDataDS.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 32")
            ' Type 32 is shown as the frequency; setOverrangeGlobalProperties selects the same row
            ' and uses it as the reference value in its overrange lookup.
            Dim Freq As Single = CSng(datarows(0)("data_value"))

            lblValMotSect.Text = _belmemexAssetSectionName
            lblValIncr.Text = increment.ToString(ClsUtil.BuildDecimalFormatString(2))
            lblValFreq.Text = Freq.ToString

            '****************************************************************************************************
            ' Scalar Data
            '****************************************************************************************************
            '' add warning/alarm labels and textbox display
            Call getTestScalarDataValues(DeviationFactorAlarmStatus, DeviationFactor, DeviationFactorDP,
                AverageAlarmStatus, Average, AverageDP, LIR, Eccen)

            ' Uses the two booleans that getTestScalarDataValues just filled, so it must come
            ' after that call.
            Call LocalLIREccenCheck(LIR, Eccen)

            ' Status 0 prints the plain value with its stored number of decimals. A nonzero status
            ' hands formatting to AddAlertAlarm, and the label then shows whatever msg holds
            ' afterwards.
            If DeviationFactorAlarmStatus = 0 Then
                msg = DeviationFactor.ToString(ClsUtil.BuildDecimalFormatString(DeviationFactorDP))
            Else
                Call AddAlertAlarm(DeviationFactor, msg, AlertLimits, DeviationFactor, 25, DeviationFactorAlarmStatus, "q_belmemex_test_scalar_data")
            End If
            lblValDevFact.Text = msg

            ' Same choice for the average, with 7 as the id passed to AddAlertAlarm.
            If AverageAlarmStatus = 0 Then
                msg = Average.ToString(ClsUtil.BuildDecimalFormatString(AverageDP))
            Else
                Call AddAlertAlarm(Average, msg, AlertLimits, Average, 7, AverageAlarmStatus, "q_belmemex_test_scalar_data")
            End If
            lblValAverage.Text = msg

            '****************************************************************************************************
            ' Deal with graphing overrange
            ' 1. Need to get overrange values from the overrange list. This will get us the overrange values for 12, 13 and 23.
            ' 2. Then we will need to go throught the data set for each of the phases and remove any lines over the overrange limit.
            ' 3. Keep track if any line has been modified to remove an overrange point. Will need to display and overrange label if there has been anything changed by the overrange.
            '****************************************************************************************************
            Call setOverrangeGlobalProperties()
            ' The limits must be loaded first, because setGlobalRawData asks
            ' DoesRowContainOutOfRange about every sample, and that reads the flags and values set
            ' just above. AnyRowIsOver comes back True if at least one sample was blanked.
            Call setGlobalRawData(increment, AnyRowIsOver)


            ''******************************************************************************************************
            '' code to process standard deviation
            Dim r As Double, std As Double

            '┴ Get the respective standard vector for this part of the Ind1-2 display                                      
            '┴ calculate standard deviation on this (test 47 INDUCTANCE_12 vector rawdata(0,i))            
            ClsCalc.CalcStdDev(_rawData2, r, std, 3, 0, 0)


            ''  Look for over range and update scalar 

            If AnyRowIsOver Then
                ' std comes from CalcStdDev over _rawData2, so samples blanked in _rawData still
                ' count. If any sample was blanked, the std label is formatted through
                ' AddAlertAlarm using the deviation factor's status and id 25. Otherwise it is
                ' shown with two decimals, for example 0.12345 becomes 0.12.
                Call AddAlertAlarm(std, msg, AlertLimits, DeviationFactor, 25, DeviationFactorAlarmStatus, "q_belmemex_test_scalar_data")
            Else
                msg = std.ToString("F2")
            End If

            lblValStd.Text = msg

            ' Runs before the checkboxes are set below, because their CheckedChanged handlers
            ' write to the series handle fields.
            initializeChartData(increment, r, std)

            ' Builds the nameplate grid from the asset summary dataset fetched earlier.
            Dim nameplatePanel As Panel = Global.belmemex.util.Spreads.CreateNamePlatePanel(Me.UI, ric_ds, True, False, True, Nothing, True, Nothing)

            ' Item 0 of the returned panel is taken to be the spread grid; the cast throws if the
            ' panel holds something else there.
            _gridNamePlate = CType(nameplatePanel.Controls.Item(0), FarPoint.Win.Spread.FpSpread)

            PanelNamePlate.Controls.Add(nameplatePanel)
            nameplatePanel.Dock = DockStyle.Fill


            ConditionCodeControl1.Initialize(Me.References, Me.References.ActiveAsset, Nothing)


            '' createChartDataSet
            _ricChartDS = New DataSet("RIC")
            ' AddReportInfo, AddGraphInfo and UpdateGraphInfo read their tables from the dataset
            ' built here, so they only work after this call.
            _charting.CreateChartDataSet(_ricChartDS)
            Try
                ' Setting Checked raises CheckedChanged only when the value actually changes, and
                ' that runs SetSeries12, 13 and 23. Any exception from those handlers is ignored,
                ' so initialization can still return True.
                chk12.Checked = True
                chk13.Checked = True
                chk23.Checked = True
            Catch ex As Exception
            End Try

            Return True
        Catch ex As Exception
            ' The debug display gets the exception details; the user only sees the translated
            ' message.
            Call Debug.DisplayError(ex, "")
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Error in initalizing form"), Global.belmemex.util.MultiLang.Translate("RIC Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            FormInitialize = False
        End Try

    End Function
    ''' <summary>
    ''' Builds the File, Edit and Graph Option menus on _menuBar and installs the strip as the
    ''' form's main menu. Phase-to-phase and XY start checked and polar starts unchecked, which
    ''' calcChartWidth turns into a full-width XY chart. Items whose state is read elsewhere are
    ''' stored in fields; the rest are locals wired to their click handlers here.
    ''' </summary>
    Private Sub initMenu()

        '****************************************************************************************************
        ' File Menu
        '****************************************************************************************************
        Dim fileMenu As ToolStripMenuItem
        ' The leading & makes the F of File the keyboard mnemonic for this menu.
        fileMenu = _menuBar.Items.Add("&" & Global.belmemex.util.MultiLang.Translate("File"))

        Dim saveBitmapMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        Dim printPreviewMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim printMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim saveAsExcelMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)
        ' Ctrl+X closes the form through exitMenu_Click.
        Dim exitMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Exit"), Nothing, AddressOf exitMenu_Click, Keys.Control Or Keys.X)

        fileMenu.DropDownItems.Add(saveBitmapMenu)
        fileMenu.DropDownItems.Add(printPreviewMenu)
        fileMenu.DropDownItems.Add(printMenu)
        fileMenu.DropDownItems.Add(New ToolStripSeparator())
        fileMenu.DropDownItems.Add(saveAsExcelMenu)
        fileMenu.DropDownItems.Add(New ToolStripSeparator())
        fileMenu.DropDownItems.Add(exitMenu)

        '****************************************************************************************************
        ' Edit Menu
        '****************************************************************************************************
        Dim editMenu As ToolStripMenuItem
        editMenu = _menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("Edit"))

        '****************************************************************************************************
        ' Graph Option Menu
        '****************************************************************************************************
        Dim graphOptionMenu As ToolStripMenuItem
        graphOptionMenu = _menuBar.Items.Add(Global.belmemex.util.MultiLang.Translate("Graph Option"))

        ' UpdateGraphInfo and the drag handlers test the imbalance item first, so its Checked
        ' state wins when both of these items are checked.
        _showPhToPhInductanceMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Show Phase To Phase Inductance"), Nothing, AddressOf showPhToPhInductanceMenu_Click)
        _showIndImbalanceMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Show Inductance Imbalance"), Nothing, AddressOf showIndImbalanceMenu_Click)
        With graphOptionMenu.DropDownItems
            .Add(_showPhToPhInductanceMenu)
            .Add(_showIndImbalanceMenu)
            .Add(New ToolStripSeparator())
        End With
        _showPhToPhInductanceMenu.Checked = True

        _showXYPlotMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("show XY Graph"), Nothing, AddressOf ShowXYPlotMenu_Click)
        _showPolarMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("show Polar Graph"), Nothing, AddressOf ShowPolarMenu_Click)
        With graphOptionMenu.DropDownItems
            .Add(_showXYPlotMenu)
            .Add(_showPolarMenu)
            .Add(New ToolStripSeparator())
        End With
        _showXYPlotMenu.Checked = True

        Dim showLineStyleMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Line Style"))
        ' This added item, not the showLineStyleMenu local above, is the parent that receives the
        ' pattern and marker items.
        Dim showLineStyleModeMenuItem As ToolStripMenuItem = graphOptionMenu.DropDownItems.Add(Global.belmemex.util.MultiLang.Translate("Line Style"))

        _showStdDeviationMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Show Std Deviation"), Nothing, AddressOf ShowStdDeviationMenu_Click)
        graphOptionMenu.DropDownItems.Add(_showStdDeviationMenu)

        _showPatternsMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Show Patterns"), Nothing, AddressOf ShowPatternsMenu_Click)
        _showMarkersMenu = New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Show Markers"), Nothing, AddressOf ShowMarkersMenu_Click)
        With showLineStyleModeMenuItem
            .DropDownItems.Add(_showPatternsMenu)
            .DropDownItems.Add(_showMarkersMenu)
        End With

        ' Compose Message is the only item on the Edit menu.
        Dim composeMsgMenu As New ToolStripMenuItem(Global.belmemex.util.MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click)
        editMenu.DropDownItems.Add(composeMsgMenu)

        ' Setting MainMenuStrip makes this strip the form's main menu for keyboard activation and
        ' menu merging.
        Me.Controls.Add(_menuBar)
        MainMenuStrip = _menuBar
    End Sub
    ''' <summary>
    ''' Puts a header on both charts only for the duration of the save, so the saved images carry
    ''' the test and asset text. The headers are hidden again on both success and failure.
    ''' </summary>
    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim assetSummary As String = Me.Text
            ' A title such as "Test Results | Name (Asset - Date)" splits into two parts and
            ' leaves "Name (Asset - Date)" as the header; a title with any other number of bars is
            ' used whole.
            Dim strArr() As String = assetSummary.Split("|"c)
            If strArr.Length = 2 Then
                assetSummary = strArr(1).Trim
            End If
            ChartPolar.Header.Text = assetSummary
            ChartPolar.Header.Visible = True
            ChartXY.Header.Text = assetSummary
            ChartXY.Header.Visible = True
            ' Both charts go through one save dialog; the polar image is passed with the _Polar
            ' suffix.
            _charting.saveChartToFileDialog(ChartXY, assetSummary, ChartPolar, "_Polar")
            ChartPolar.Header.Visible = False
            ChartXY.Header.Visible = False
        Catch ex As Exception
            ChartPolar.Header.Visible = False
            ChartXY.Header.Visible = False
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while attempting to save the graph image"), Global.belmemex.util.MultiLang.Translate("RIC Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Both print items share print; only the preview item passes True.
    ''' </summary>
    Private Sub printMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call print(True)
    End Sub
    ''' <summary>
    ''' Writes the summary labels, the nameplate values and every plotted point to a new
    ''' single-sheet workbook at the chosen path. Nothing is written when the dialog is cancelled.
    ''' </summary>
    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim dlg As New SaveFileDialog
        Dim row As Integer

        dlg.DefaultExt = "xls"
        dlg.CheckFileExists = False

        dlg.InitialDirectory = Me.UI.GetFileSaveLocation()
        dlg.Filter = ("XLS files (*.xls)|*.xls|" & "All files (*.*)|*.*")
        dlg.Title = Global.belmemex.util.MultiLang.Translate("Save Data")
        ' The default file name is data_ followed by the current time from year down to seconds.
        dlg.FileName = "data_" & Format(Now, "yyyyMMddHHmmss") & ".xls"
        If dlg.ShowDialog() = DialogResult.OK Then
            Me.UI.UpdateDefaultSaveLocation(dlg.FileName)

            Dim fpSpread2 As FarPoint.Win.Spread.FpSpread = New FarPoint.Win.Spread.FpSpread
            Dim spreadSheet2 As FarPoint.Win.Spread.SheetView = New FarPoint.Win.Spread.SheetView
            Dim myFieldNumText As New FarPoint.Win.Spread.CellType.NumberCellType()

            ' Numeric cells in the data table use a comma as decimal separator and three decimal
            ' places.
            myFieldNumText.DecimalSeparator = ","
            myFieldNumText.DecimalPlaces = 3
            myFieldNumText.LeadingZero = FarPoint.Win.Spread.CellType.LeadingZero.UseRegional

            ' write data to spreadsheet
            spreadSheet2.Cells(0, 0).Value = Global.belmemex.util.MultiLang.Translate("Motor Section")
            ' Rows 0 to 8 of columns 0 and 1 copy the label texts as displayed, so their alarm
            ' wording and rounding carry into the file.
            spreadSheet2.Cells(0, 1).Value = lblValMotSect.Text

            spreadSheet2.Cells(1, 0).Value = Global.belmemex.util.MultiLang.Translate("Increment")
            spreadSheet2.Cells(1, 1).Value = lblValIncr.Text

            spreadSheet2.Cells(2, 0).Value = Global.belmemex.util.MultiLang.Translate("Frequency (Hz)")
            spreadSheet2.Cells(2, 1).Value = lblValFreq.Text

            spreadSheet2.Cells(3, 0).Value = Global.belmemex.util.MultiLang.Translate("Res 1-2 (Ohms)")
            spreadSheet2.Cells(3, 1).Value = lblValRes12.Text

            spreadSheet2.Cells(4, 0).Value = Global.belmemex.util.MultiLang.Translate("Res 3-1 (Ohms)")
            spreadSheet2.Cells(4, 1).Value = lblValRes13.Text

            spreadSheet2.Cells(5, 0).Value = Global.belmemex.util.MultiLang.Translate("Res 2-3 (Ohms)")
            spreadSheet2.Cells(5, 1).Value = lblValRes23.Text

            spreadSheet2.Cells(6, 0).Value = Global.belmemex.util.MultiLang.Translate("Average")
            spreadSheet2.Cells(6, 1).Value = lblValAverage.Text

            spreadSheet2.Cells(7, 0).Value = Global.belmemex.util.MultiLang.Translate("Std. Deviation")
            spreadSheet2.Cells(7, 1).Value = lblValStd.Text

            spreadSheet2.Cells(8, 0).Value = Global.belmemex.util.MultiLang.Translate("Deviation Factor")
            spreadSheet2.Cells(8, 1).Value = lblValDevFact.Text

            ' Nameplate values go into columns 3 and 4, beside the summary block.
            Dim columnIndex As Integer = 3
            Dim nameplateDS As DataSet = MyBase.PdO.getBelmeMexAssetSummaryList(_assetSiteId, _assetUUID)

            ' Any failure in this block, such as a missing asset row, is ignored and the sheet is
            ' saved without nameplate data; row then keeps its default 0.
            Try
                If nameplateDS.Tables.Contains("q_belmemex_as_sum") Then
                    ' get asset type from...
                    Dim belmemexAsTypeId As Integer
                    Dim asset_ds As DataSet

                    asset_ds = MyBase.PdO.getAssetsList("", _assetUUID)

                    ' Only the first asset row is read. Its type id picks the Type caption in the
                    ' Select Case, and ids outside 1 to 8 give N/A.
                    belmemexAsTypeId = CType(asset_ds.Tables("asset").Rows(0)("belmemex_as_type_id"), Integer)
                    Dim asTypeCode As String

                    spreadSheet2.Models.Span.Add(0, columnIndex, 1, 2)
                    spreadSheet2.Cells(0, columnIndex).Value = Global.belmemex.util.MultiLang.Translate("NamePlate Information")
                    spreadSheet2.Cells(0, columnIndex).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

                    spreadSheet2.Cells(1, columnIndex).Value = Global.belmemex.util.MultiLang.Translate("Type")
                    Select Case belmemexAsTypeId
                        Case 1
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("AC Mtr.")
                        Case 2
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("Sync Mtr.")
                        Case 3
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("Wound Mtr.")
                        Case 4
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("DC Mtr.")
                        Case 5
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("AC Gen.")
                        Case 6
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("Sync Gen.")
                        Case 7
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("Wound Gen.")
                        Case 8
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("DC Gen.")
                        Case Else
                            asTypeCode = Global.belmemex.util.MultiLang.Translate("N/A")

                    End Select
                    spreadSheet2.Cells(1, columnIndex + 1).Value = asTypeCode
                    spreadSheet2.Cells(1, columnIndex).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    spreadSheet2.Cells(1, columnIndex + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    ' Nameplate rows start under the Type row and advance by one for each summary
                    ' row.
                    row = 2
                    For Each drData As DataRow In nameplateDS.Tables.Item("q_belmemex_as_sum").Rows
                        spreadSheet2.Cells(row, columnIndex).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                        spreadSheet2.Cells(row, columnIndex + 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                        spreadSheet2.Cells(row, columnIndex).Value = drData.Item("belmemex_point_name_abbr").ToString
                        spreadSheet2.Cells(row, columnIndex + 1).Value = drData.Item("data_value").ToString
                        row += 1
                    Next
                    row += 1
                End If
            Catch ex As Exception

            End Try

            ' Puts the data table below whichever block is longer. With no nameplate data, row is
            ' 0 and the header lands on row 9. With 10 nameplate rows, row leaves the block at 13
            ' (12 plus the extra 1), so the header goes to row 14.
            row = Math.Max(row + 1, 9)

            ' column name text
            spreadSheet2.Cells(row, 0).Value = Global.belmemex.util.MultiLang.Translate("Degrees")

            spreadSheet2.Cells(row, 1).Value = Global.belmemex.util.MultiLang.Translate("Ind 1-2 (mH)")
            spreadSheet2.Cells(row, 2).Value = Global.belmemex.util.MultiLang.Translate("Ind 3-1 (mH)")
            spreadSheet2.Cells(row, 3).Value = Global.belmemex.util.MultiLang.Translate("Ind 2-3 (mH)")
            spreadSheet2.Cells(row, 4).Value = Global.belmemex.util.MultiLang.Translate("% Imbal")
            row += 1

            Dim col As Integer
            Dim fNum As Integer

            Try
                ' The point count comes from group 0, series 0, and the other columns are read at
                ' the same index. If a series is shorter, reading it throws, and the empty Catch
                ' keeps only the rows written so far.
                For fNum = 0 To ChartXY.ChartGroups.Group0.ChartData(0).Length - 1

                    spreadSheet2.Cells(row, 0).Value = ChartXY.ChartGroups.Group0.ChartData(0).X(fNum)
                    spreadSheet2.Cells(row, 1).Value = ChartXY.ChartGroups(0).ChartData.SeriesList(0).Y(fNum)
                    spreadSheet2.Cells(row, 1).CellType = myFieldNumText

                    spreadSheet2.Cells(row, 2).Value = ChartXY.ChartGroups(0).ChartData.SeriesList(1).Y(fNum)
                    spreadSheet2.Cells(row, 2).CellType = myFieldNumText

                    spreadSheet2.Cells(row, 3).Value = ChartXY.ChartGroups(0).ChartData.SeriesList(2).Y(fNum)
                    spreadSheet2.Cells(row, 3).CellType = myFieldNumText

                    ' Column 4 is read from chart group 1, the imbalance group.
                    spreadSheet2.Cells(row, 4).Value = ChartXY.ChartGroups(1).ChartData.SeriesList(0).Y(fNum)
                    spreadSheet2.Cells(row, 4).CellType = myFieldNumText

                    row += 1
                Next
            Catch ex As Exception
            End Try
            ' add sheet to workbook object
            spreadSheet2.SheetName = Me.Text
            ' The sheet takes the whole window title as its name. Every column is then set to the
            ' single widest preferred width found here; if measuring throws, the widest value seen
            ' so far is used.
            Dim w As Integer = 0
            Try
                For col = 0 To spreadSheet2.ColumnCount - 1
                    If w < spreadSheet2.Columns(col).GetPreferredWidth() Then
                        w = spreadSheet2.Columns(col).GetPreferredWidth
                    End If
                Next
            Catch ex As Exception
                w = w
            End Try
            For col = 0 To spreadSheet2.ColumnCount - 1
                spreadSheet2.Columns(col).Width = w
            Next
            spreadSheet2.Protect = False
            fpSpread2.Sheets.Add(spreadSheet2)

            ' SaveExcel reporting False is shown to the user; exceptions from the save are not
            ' caught in this method.
            If Not fpSpread2.SaveExcel(dlg.FileName) Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If

        End If
    End Sub
    Private Sub exitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds a diagnostic message request from this form's asset, section and test fields, with
    ''' message type 1, and passes it to the component looked up by the name Messaging.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim deliveryObject As Object
        Dim composeMsg As New methodInterfaceObjects.composeDiagnosticMsg
        Try
            deliveryObject = MyBase.UI.getComponentRef("Messaging")
            With composeMsg
                .AssetOrgSite = _assetSiteId
                .MsgTypeId = 1
                .BelmemexAssetSectionId = _belmemexAssetSectionId
                .TestTypeID = _testTypeId
                .AssetName = _assetName
                .AssetUUID = _assetUUID
            End With
            ' Late-bound call. Any failure getting or calling the Messaging component is
            ' reported, and nothing is composed.
            deliveryObject.methodInterface("composeDiagnosticMsg", composeMsg)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' The item is toggled first, so that SetStdDev reads the new Checked state.
    ''' </summary>
    Private Sub ShowStdDeviationMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(_showStdDeviationMenu)
        SetStdDev()
    End Sub
    ''' <summary>
    ''' Toggles the item, reapplies series visibility when slot 2 of _graphInfoXY reads PhToPh,
    ''' redoes the X zoom from cboScale and the slider, recomputes the splitter, and finally shows
    ''' or hides ChartXY. calcChartWidth already sees the toggled Checked value.
    ''' </summary>
    Private Sub ShowXYPlotMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(_showXYPlotMenu)
        If _graphInfoXY(2) = "PhToPh" Then
            SetSeries12()
            SetSeries13()
            SetSeries23()
            SetStdDev()
        End If
        _charting.chartzoom(ChartXY.ChartArea.AxisX, ChartXY.ChartGroups(0), cboScale.SelectedIndex, GraphSlider)
        calcChartWidth()
        If _showXYPlotMenu.Checked Then
            ChartXY.Visible = True
        Else
            ChartXY.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Toggles the polar chart, then recomputes the splitter from the new state.
    ''' </summary>
    Private Sub ShowPolarMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        changeMenuButtonCheck(_showPolarMenu)

        If _showPolarMenu.Checked Then
            ChartPolar.Visible = True
        Else
            ChartPolar.Visible = False
        End If
        calcChartWidth()
    End Sub

    ''' <summary>
    ''' Marks Mce.name as the active selection group before the base focus handling runs.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        Me.UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub

    ''' <summary>
    ''' Closing is cancelled when HandleMessageBoxSaved returns False.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not (HandleMessageBoxSaved()) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Looks up one upper overrange limit per phase in overrange_list. Each lookup is keyed by
    ''' tester type, the phase's mloc type (38, 119 and 120 for 1-2, 1-3 and 2-3), the type-32 value
    ''' as ref_value, and boundary U. A phase with no matching row gets its flag cleared and is
    ''' never treated as over range; when several rows match, only the first row's ovr_value is
    ''' used.
    ''' </summary>
    Private Sub setOverrangeGlobalProperties()
        Dim tempRows() As DataRow
        Dim ddString As String
        Dim overRangeVal As Single

        tempRows = _testDataDS.Tables("q_belmemex_test_event_num_data").Select("belmemex_mloc_type_id = 32")
        overRangeVal = CType(tempRows(0)("data_value"), Single)

        ' Every value in the filter is quoted, so the comparison is made against the text form of
        ' each value.
        ddString = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}' And belmemex_mloc_type_id = '{1}' And ref_value = '{2}' And boundary = '{3}'", GetBelmemexTechTypeId.CurrentTester(), 38, overRangeVal, "U")
        tempRows = _overRangeDataSet.Tables("overrange_list").Select(ddString)

        If tempRows.Length > 0 Then
            _overRangeExists_Ind12 = True
            _overRangeVal_Ind12 = CType(tempRows(0)("ovr_value"), Single)
        Else
            _overRangeExists_Ind12 = False
        End If

        ddString = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}' And belmemex_mloc_type_id = '{1}' And ref_value = '{2}' And boundary = '{3}'", GetBelmemexTechTypeId.CurrentTester(), 119, overRangeVal, "U")
        tempRows = _overRangeDataSet.Tables("overrange_list").Select(ddString)

        If tempRows.Length > 0 Then
            _overRangeExists_Ind13 = True
            _overRangeVal_Ind13 = CType(tempRows(0)("ovr_value"), Single)
        Else
            _overRangeExists_Ind13 = False
        End If

        ddString = String.Format("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '{0}' And belmemex_mloc_type_id = '{1}' And ref_value='{2}' And boundary = '{3}'", GetBelmemexTechTypeId.CurrentTester(), 120, overRangeVal, "U")
        tempRows = _overRangeDataSet.Tables("overrange_list").Select(ddString)

        If tempRows.Length > 0 Then
            _overExists_Ind23 = True
            _overRangeVal_Ind23 = CType(tempRows(0)("ovr_value"), Single)
        Else
            _overExists_Ind23 = False
        End If

    End Sub
    ''' <summary>
    ''' Maps the sparse sample list onto a grid of evenly spaced slots. Sample positions come from
    ''' the type-191 array, and a sample lands in slot i when its position divided by Increment,
    ''' rounded to four places, equals i. arrRowCnt consumes the samples in order, so positions must
    ''' ascend; slots without a sample get -1 in all four rows.
    ''' </summary>
    Private Sub setGlobalRawData(ByVal Increment As Single, ByRef AnyRowIsOver As Boolean)
        Dim RICResPhase12() As Single, RICResPhase13() As Single, RICResPhase23() As Single, RICLen() As Single, RICIncrement() As Single
        Dim tempArrNum As Long
        Dim tempRows() As DataRow
        Dim currentLen As Double
        Dim arrRowCnt As Integer = 0
        Dim arrRowOut As Boolean = False
        Dim rowTest As Single
        Dim rowIsOut As Boolean
        AnyRowIsOver = False

        tempRows = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 46")
        RICResPhase12 = CType(tempRows(0)("raw_data"), Single())

        tempRows = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 48")
        RICResPhase13 = CType(tempRows(0)("raw_data"), Single())

        tempRows = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 47")
        RICResPhase23 = CType(tempRows(0)("raw_data"), Single())

        tempRows = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 49")
        RICLen = CType(tempRows(0)("raw_data"), Single())

        ' Get Increment
        tempRows = _testDataDS.Tables("q_belmemex_test_raw_data").Select("ml_type_code = 191")
        RICIncrement = CType(tempRows(0)("raw_data"), Single())

        ' The slot count is the last position over Increment, rounded up. A last position of 6.5
        ' with Increment 2 gives 3.25, so tempArrNum is 4 and slots 0 to 4 exist.
        currentLen = Val(Format(RICIncrement(RICIncrement.Length - 1) / Increment, "#.0000"))
        tempArrNum = CInt(Math.Ceiling(currentLen))

        ' _rawData gets tempArrNum+1 columns; _rawData2 gets one column per sample.
        ReDim _rawData(3, tempArrNum)
        ReDim _rawData2(3, RICIncrement.Length - 1)
        ''0 = ind1-2
        ''1 =  ind1-3
        '    2 = ind2-3
        '    3 = len 

        Dim pos As Single
        Dim rowIsEmpty As Boolean

        ' With Increment 2 and positions 0, 2 and 6, slots 0 and 1 take samples 0 and 1. Slot 2
        ' finds 6/2=3, which is not 2, so it is set to -1 without consuming the sample; slot 3
        ' then takes it. Positions must be whole multiples of Increment to four decimals, because
        ' a position that matches no slot is never consumed and every later slot stays -1.
        For i As Integer = 0 To tempArrNum
            pos = i * Increment
            ' Once all samples are consumed, the remaining slots are filled with -1.
            If RICIncrement.Length <= arrRowCnt Then
                rowIsEmpty = True
            Else
                rowTest = RICIncrement(arrRowCnt)
                rowIsEmpty = False
            End If

            If rowIsEmpty Then
                _rawData(0, i) = -1
                _rawData(1, i) = -1
                _rawData(2, i) = -1
                _rawData(3, i) = -1
            ElseIf Math.Round(rowTest / Increment, 4) = i Then
                ' A sample over any one phase's limit blanks all four rows of its slot, not just
                ' that phase, and sets AnyRowIsOver.
                rowIsOut = DoesRowContainOutOfRange(RICResPhase12(arrRowCnt), RICResPhase13(arrRowCnt), RICResPhase23(arrRowCnt))

                If rowIsOut Then
                    _rawData(0, i) = -1
                    _rawData(1, i) = -1
                    _rawData(2, i) = -1
                    _rawData(3, i) = -1
                    AnyRowIsOver = True
                Else
                    _rawData(0, i) = RICResPhase12(arrRowCnt)
                    _rawData(1, i) = RICResPhase13(arrRowCnt)
                    _rawData(2, i) = RICResPhase23(arrRowCnt)
                    _rawData(3, i) = RICLen(arrRowCnt)
                End If
                ' _rawData2 keeps the sample whether or not its slot was blanked above.
                _rawData2(0, arrRowCnt) = RICResPhase12(arrRowCnt)
                _rawData2(1, arrRowCnt) = RICResPhase13(arrRowCnt)
                _rawData2(2, arrRowCnt) = RICResPhase23(arrRowCnt)
                _rawData2(3, arrRowCnt) = RICLen(arrRowCnt)

                arrRowCnt += 1
            Else
                _rawData(0, i) = -1
                _rawData(1, i) = -1
                _rawData(2, i) = -1
                _rawData(3, i) = -1
            End If
        Next

    End Sub
    ''' <summary>
    ''' Reads the per-phase averages, the deviation factor, the average and the two boolean alarm
    ''' points from the scalar table. Most results come back through ByRef arguments, but the three
    ''' per-phase averages are written straight into lblValRes12/13/23. Each Select takes row 0, so
    ''' a missing type throws.
    ''' </summary>
    Private Sub getTestScalarDataValues(ByRef LCStatus_DevFact As Integer, ByRef DeviationFactor As Single, ByRef DeviationFactorDP As Integer,
                                        ByRef LCStatus_AveInd As Integer, ByRef Average As Single, ByRef AverageDP As Integer, ByRef LIR As Boolean, ByRef Eccen As Boolean)
        Dim Ind1_2_Ave, Ind1_3_Ave, Ind2_3_Ave As Single
        Dim Ind1_2_AveDP, Ind1_3_AveDP, Ind2_3_AveDP As Integer
        Dim MIK_LIR_ALM As Integer = 115        ''This is the point id for the Low Inductance Alarm
        Dim MIK_ECC_ALM As Integer = 114

        Dim ddRows() As DataRow = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & _belmemexMlocTypeIDResPhas12)
        Ind1_2_Ave = CType(ddRows(0)("data_value"), Single)
        Ind1_2_AveDP = CType(ddRows(0)("decimal_point"), Integer)

        ddRows = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & _belmemexMlocTypeIDResPhas13)
        Ind1_3_Ave = CType(ddRows(0)("data_value"), Single)
        Ind1_3_AveDP = CType(ddRows(0)("decimal_point"), Integer)

        ddRows = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & _belmemexMlocTypeIDResPhas23)
        Ind2_3_Ave = CType(ddRows(0)("data_value"), Single)
        Ind2_3_AveDP = CType(ddRows(0)("decimal_point"), Integer)

        ddRows = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = 25")
        DeviationFactor = CType(ddRows(0)("data_value"), Single)
        DeviationFactorDP = CType(ddRows(0)("decimal_point"), Integer)
        LCStatus_DevFact = CType(ddRows(0)("lc_status"), Integer)

        ddRows = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = 7")
        Average = CType(ddRows(0)("data_value"), Single)
        AverageDP = CType(ddRows(0)("decimal_point"), Integer)
        LCStatus_AveInd = CType(ddRows(0)("lc_status"), Integer)

        ddRows = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & MIK_LIR_ALM)
        ' data_value is compared late-bound with 1; any other value, including 0, gives False.
        If ddRows(0)("data_value") = 1 Then
            LIR = True
        Else
            LIR = False
        End If

        ddRows = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = " & MIK_ECC_ALM)
        If ddRows(0)("data_value") = 1 Then
            Eccen = True
        Else
            Eccen = False
        End If

        lblValRes12.Text = Ind1_2_Ave.ToString(ClsUtil.BuildDecimalFormatString(Ind1_2_AveDP))
        lblValRes13.Text = Ind1_3_Ave.ToString(ClsUtil.BuildDecimalFormatString(Ind1_3_AveDP))
        lblValRes23.Text = Ind2_3_Ave.ToString(ClsUtil.BuildDecimalFormatString(Ind2_3_AveDP))
    End Sub
    ''' <summary>
    ''' Returns True when any phase that has a configured limit is at or above it. Equality counts
    ''' as over, so a limit of 50 and a reading of 50.0 is over range. Phases without a limit row
    ''' are skipped.
    ''' </summary>
    Private Function DoesRowContainOutOfRange(ByVal tempRawInd12 As Single, ByVal tempRawInd13 As Single, ByVal tempRawInd23 As Single) As Boolean

        DoesRowContainOutOfRange = False

        If _overRangeExists_Ind12 = True Then
            If tempRawInd12 >= _overRangeVal_Ind12 Then
                DoesRowContainOutOfRange = True
            End If
        End If

        If _overRangeExists_Ind13 = True Then
            If tempRawInd13 >= _overRangeVal_Ind13 Then
                DoesRowContainOutOfRange = True
            End If
        End If


        If _overExists_Ind23 = True Then
            If tempRawInd23 >= _overRangeVal_Ind23 Then
                DoesRowContainOutOfRange = True
            End If
        End If

    End Function
    ''' <summary>
    ''' Ignores notifications for any other asset, because all five identifiers must match. On a
    ''' match, only the name changes, and the title is rebuilt in the same wording FormInitialize
    ''' used for the stored _mode.
    ''' </summary>
    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal dsAsset As DataSet)
        If asset_UUID <> _assetUUID Or asset_org_site <> _assetSiteId Or as_db_id <> _asDBID Or as_db_site <> _asDBSite Or as_type_code <> _asTypeCode Then Exit Sub

        _assetName = dsAsset.Tables("asset").Rows(0)("user_tag_ident")
        If _mode = 1 Then
            Me.Text = MultiLang.TranslateFormat("Data History | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)
        Else
            Me.Text = MultiLang.TranslateFormat("Test Results | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)
        End If

    End Sub
    ''' <summary>
    ''' Shows a warning label when either alarm point is set, and LIR wins when both are. The label
    ''' background comes from the display_color of the reference text row named True, written as
    ''' three comma-separated parts such as 255,0,0. Without that dataset or row, the background is
    ''' left unchanged.
    ''' </summary>
    Private Sub LocalLIREccenCheck(ByVal LIR As Boolean, ByVal Eccen As Boolean)
        Dim textColor As Color = New Color
        Dim rowSelect() As DataRow = Nothing

        If Not _refBelmeMexTestTextDS Is Nothing Then
            If LIR Or Eccen Then
                rowSelect = _refBelmeMexTestTextDS.Tables(0).Select("text_name='True'")

                If rowSelect.Length > 0 Then
                    Dim colorParts() As String = rowSelect(0)("display_color").ToString.Split(","c)
                    ' The three string parts are converted implicitly to red, green and blue, and
                    ' each must lie between 0 and 255.
                    textColor = Color.FromArgb(colorParts(0), colorParts(1), colorParts(2))
                Else
                    rowSelect = Nothing
                End If
            End If
        End If

        If LIR Then
            lblTestError.Visible = True
            lblTestError.Text = MultiLang.Translate("* Possible Low Influence Rotor *")
            If Not rowSelect Is Nothing Then lblTestError.BackColor = textColor
        ElseIf Eccen Then
            lblTestError.Visible = True
            lblTestError.Text = MultiLang.Translate("* Possible Eccentricity Or Concentric Wound Motor *")
            If Not rowSelect Is Nothing Then lblTestError.BackColor = textColor
        Else
            lblTestError.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Flips Checked. The menu items are created without CheckOnClick, so each handler calls this
    ''' itself.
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
    ''' chk12 drives the 1-2 line in both plot charts and its legend entry. When checked, all three
    ''' are shown; when unchecked, the plotted lines are hidden and the legend entry is excluded.
    ''' </summary>
    Private Sub SetSeries12()
        Dim display As SeriesDisplayEnum, legendDisplay As SeriesDisplayEnum
        If chk12.Checked Then
            display = SeriesDisplayEnum.Show
            legendDisplay = SeriesDisplayEnum.Show
        Else
            display = SeriesDisplayEnum.Hidden
            legendDisplay = SeriesDisplayEnum.Exclude
        End If
        _cLineXYInd_12.Display = display
        _cLinePolarInd_12.Display = display
        _cLinelegendInd_12.Display = legendDisplay
    End Sub
    ''' <summary>
    ''' Same as SetSeries12, for chk13 and the 1-3 handles.
    ''' </summary>
    Private Sub SetSeries13()
        Dim display As SeriesDisplayEnum, legendDisplay As SeriesDisplayEnum
        If chk13.Checked Then
            display = SeriesDisplayEnum.Show
            legendDisplay = SeriesDisplayEnum.Show
        Else
            display = SeriesDisplayEnum.Hidden
            legendDisplay = SeriesDisplayEnum.Exclude
        End If
        _cLineXYInd_13.Display = display
        _cLinePolarInd_13.Display = display
        _cLineLegendInd_13.Display = legendDisplay
    End Sub
    ''' <summary>
    ''' Same as SetSeries12, for chk23 and the 2-3 handles.
    ''' </summary>
    Private Sub SetSeries23()
        Dim display As SeriesDisplayEnum, legendDisplay As SeriesDisplayEnum
        If chk23.Checked Then
            display = SeriesDisplayEnum.Show
            legendDisplay = SeriesDisplayEnum.Show
        Else
            display = SeriesDisplayEnum.Hidden
            legendDisplay = SeriesDisplayEnum.Exclude
        End If
        _cLineXYInd_23.Display = display
        _cLinePolarInd_23.Display = display
        _cLineLegendInd_23.Display = legendDisplay
    End Sub
    ''' <summary>
    ''' Both deviation lines in all three charts follow the Show Std Deviation item together; unlike
    ''' the phase lines, the plotted ones are excluded rather than hidden.
    ''' </summary>
    Private Sub SetStdDev()
        Dim display As SeriesDisplayEnum
        If _showStdDeviationMenu.Checked Then
            display = SeriesDisplayEnum.Show
        Else
            display = SeriesDisplayEnum.Exclude
        End If
        _cLineXY3StdDev.Display = display
        _cLineXY4StdDev.Display = display
        _cLinePolar3StdDev.Display = display
        _cLinePolar4StdDev.Display = display
        _cLineLegend3StdDev.Display = display
        _cLineLegend4StdDev.Display = display
    End Sub
    ''' <summary>
    ''' Splits the width left of the nameplate panel between the two charts. With both shown, a form
    ''' width of 1000 and a panel of 200 put the split at 400. XY alone gets the whole 800 and polar
    ''' alone gets 0, with the splitter locked. With neither checked, the split stays where it was.
    ''' </summary>
    Private Sub calcChartWidth()
        Dim PanelWidth As Long

        PanelWidth = Me.Width - PanelNamePlate.Width
        ' Resize can fire before initMenu has added items, while the menu item fields are still
        ' unset, and this line returns early in that case.
        If (_menuBar.Items.Count = 0) Then Exit Sub
        If _showXYPlotMenu.Checked And _showPolarMenu.Checked Then
            ' PanelWidth / 2 is a floating division; it is converted back to Integer on
            ' assignment, with .5 rounded to even.
            GraphSplitter.SplitPosition = PanelWidth / 2
            GraphSplitter.Enabled = True
        ElseIf _showXYPlotMenu.Checked Then
            GraphSplitter.SplitPosition = PanelWidth
            GraphSplitter.Enabled = False
        ElseIf _showPolarMenu.Checked Then
            GraphSplitter.SplitPosition = 0
            GraphSplitter.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Copies line style, symbol style, display, label and legend flag from the five primary-group
    ''' XY series onto the legend chart. It then stores handles to the legend series by index, so
    ''' SetSeries and SetStdDev can switch them. The single imbalance series in the secondary group
    ''' is copied the same way.
    ''' </summary>
    Private Sub InitiateChartLegend()
        Dim seriesCollection As C1.Win.C1Chart.ChartDataSeriesCollection = Nothing
        Dim seriesCollectionLegend As C1.Win.C1Chart.ChartDataSeriesCollection = Nothing
        Dim series1, series2 As Integer

        ' the ChartLabels method could be used as well
        ' and would seem to be a more intuitive choice when 
        ' using the legend chart. But because we have a 
        ' checkbox associated with each series, the display
        ' of the series is the control piece of information.
        ' To get the labels to display, we take the labels 
        ' from the main chart and add them to the Legend
        seriesCollection = ChartXY.ChartGroups(_chartGroupPrm).ChartData.SeriesList
        seriesCollectionLegend = ChartLegend.ChartGroups(_chartGroupPrm).ChartData.SeriesList
        series1 = 0
        series2 = 4
        Do While series1 <= series2
            ' Covers series 0 to 4 inclusive, so both charts need at least five series in this
            ' group.
            seriesCollectionLegend(series1).LineStyle = CType(seriesCollection(series1).LineStyle, C1.Win.C1Chart.LineStyle)
            seriesCollectionLegend(series1).SymbolStyle = CType(seriesCollection(series1).SymbolStyle, C1.Win.C1Chart.SymbolStyle)
            seriesCollectionLegend(series1).Display = seriesCollection(series1).Display
            seriesCollectionLegend(series1).Label = seriesCollection(series1).Label
            seriesCollectionLegend(series1).LegendEntry = seriesCollection(series1).LegendEntry
            series1 += 1
        Loop

        ' save a handle to the series colleciton
        ' this code would all change if the names 
        ' were changed in the ChartStart UI form.
        _cLinelegendInd_12 = seriesCollectionLegend(0)
        ' Legend index 1 is held as 1-3 and index 2 as 2-3. Indexes 3 and 4 are the two deviation
        ' lines. These handles depend on this exact order.
        _cLineLegendInd_13 = seriesCollectionLegend(1)
        _cLineLegendInd_23 = seriesCollectionLegend(2)
        _cLineLegend3StdDev = seriesCollectionLegend(3)
        _cLineLegend4StdDev = seriesCollectionLegend(4)

        seriesCollection = ChartXY.ChartGroups(_chartGroupSec).ChartData.SeriesList
        seriesCollectionLegend = ChartLegend.ChartGroups(_chartGroupSec).ChartData.SeriesList

        ' The imbalance legend handle is taken before its style is copied; both refer to the same
        ' series object.
        _cLineLegendIndImbalance = seriesCollectionLegend(0)

        seriesCollectionLegend(0).LineStyle = seriesCollection(0).LineStyle
        seriesCollectionLegend(0).SymbolStyle = seriesCollection(0).SymbolStyle
        seriesCollectionLegend(0).Display = seriesCollection(0).Display
        seriesCollectionLegend(0).Label = seriesCollection(0).Label
        seriesCollectionLegend(0).LegendEntry = seriesCollection(0).LegendEntry

    End Sub
    ''' <summary>
    ''' Recomputes the chart split on every resize. When the window state changes from Normal to
    ''' Maximized, it saves both charts' axis units. On the way back, it restores those units and
    ''' switches the axes to automatic scaling again. Changes to or from Minimized only update
    ''' LastWindowState.
    ''' </summary>
    Private Sub RICData_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        calcChartWidth()
        If Not Me.WindowState = LastWindowState Then
            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                If Not Me.ChartPolar Is Nothing Then
                    prevXMajor = Me.ChartPolar.ChartArea.AxisX.UnitMajor
                    prevXMinor = Me.ChartPolar.ChartArea.AxisX.UnitMinor
                    prevYMajor = Me.ChartPolar.ChartArea.AxisY.UnitMajor
                    prevYMinor = Me.ChartPolar.ChartArea.AxisY.UnitMinor
                    prevY2Major = Me.ChartPolar.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = Me.ChartPolar.ChartArea.AxisY2.UnitMinor
                End If
                If Not Me.ChartXY Is Nothing Then
                    prevXMajorChartXY = Me.ChartXY.ChartArea.AxisX.UnitMajor
                    prevXMinorChartXY = Me.ChartXY.ChartArea.AxisX.UnitMinor
                    prevYMajorChartXY = Me.ChartXY.ChartArea.AxisY.UnitMajor
                    prevYMinorChartXY = Me.ChartXY.ChartArea.AxisY.UnitMinor
                    prevY2MajorChartXY = Me.ChartXY.ChartArea.AxisY2.UnitMajor
                    prevY2MinorChartXY = Me.ChartXY.ChartArea.AxisY2.UnitMinor
                End If
            End If
            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                If Not Me.ChartPolar Is Nothing Then
                    Me.ChartPolar.ChartArea.AxisX.UnitMajor = prevXMajor
                    Me.ChartPolar.ChartArea.AxisX.UnitMinor = prevXMinor
                    Me.ChartPolar.ChartArea.AxisY.UnitMajor = prevYMajor
                    Me.ChartPolar.ChartArea.AxisY.UnitMinor = prevYMinor
                    Me.ChartPolar.ChartArea.AxisY2.UnitMajor = prevY2Major
                    Me.ChartPolar.ChartArea.AxisY2.UnitMinor = prevY2Minor
                    ' The Auto flags are switched back on after the saved units have been written.
                    Me.ChartPolar.ChartArea.AxisX.AutoMajor = True
                    Me.ChartPolar.ChartArea.AxisX.AutoMinor = True
                    Me.ChartPolar.ChartArea.AxisX.AutoOrigin = True
                    Me.ChartPolar.ChartArea.AxisY.AutoMajor = True
                    Me.ChartPolar.ChartArea.AxisY.AutoMinor = True
                    Me.ChartPolar.ChartArea.AxisY.AutoOrigin = True
                    Me.ChartPolar.ChartArea.AxisY2.AutoMajor = True
                    Me.ChartPolar.ChartArea.AxisY2.AutoMinor = True
                    Me.ChartPolar.ChartArea.AxisY2.AutoOrigin = True
                End If
                If Not Me.ChartXY Is Nothing Then
                    Me.ChartXY.ChartArea.AxisX.UnitMajor = prevXMajorChartXY
                    Me.ChartXY.ChartArea.AxisX.UnitMinor = prevXMinorChartXY
                    Me.ChartXY.ChartArea.AxisY.UnitMajor = prevYMajorChartXY
                    Me.ChartXY.ChartArea.AxisY.UnitMinor = prevYMinorChartXY
                    Me.ChartXY.ChartArea.AxisY2.UnitMajor = prevY2MajorChartXY
                    Me.ChartXY.ChartArea.AxisY2.UnitMinor = prevY2MinorChartXY
                    Me.ChartXY.ChartArea.AxisX.AutoMajor = True
                    Me.ChartXY.ChartArea.AxisX.AutoMinor = True
                    Me.ChartXY.ChartArea.AxisX.AutoOrigin = True
                    Me.ChartXY.ChartArea.AxisY.AutoMajor = True
                    Me.ChartXY.ChartArea.AxisY.AutoMinor = True
                    Me.ChartXY.ChartArea.AxisY.AutoOrigin = True
                    Me.ChartXY.ChartArea.AxisY2.AutoMajor = True
                    Me.ChartXY.ChartArea.AxisY2.AutoMinor = True
                    Me.ChartXY.ChartArea.AxisY2.AutoOrigin = True
                    ' Forces an immediate repaint once both charts are restored.
                    Me.Update()
                    Me.Refresh()
                End If
            End If
            ' Updated only when the state actually changed, so the next Resize compares against
            ' the last distinct state.
            LastWindowState = Me.WindowState
        End If
    End Sub

    ''' <summary>
    ''' Each checkbox drives only its own phase, through the matching SetSeries method.
    ''' </summary>
    Private Sub chk12_CheckedChanged(sender As Object, e As EventArgs) Handles chk12.CheckedChanged
        SetSeries12()
    End Sub

    Private Sub chk13_CheckedChanged(sender As Object, e As EventArgs) Handles chk13.CheckedChanged
        SetSeries13()
    End Sub

    Private Sub chk23_CheckedChanged(sender As Object, e As EventArgs) Handles chk23.CheckedChanged
        SetSeries23()
    End Sub
    ''' <summary>
    ''' Appends seven Name/Display_Name/Value rows to ReportInfo. The captions come from row 0 of
    ''' DataAnalysis_Header in the report label definitions, and the values come from the window
    ''' title and stored test and asset fields. Calling it twice adds duplicate rows.
    ''' </summary>
    Private Sub AddReportInfo()
        Dim dt As DataTable = _ricChartDS.Tables("ReportInfo")
        Dim dr As DataRow
        Dim df_ds As DataSet = Report.getReportLabelDef

        ' get report information
        dr = dt.NewRow
        dr("Name") = "Title"
        dr("Display_Name") = df_ds.Tables("DataAnalysis_Header").Rows(0)("Title")
        dr("Value") = Me.Text
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "TestName"
        dr("Display_Name") = df_ds.Tables("DataAnalysis_Header").Rows(0)("TestName")
        dr("Value") = _testName
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "Reporter"
        dr("Display_Name") = df_ds.Tables("DataAnalysis_Header").Rows(0)("Reporter")
        dr("Value") = _agentName
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "CreatedDate"
        dr("Display_Name") = df_ds.Tables("DataAnalysis_Header").Rows(0)("CreatedDate")
        ' The created date is today, in month/day/year form; the test date uses the string that
        ' was already formatted.
        dr("Value") = Format(Now, "MM/dd/yyyy")
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "TestDate"
        dr("Display_Name") = df_ds.Tables("DataAnalysis_Header").Rows(0)("TestDate")
        dr("Value") = _formatedDisDT
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "AssetName"
        dr("Display_Name") = df_ds.Tables("DataAnalysis_Header").Rows(0)("AssetName")
        dr("Value") = _assetName
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "AssetLocation"
        dr("Display_Name") = df_ds.Tables("DataAnalysis_Header").Rows(0)("AssetLocation")
        dr("Value") = _assetLocation
        dt.Rows.Add(dr)


    End Sub
    ''' <summary>
    ''' Adds two rows, XY first and polar second, both shown with phase-to-phase data and no scale.
    ''' UpdateGraphInfo addresses them by these positions, so this must have run once before it.
    ''' </summary>
    Private Sub AddGraphInfo()
        Dim dt As DataTable = _ricChartDS.Tables("GraphInfo")
        Dim dr As DataRow
        Dim df_ds As DataSet = Report.getReportLabelDef

        dr = dt.NewRow
        dr("ShowGraph") = "True"
        dr("Name") = "RIC"
        dr("Type") = "XYPlot"
        dr("Displayed_Data") = "PhToPh"
        dr("Scale_Display_Name") = df_ds.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
        dr("Scale") = ""
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("ShowGraph") = "True"
        dr("Name") = "RIC"
        dr("Type") = "Polar"
        dr("Displayed_Data") = "PhToPh"
        dr("Scale_Display_Name") = df_ds.Tables("DataAnalysis_Report").Rows(0)("GraphScale")
        dr("Scale") = ""
        dt.Rows.Add(dr)

    End Sub
    ''' <summary>
    ''' Rewrites the two GraphInfo rows from the current menu and scale state. Imbalance wins over
    ''' phase-to-phase, and with neither checked Displayed_Data becomes empty. A hidden chart gets
    ''' ShowGraph False and blank fields.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        Dim displayData As String = ""

        If _showIndImbalanceMenu.Checked Then
            displayData = "IndImb"
        ElseIf _showPhToPhInductanceMenu.Checked Then
            displayData = "PhToPh"
        End If

        Dim dt As DataTable = _ricChartDS.Tables("GraphInfo")

        If _showXYPlotMenu.Checked Then
            dt.Rows(0)("ShowGraph") = "True"
            dt.Rows(0)("Type") = "XYPlot"
            dt.Rows(0)("Displayed_Data") = displayData
            ' Scale index 0 is stored as an empty string, and any other entry stores the selected
            ' item itself. The polar row carries no scale.
            If cboScale.SelectedIndex = 0 Then
                dt.Rows(0)("Scale") = ""
            Else
                dt.Rows(0)("Scale") = cboScale.SelectedItem
            End If
        Else
            dt.Rows(0)("ShowGraph") = "False"
            dt.Rows(0)("Type") = ""
            dt.Rows(0)("Displayed_Data") = ""
            dt.Rows(0)("Scale") = ""
        End If

        If _showPolarMenu.Checked Then
            dt.Rows(1)("ShowGraph") = "True"
            dt.Rows(1)("Type") = "Polar"
            dt.Rows(1)("Displayed_Data") = displayData
        Else
            dt.Rows(1)("ShowGraph") = "False"
            dt.Rows(1)("Type") = ""
            dt.Rows(1)("Displayed_Data") = ""
        End If

    End Sub
    ''' <summary>
    ''' Only the XY chart zooms, using the primary group's data range.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScale.SelectedIndexChanged
        _charting.chartzoom(ChartXY.ChartArea.AxisX, ChartXY.ChartGroups(_chartGroupPrm), cboScale.SelectedIndex, GraphSlider)
    End Sub

    ''' <summary>
    ''' The slider scrolls the XY chart's X axis within the primary group's range.
    ''' </summary>
    Private Sub GraphSlider_ValueChanged(sender As Object, e As EventArgs) Handles GraphSlider.ValueChanged
        _charting.SliderScroll(ChartXY.ChartArea.AxisX, ChartXY.ChartGroups(_chartGroupPrm), GraphSlider)
    End Sub

    ''' <summary>
    ''' A left-button drag starts when Ctrl is held or the pointer is in the plot area. The code
    ''' passed to SetDragDropGraphInUI depends on the chart and the mode: 100402 for phase-to-phase
    ''' and 100404 for imbalance here, 100401 and 100403 for ChartXY.
    ''' </summary>
    Private Sub ChartPolar_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartPolar.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys = (Keys.Control) Or ChartPolar.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
                Dim code As String
                If _showIndImbalanceMenu.Checked Then
                    code = MCEGraphing.SetDragDropGraphInUI(Me.UI, ChartPolar, "100404", _assetSiteId, _assetUUID, _testTypeId, _gmtDateTime, _belmemexAssetSectionId, Me.PdO, _formatedDisDT, _assetName, "Rotor Influence Check")
                Else
                    code = MCEGraphing.SetDragDropGraphInUI(Me.UI, ChartPolar, "100402", _assetSiteId, _assetUUID, _testTypeId, _gmtDateTime, _belmemexAssetSectionId, Me.PdO, _formatedDisDT, _assetName, "Rotor Influence Check")
                End If
                ' MouseMove keeps firing while the button is held, but DoDragDrop blocks until the
                ' drop has finished.
                DoDragDrop(code, DragDropEffects.All)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as ChartPolar_MouseMove, with the XY codes.
    ''' </summary>
    Private Sub ChartXY_MouseMove(sender As Object, e As MouseEventArgs) Handles ChartXY.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Control.ModifierKeys = (Keys.Control) Or ChartXY.ChartRegionFromCoord(e.X, e.Y) = ChartRegionEnum.PlotArea Then
                Dim code As String
                If _showIndImbalanceMenu.Checked Then
                    code = MCEGraphing.SetDragDropGraphInUI(Me.UI, ChartXY, "100403", _assetSiteId, _assetUUID, _testTypeId, _gmtDateTime, _belmemexAssetSectionId, Me.PdO, _formatedDisDT, _assetName, "Rotor Influence Check")
                Else
                    code = MCEGraphing.SetDragDropGraphInUI(Me.UI, ChartXY, "100401", _assetSiteId, _assetUUID, _testTypeId, _gmtDateTime, _belmemexAssetSectionId, Me.PdO, _formatedDisDT, _assetName, "Rotor Influence Check")
                End If
                DoDragDrop(code, DragDropEffects.All)
            End If
        End If
    End Sub
End Class
End Namespace
