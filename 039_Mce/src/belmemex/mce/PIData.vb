' Shows one test's readings as a chart and grid, and derives DA ratio and polarization index
' labels from them. CalculateDaRatioAndPiIndex copies the saved type 24 and 56 scalar rows into
' the alert/alarm batch table and builds the raw and averaged reading arrays. SetDADisplayValue
' and SetPIDisplayValue then read both, so that call must come first. PiDaAveraging keeps its
' window in the fields _avgCount and _avgStarted and expects to be called for indices 0 upward
' after they are reset. The checkboxes show or hide chart series through PIGraphData and rescale
' the Y axis, and the report helpers fill the ChartInfo, ReportInfo and GraphInfo tables that
' CreateChartDataSet must create first.
Option Strict Off
Option Explicit On

Imports System.IO
Imports FarPoint.Win.Spread
Imports belmemex.util
Imports C1.Win.C1Chart
Imports belmemex.util.methodInterfaceObjects

Namespace belmemex.mce
Public Class PIData
    Inherits BelmemexForm

    Private _chartID As Object

    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)
        InitializeComponent()
    End Sub

    Public WriteOnly Property setChartID() As Object
        Set(ByVal Value As Object)
            _chartID = Value
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        ' Each time the form gains focus, records Mce.name as the UI's active selection group,
        ' then lets the base class handle the event.
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub

    Public WriteOnly Property setParentForm() As Object
        Set(ByVal Value As Object)
            PForm = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by CalculateDaRatioAndPiIndex and called late-bound by LookupExceptionString; it is
    ''' Nothing until that first call.
    ''' </summary>
    Dim _alertAlarm As Object = Nothing
    Private _reBar As New ToolStripMenuItem
    Private _menuBar As New MenuStrip
    ''' <summary>
    ''' While true, the polarization index rows written by AddChartInfo are marked transparent and
    ''' carry no colour; when false they carry _indexDisplayColor.
    ''' </summary>
    Private _isIndexTrans As Boolean = True
    Private _isInitialized As Boolean = False
    ''' <summary>
    ''' Same role as _isIndexTrans for the DA ratio rows, choosing between transparent and
    ''' _ratioDisplayColor.
    ''' </summary>
    Private _isRatioTrans As Boolean = True
    ''' <summary>
    ''' Re-entrancy guard for PIGraphData: ticking a checkbox inside it raises CheckedChanged, which
    ''' calls PIGraphData again and must return at once.
    ''' </summary>
    Private _displayingGraphData As Boolean = False
    ''' <summary>
    ''' Index of the chart group that zoom, slider scrolling and the Y-axis maximum all work on.
    ''' </summary>
    Private _chGroupPrm As Integer = 0
    Private _chGroupSec As Integer = 1
    ''' <summary>
    ''' Starts as Minimized, so the first resize to Normal only records the new state; neither axis
    ''' branch in PIData_Resize matches a change out of Minimized.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized

    ''' <summary>
    ''' Builds the File and Edit menus with translated captions and wires each item to its Click
    ''' handler. Exit also answers Ctrl+X and Compose Message answers Ctrl+M.
    ''' </summary>
    Private Sub initMenu()


        Dim fileMenu As ToolStripMenuItem = _menuBar.Items.Add("&" + MultiLang.Translate("File"))

        Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, New EventHandler(AddressOf Me.showInClipBoardMenu_Click))

        Dim saveBitmapMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, New EventHandler(AddressOf Me.saveBitmapMenu_Click))
        Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, New EventHandler(AddressOf Me.printPreviewMenu_Click))
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, New EventHandler(AddressOf Me.printMenu_Click))
        Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, New EventHandler(AddressOf Me.saveAsExcelMenu_Click))
        Dim exitMenu As New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, New EventHandler(AddressOf Me.exitMenu_Click), Keys.Control Or Keys.X)

        fileMenu.DropDownItems.Add(saveBitmapMenu)
        fileMenu.DropDownItems.Add(printPreviewMenu)
        fileMenu.DropDownItems.Add(printMenu)
        fileMenu.DropDownItems.Add(New ToolStripSeparator)
        fileMenu.DropDownItems.Add(saveAsExcelMenu)
        fileMenu.DropDownItems.Add(New ToolStripSeparator)
        fileMenu.DropDownItems.Add(exitMenu)

        Dim editMenu As ToolStripMenuItem = _menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim composeDiagMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, New EventHandler(AddressOf Me.createMsgMenu_Click), Keys.Control Or Keys.M)

        editMenu.DropDownItems.Add(composeDiagMenu)

        ' Adding the strip to Controls puts it on the form, and setting MainMenuStrip makes the
        ' form treat it as its main menu.
        Me.Controls.Add(_menuBar)
        Me.MainMenuStrip = _menuBar
    End Sub
    Private Function FullPathLocation(fileName As String) As String
        ' Joins AssemblyLocation, an Icons subfolder and the given file name into one path.
        Return Path.Combine(AssemblyLocation, "Icons", fileName)
    End Function

    Private Sub showInClipBoardMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim dialogTitle As String
            Dim chartSplit() As String
            dialogTitle = Me.Text
            ' A title such as "Data History | PI (Motor - date)" splits into exactly two parts,
            ' and only the trimmed text after the bar is used. Any other number of bars keeps the
            ' whole form text.
            chartSplit = dialogTitle.Split("|")
            If chartSplit.Length = 2 Then
                dialogTitle = chartSplit(1).Trim()
            End If

            ' The header is shown only while the image is saved, so the file carries the title,
            ' then hidden again for the on-screen chart.
            Chart.Header.Text = dialogTitle
            Chart.Header.Visible = True
            _chartingObj.saveChartToFileDialog(Chart, dialogTitle)
            Chart.Header.Visible = False
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' print takes a preview flag: False prints directly, and True (used by
        ' printPreviewMenu_Click) shows a preview.
        Me.print(False)
    End Sub
    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.print(True)
    End Sub
    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Shows the wait cursor while the save dialog and the workbook build run.
        Cursor = Cursors.WaitCursor
        saveAsExcel()
        Cursor = Cursors.Default
    End Sub
    Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub createMsgMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim messagingDiag As Object
        Dim MsgData As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg
        Try
            ' Fills a diagnostic message with the form's asset and test identifiers and passes it
            ' late-bound to the Messaging component's methodInterface. Any failure, including a
            ' missing component, goes to Debug.DisplayError.
            messagingDiag = UI.getComponentRef("Messaging")
            MsgData.AssetOrgSite = _assetSiteId
            MsgData.MsgTypeId = 1
            MsgData.BelmemexAssetSectionId = _belmemexAssetSectionId
            MsgData.TestTypeID = _testTypeId
            MsgData.AssetName = _assetName
            MsgData.AssetUUID = _assetUUID
            messagingDiag.methodInterface("composeDiagnosticMsg", MsgData)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    Private Sub initScaleComboBox()
        ' Index 0 ("Full") means no zoom: AddGraphInfo and UpdateGraphInfo write an empty scale
        ' for it, and chartzoom receives the index itself. Setting the index to 0 after Clear
        ' raises SelectedIndexChanged, so chartzoom runs once.
        cboScale.Items.Clear()
        cboScale.Items.Add(MultiLang.Translate("Full"))
        cboScale.Items.Add(MultiLang.Translate("x 2"))
        cboScale.Items.Add(MultiLang.Translate("x 4"))
        cboScale.Items.Add(MultiLang.Translate("x 8"))
        cboScale.Items.Add(MultiLang.Translate("x 16"))
        cboScale.SelectedIndex = 0
    End Sub
    Private Function LookupExceptionString(ByVal data_status As Integer) As String
        Try
            Dim exceptionString As String = ""
            ' Late-bound call on the Alert Alarm component. If CalculateDaRatioAndPiIndex has not
            ' run yet, _alertAlarm is Nothing, the call throws, and the translated "Error" text is
            ' returned instead.
            Return _alertAlarm.lookupException(data_status, exceptionString)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return MultiLang.Translate("Error")
        End Try
    End Function
    ''' <summary>
    ''' The saved DA ratio (type 24) and polarization index (type 56) with their status, as the
    ''' alert/alarm batch holds them, and the readings (type 50) raw and averaged as the test averaged them.
    ''' </summary>
    Private Sub CalculateDaRatioAndPiIndex()
        ' The calc template from the Alert Alarm component supplies the AABatchData table that the
        ' two display setters later filter by type.
        _alertAlarm = UI.getComponentRef("Alert Alarm")
        _calcAATemplateDS = _alertAlarm.getCalcAATemplate()
        ' Each scalar row of type 24 or 56 becomes one batch row. The setters read only the first
        ' row of each type, so duplicates add rows but never change the labels.
        For Each scalarRow As DataRow In _testDataDS.Tables("q_belmemex_test_scalar_data").Select("belmemex_mloc_type_id = 24 Or belmemex_mloc_type_id = 56")
            Dim aaRow As DataRow = _calcAATemplateDS.Tables("AABatchData").NewRow
            aaRow("asset_org_site") = _assetSiteId
            aaRow("asset_uuid") = _assetUUID
            aaRow("belmemex_mloc_id") = scalarRow("belmemex_mloc_id")
            aaRow("belmemex_mloc_type_id") = scalarRow("belmemex_mloc_type_id")
            aaRow("belmemex_as_sect_id") = _belmemexAssetSectionId
            aaRow("data_value") = scalarRow("data_value")
            aaRow("data_status") = scalarRow("lc_status")
            _calcAATemplateDS.Tables("AABatchData").Rows.Add(aaRow)
        Next
        _rawData = MceTestDataLoader.RawValues(_testDataDS, 50)
        ' The averaged array is sized to match the raw readings, one averaged value per index.
        ReDim _averagedData(_rawData.Length - 1)
        ' Resetting the shared averaging state here keeps a previous load from carrying into this
        ' one. The loop must feed indices from 0 upward, because PiDaAveraging's window grows one
        ' step per call.
        _avgCount = 0
        _avgStarted = False
        For i As Integer = 0 To _rawData.Length - 1
            _averagedData(i) = PiDaAveraging(i, _rawData)
        Next
    End Sub
    ''' <summary>
    ''' Looks only at the first scalar row: true when its tech type id is 7, false when it is DBNull
    ''' or any other value. An empty table makes the (0) index throw.
    ''' </summary>
    Private Function DataIsMSeries() As Boolean
        Dim scalarDtlRow As DataRow = _testDataDS.Tables("q_belmemex_test_scalar_data").Select("")(0)
        If scalarDtlRow("belmemex_tech_type_id") Is DBNull.Value Then Return False

        If scalarDtlRow("belmemex_tech_type_id") = 7 Then Return True

        Return False
    End Function

    Private Sub FlipMSeriesControls()
        ' The raw-data checkbox, the averaged-data checkbox and both raw labels are shown only for
        ' tech type 7 and are hidden otherwise.
        Dim isMSeries As Boolean = DataIsMSeries()
        RawDataCheckBox.Visible = isMSeries
        AveragedDataCheckBox.Visible = isMSeries
        lblRawDataDA.Visible = isMSeries
        lblRawDataPI.Visible = isMSeries
    End Sub

    Private Function GetAlertAlarms(ByVal overRangeDataset As DataSet, ByVal dataArray As Single(), ByVal valueVoltage As Integer, ByVal maxUnits As Integer, ByVal numberOfSamples As Integer) As DataTable

        ' Two-column table: a computed time in column 0 and formatted readings in column 1, which
        ' has an empty name.
        Dim dt As New DataTable("RawData")
        dt.Columns.Add("Time")
        dt.Columns.Add("")

        ' With no over-range data passed in, or a first table with no rows, the list is fetched
        ' again from PdO.
        If overRangeDataset Is Nothing OrElse overRangeDataset.Tables(0).Rows.Count = 0 Then
            overRangeDataset = PdO.getMlocOverRangeList()
        End If


        Dim newtechType As Object = _testDataDS.Tables("q_belmemex_test_scalar_data").Rows(0).Item("belmemex_tech_type_id")

        Dim belmemexTechTypeId As Integer
        ' Tech type used for the over-range lookup: DBNull maps to 4, 6 stays 6, and every other
        ' value uses GetBelmemexTechTypeId.ForPhaseToGround.
        If newtechType Is DBNull.Value Then
            belmemexTechTypeId = 4
        ElseIf Integer.Parse(newtechType) = 6 Then
            belmemexTechTypeId = 6
        Else
            belmemexTechTypeId = GetBelmemexTechTypeId.ForPhaseToGround()
        End If

        ' Both lookups use the same filter on class 1, the chosen tech type, type 56 and the
        ' voltage, and take the first match. With no matching row, the (0) index throws and the
        ' exception leaves this function.
        Dim txtOverRanged As String = _
            overRangeDataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '56' And ref_value = '" & _
                                                              valueVoltage & "'")(0).Item("display")

        Dim ovr_value As Single = _
            overRangeDataset.Tables("overrange_list").Select("belmemex_tech_class_id = '1' And belmemex_tech_type_id = '" & belmemexTechTypeId & "' And belmemex_mloc_type_id = '56' And ref_value = '" & _
                                                              valueVoltage & "'")(0).Item("ovr_value")
        Dim dr As DataRow
        Dim i As Integer = 0
        While (i < dataArray.Length)
            dr = dt.NewRow()
            ' Time grows evenly per sample: with maxUnits 600 and numberOfSamples 120 the step is
            ' 5, so the rows read 5, 10, 15 and so on. VB's / gives a Double here, not an integer
            ' quotient.
            dr.Item(0) = (((i + 1) * (maxUnits / numberOfSamples)))
            ' Readings below the over-range threshold are formatted for type 56 at the given
            ' voltage. Readings at or above it show the list's display text instead.
            If (dataArray(i) < ovr_value) Then
                dr.Item(1) = ResolutionFormatter.FormatValueForResolution(dataArray(i), 56, 3, valueVoltage, 3)
            Else
                dr.Item(1) = txtOverRanged
            End If

            ' Expands any "E+" exponent the formatter produced into plain digits; text without one
            ' passes through unchanged.
            dr(1) = sciToStr(dr(1).ToString)
            dt.Rows.Add(dr)
            i = i + 1
        End While

        Return dt
    End Function
    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal dsAsset As DataSet)
        Try
            ' The update applies only when all five identifiers match the ones this form was
            ' opened with. Any mismatch means the change concerns another asset, and the method
            ' leaves.
            If asset_UUID <> _assetUUID Or asset_org_site <> _assetSiteId Or as_db_id <> _asDBId Or as_db_site <> _asDBSite Or as_type_code <> _asTypeCode Then
                Exit Sub
            End If

            _assetName = dsAsset.Tables("asset").Rows(0).Item("user_tag_ident")

            ' Rebuilds the caption in the "Data History | ..." form that saveBitmapMenu_Click
            ' later splits on the bar.
            Me.Text = MultiLang.TranslateFormat("Data History | {0} ({1} - {2})", _testName, _assetName, _formatedDisDT)

            SetPIDATextBoxes()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Error in updating asset info in PI Data form"), MultiLang.Translate("PI Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

 
    Private Sub SetDADisplayValue()
        Try
            Dim da_dr() As DataRow
            Dim da_rawval As Single
            Dim da_avgval As Single
            Dim da As Single
            ' Reads the first type 24 batch row added by CalculateDaRatioAndPiIndex. If there is
            ' none, the (0) index throws and the catch below logs it.
            da_dr = _calcAATemplateDS.Tables("AABatchData").Select("belmemex_mloc_type_id = 24")

            Dim resDest As Integer = 3
            ' When the saved status is 0, the labels show numbers. Any other status puts the text
            ' LookupExceptionString returns for the row's data_value into both labels.
            If da_dr(0).Item("data_status") = 0 Then
                ' ratio test doesn't use raw data
                da_rawval = da_dr(0).Item("data_value")
                da_avgval = CSng(_rawData(11) / _rawData(5))
                ' Averaged DA is the averaged reading at index 11 divided by the one at index 5.
                ' For example, 900 / 600 gives 1.5 before the resolution formatting.
                da = CSng(_averagedData(11) / _averagedData(5))
                lblRawDataDA.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(da_rawval, 24, resDest, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
                lblAveragedDataDA.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(da, 24, resDest, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
            Else
                Dim exceptionString As String
                exceptionString = LookupExceptionString(da_dr(0).Item("data_value"))
                lblRawDataDA.Text = exceptionString
                lblAveragedDataDA.Text = exceptionString
            End If

        Catch ex As System.Exception
            ' handle the error
            Debug.DisplayError(ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike SetDADisplayValue it has no error handling, so a missing type 56 row or too short a
    ''' reading array throws to the caller.
    ''' </summary>
    Private Sub SetPIDisplayValue()
        Dim resDest As Integer = 3
        Dim pi_dr() As DataRow

        Dim pi_rawval As Single
        Dim pi_avgval As Single
        pi_dr = _calcAATemplateDS.Tables("AABatchData").Select("belmemex_mloc_type_id = 56")

        If pi_dr(0).Item("data_status") = 0 Then
            ' TT406; the pi index uses raw data
            pi_rawval = CSng(_rawData(119) / _rawData(11))
            pi_avgval = CSng(_averagedData(119) / _averagedData(11))
            lblRawDataPI.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(pi_rawval, 56, resDest, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
            lblAveragedDataPi.Text = ResolutionFormatter.FormatValueForResolutionWithRefLookup(pi_avgval, 56, resDest, _testDataDS.Tables("q_belmemex_test_event_num_data"), 3)
        Else
            Dim exceptionString As String
            exceptionString = LookupExceptionString(pi_dr(0).Item("data_value"))
            lblRawDataPI.Text = exceptionString
            lblAveragedDataPi.Text = exceptionString
        End If

    End Sub

 
    ''' <summary>
    ''' Returns one smoothed value for index TestsCompleted, using the shared fields _avgCount and
    ''' _avgStarted. It must be called for each index in ascending order from 0 after both fields
    ''' are reset, since the window only grows by one per call and reaches back _avgCount readings.
    ''' </summary>
    Public Function PiDaAveraging(ByVal TestsCompleted As Integer, ByVal TestResults() As Single) As Single
        ' This function takes in the current number/length of samples completed and provides an average based on
        ' nulling noisy results at the beginning of a polarization test.

        On Error GoTo PiAvgErr
        Dim avgDivisor As Double
        Dim avgSum As Double
        Dim avgDouble As Double
        Dim avgString As String
        Dim ii As Integer
        Dim rollingTest As Integer
        Dim rollingDivisor As Integer
        Dim readingTime As Integer

        Dim AvgDepth As Double
        Dim AvgFirstS As Double
        Dim AvgStartStr As Double

        AvgDepth = 15
        AvgFirstS = 20000
        AvgStartStr = 100

        avgSum = 0
        avgDouble = TestResults(TestsCompleted)

        ' The reading is held as text and compared with numbers by late conversion under Option
        ' Strict Off. It is also the value returned when no averaging happens.
        avgString = TestResults(TestsCompleted)

        ' Averaging switches on once any reading reaches 20000 and stays on for later calls until
        ' a reading drops to 100 or less.
        If (avgString >= AvgFirstS) Then
            _avgStarted = True
        End If

        ' wait until first start
        If (_avgStarted = True) Then

            ' A reading of 100 or less while averaging resets the window. The count then restarts
            ' at 1, so this call returns the reading itself and the next call starts unaveraged.
            If (avgDouble <= AvgStartStr) Then
                _avgCount = 0
                _avgStarted = False
            End If

            ' The window holds at most 15 readings; after that it slides instead of growing.
            If (_avgCount < AvgDepth) Then
                _avgCount = _avgCount + 1
            End If

            avgDivisor = 0
            ' At index 0 there is nothing earlier to average with, so the raw first reading is
            ' returned even when averaging has started.
            If (TestsCompleted <> 0) Then

                rollingTest = TestsCompleted - (_avgCount - 1)
                rollingDivisor = TestsCompleted
                readingTime = 0

                ' Walks backward from the newest reading. The five newest get weight 1, then the
                ' weights fall 0.9, 0.8 … 0.1, and the fifteenth gets 0.05. A full window has a
                ' total weight of 5 + 4.5 + 0.05 = 9.55.
                For ii = 1 To _avgCount
                    Select Case readingTime


                        Case 5
                            avgDouble = 0.9 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.9
                        Case 6
                            avgDouble = 0.8 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.8
                        Case 7
                            avgDouble = 0.7 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.7
                        Case 8
                            avgDouble = 0.6 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.6
                        Case 9
                            avgDouble = 0.5 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.5
                        Case 10
                            avgDouble = 0.4 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.4
                        Case 11
                            avgDouble = 0.3 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.3
                        Case 12
                            avgDouble = 0.2 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.2
                        Case 13
                            avgDouble = 0.1 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.1
                        Case 14
                            avgDouble = 0.05 * TestResults(rollingDivisor)
                            avgDivisor = avgDivisor + 0.05
                        Case Else
                            avgDouble = (1 * TestResults(rollingDivisor))
                            avgDivisor = avgDivisor + 1
                    End Select

                    avgSum += avgDouble

                    rollingDivisor = rollingDivisor - 1
                    readingTime = readingTime + 1
                Next

                ' Weighted mean. For example, with a window of 3 at index 10, readings 10, 9 and 8
                ' each weigh 1, so the result is their plain average.
                avgSum = avgSum / avgDivisor
                avgDouble = avgSum
                avgString = avgDouble
            End If

        End If

        PiDaAveraging = CSng(avgString)
        Exit Function
' On any runtime error the function leaves before its result is assigned, so it returns 0.
PiAvgErr:
        Dim tmpErr As Integer

        tmpErr = Err.Number

        Exit Function
        Resume
    End Function

    Private Sub AddReportInfo(ByRef chartDataDs As DataSet)
        Dim tempDataTable As DataTable
        Dim dataRow As DataRow

        ' Display names for each row come from the first row of the DataAnalysis_Header table in
        ' the report label definitions.
        Dim aaLabels As DataSet = Report.getReportLabelDef()


        ' Needs the ReportInfo table made by CreateChartDataSet, and appends seven
        ' Name/Display_Name/Value rows in a fixed order.
        tempDataTable = chartDataDs.Tables("ReportInfo")

        dataRow = tempDataTable.NewRow()

        dataRow("Name") = "Title"
        dataRow("Display_Name") = aaLabels.Tables("DataAnalysis_Header").Rows(0).Item("Title")
        dataRow("Value") = Me.Text
        tempDataTable.Rows.Add(dataRow)

        dataRow = tempDataTable.NewRow()
        dataRow("Name") = "TestName"
        dataRow("Display_Name") = aaLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
        dataRow("Value") = _testName
        tempDataTable.Rows.Add(dataRow)

        dataRow = tempDataTable.NewRow()
        dataRow("Name") = "Reporter"
        dataRow("Display_Name") = aaLabels.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
        dataRow("Value") = _agentName
        tempDataTable.Rows.Add(dataRow)

        dataRow = tempDataTable.NewRow()
        dataRow("Name") = "CreatedDate"
        dataRow("Display_Name") = aaLabels.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
        ' The created date is today's date as MM-dd-yyyy, while the test date reuses the form's
        ' already formatted display date.
        dataRow("Value") = Format(Now(), "MM-dd-yyyy")
        tempDataTable.Rows.Add(dataRow)

        dataRow = tempDataTable.NewRow()
        dataRow("Name") = "TestDate"
        dataRow("Display_Name") = aaLabels.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
        dataRow("Value") = _formatedDisDT
        tempDataTable.Rows.Add(dataRow)

        dataRow = tempDataTable.NewRow()
        dataRow("Name") = "AssetName"
        dataRow("Display_Name") = aaLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
        dataRow("Value") = _assetName
        tempDataTable.Rows.Add(dataRow)

        dataRow = tempDataTable.NewRow()
        dataRow("Name") = "AssetLocation"
        dataRow("Display_Name") = aaLabels.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
        dataRow("Value") = _assetLocation
        tempDataTable.Rows.Add(dataRow)
    End Sub

    Private Sub AddGraphInfo(ByRef chartDataDS As DataSet)
        Dim tempDataTable As DataTable
        Dim dataRow As DataRow

        tempDataTable = chartDataDS.Tables("GraphInfo")

        dataRow = tempDataTable.NewRow()
        ' Test type "2" names the graph PI, and every other type names it DA.
        If _testTypeId = "2" Then
            dataRow("Name") = "PI"
        Else
            dataRow("Name") = "DA"
        End If
        dataRow("Type") = "XYPlot"
        dataRow("Displayed_Data") = ""
        dataRow("ShowGraph") = "True"
        dataRow("Displayed_Data") = ""

        Dim aaLabels As DataSet = Report.getReportLabelDef()
        dataRow("Scale_Display_Name") = aaLabels.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
        ' An empty scale means the full, unzoomed view; otherwise the combo's caption text, such
        ' as "x 4", is stored.
        dataRow("Scale") = IIf(cboScale.SelectedIndex = 0, "", Convert.ToString(cboScale.SelectedItem))
        tempDataTable.Rows.Add(dataRow)
    End Sub

    ''' <summary>
    ''' Creates the three report tables that the Add*Info methods fill by name. Calling it twice on
    ''' the same DataSet fails, because table names must be unique.
    ''' </summary>
    Public Sub CreateChartDataSet(ByVal ds As DataSet)
        Dim dataTable As DataTable

        dataTable = ds.Tables.Add("ReportInfo")
        dataTable.Columns.Add("Name")
        dataTable.Columns.Add("Display_Name")
        dataTable.Columns.Add("Value")

        dataTable = ds.Tables.Add("ChartInfo")
        dataTable.Columns.Add("Name")
        dataTable.Columns.Add("Display_Name")
        dataTable.Columns.Add("Value")
        dataTable.Columns.Add("Display_EU_Type")
        dataTable.Columns.Add("Color_isTransparent")
        dataTable.Columns.Add("Color")

        dataTable = ds.Tables.Add("GraphInfo")
        dataTable.Columns.Add("ShowGraph")
        dataTable.Columns.Add("Name")
        dataTable.Columns.Add("Type")
        dataTable.Columns.Add("Displayed_Data")
        dataTable.Columns.Add("Scale_Display_Name")
        dataTable.Columns.Add("Scale")
    End Sub

    Private Sub AddChartInfo(ByRef chartDataDS As DataSet)

        ' Rows are appended in display order: motor section and voltage first, then the PI rows
        ' (test type 2 only), then the averaged and raw DA blocks, and finally asset condition.
        AddChartRow(chartDataDS, "motorSection", lblValMotSect.Text, "", True, , lblMotSect.Text)
        AddChartRow(chartDataDS, "testVoltage", lblValVoltage.Text, lblEUVoltage.Text, True, , lblVoltage.Text)

        ' PI rows are added only for test type 2, and only for the series whose checkbox is
        ' ticked.
        If _testTypeId = 2 Then

            If RawDataCheckBox.Checked Then
                If Not _isIndexTrans Then
                    AddChartRow(chartDataDS, "polarIndexRaw", lblRawDataPI.Text, "", False, _indexDisplayColor, lblIndex.Text)
                Else
                    AddChartRow(chartDataDS, "polarIndexRaw", lblRawDataPI.Text, "", True, , lblIndex.Text)
                End If
            End If

           
            If AveragedDataCheckBox.Checked Then
                If Not _isIndexTrans Then
                    AddChartRow(chartDataDS, "polarIndexAvg", lblAveragedDataPi.Text, "", False, _indexDisplayColor, lblIndex.Text)
                Else
                    AddChartRow(chartDataDS, "polarIndexAvg", lblAveragedDataPi.Text, "", True, , lblIndex.Text)
                End If
            End If
        End If

        ' Each ticked data kind gets a caption row with no value before its DA ratio row.
        If AveragedDataCheckBox.Checked Then
            AddChartRow(chartDataDS, "averageDataLabel", "", "", True, , "Averaged Data")
            If Not _isRatioTrans Then
                AddChartRow(chartDataDS, "daRatioAvg", lblAveragedDataDA.Text, "", False, _ratioDisplayColor, lblRatio.Text)
            Else
                AddChartRow(chartDataDS, "daRatioAvg", lblAveragedDataDA.Text, "", True, , lblRatio.Text)
            End If
        End If

        If RawDataCheckBox.Checked Then
            AddChartRow(chartDataDS, "rawDataLabel", "", "", True, , "Raw Data")
            If Not _isRatioTrans Then
                AddChartRow(chartDataDS, "daRatioRaw", lblRawDataDA.Text, "", False, _ratioDisplayColor, lblRatio.Text)
            Else
                AddChartRow(chartDataDS, "daRatioRaw", lblRawDataDA.Text, "", True, , lblRatio.Text)
            End If
        End If

        ' A health level of -1 writes the condition row as transparent; any other level carries
        ' _healthColor.
        If _healthLevelID <> -1 Then
            AddChartRow(chartDataDS, "assetCondition", ConditionCodeControl1.ConditionText, "", False, _healthColor, MultiLang.Translate("Asset Condition"))
        Else
            AddChartRow(chartDataDS, "assetCondition", ConditionCodeControl1.ConditionText, "", True, , MultiLang.Translate("Asset Condition"))
        End If
    End Sub

    ''' <summary>
    ''' Appends one row to ChartInfo. The colour is converted to hex only for non-transparent rows;
    ''' transparent rows store an empty colour.
    ''' </summary>
    Public Sub AddChartRow(ByVal ds As DataSet, ByVal name As String, ByVal Value As String, ByVal EU As String, ByVal isTrans As Boolean, Optional ByVal bColor As String = "", Optional ByVal displayName As String = "")
        Dim dtChartInfo As DataTable = ds.Tables("ChartInfo")
        Dim drChartInfo As DataRow = dtChartInfo.NewRow()

        drChartInfo("Name") = name
        drChartInfo("Display_Name") = displayName
        drChartInfo("Value") = Value
        drChartInfo("Display_EU_Type") = EU
        drChartInfo("Color_isTransparent") = isTrans
        If Not isTrans Then
            drChartInfo("Color") = convertIntegerToHex(bColor)
        Else
            drChartInfo("Color") = ""
        End If

        dtChartInfo.Rows.Add(drChartInfo)
    End Sub

    Public Function convertIntegerToHex(ByVal ColorInt As Integer) As String
        ' Hex gives upper-case digits with no leading zeros. Strings shorter than six are
        ' left-padded, so 255 gives "FF" and then "0000FF". Longer strings pass through unchanged.
        Dim colorHexString As String = Hex(ColorInt)

        Dim colorHexLenInt As Short = Len(colorHexString)
        If colorHexLenInt < 6 Then
            Dim padString As String = Mid("000000", 1, 6 - colorHexLenInt)

            colorHexString = padString & colorHexString

        End If



        Return colorHexString
    End Function

    Private Sub UpdateGraphInfo()
        Dim dt As DataTable

        ' Assumes AddGraphInfo has already added the single GraphInfo row; it rewrites only that
        ' row's Scale.
        dt = _chartDS.Tables("GraphInfo")

        If cboScale.SelectedIndex = 0 Then
            dt.Rows(0)("Scale") = ""
        Else
            dt.Rows(0)("Scale") = cboScale.SelectedItem
        End If
    End Sub

    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        ' Zooms the X axis of the primary group by the selected index, where 0 is full, and passes
        ' the slider so its range follows the zoom.
        _chartingObj.chartzoom(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroupPrm), cboScale.SelectedIndex, GraphSlider)
    End Sub

    Private Sub GraphSlider_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSlider.ValueChanged
        ' Scrolls the zoomed X-axis window of the primary group to the slider's position.
        _chartingObj.SliderScroll(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroupPrm), GraphSlider)
    End Sub

    Private Sub DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles DataGrid.CellDoubleClick
        ' Cancels every double-click on the grid so its default handling does not run.
        e.Cancel = True
    End Sub

    Private Sub Chart_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart.MouseMove
        ' Dragging with the left button starts a drag-drop of the graph when Ctrl is held or the
        ' pointer is over chart region value 1. The payload is the string built by
        ' MCEGraphing.SetDragDropGraphInUI.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys = Keys.Control) Or Chart.ChartRegionFromCoord(e.X, e.Y) = CType(1, ChartRegionEnum) Then
                Dim dragDropGraphInUi As String = MCEGraphing.SetDragDropGraphInUI(UI, Chart, "100201", _assetSiteId, _assetUUID, _testTypeId, _gmtDateTime, _belmemexAssetSectionId, PdO, _formatedDisDT, _assetName, "Polarization Index Test")
                DoDragDrop(dragDropGraphInUi, DragDropEffects.All)
            End If
        End If
    End Sub

    Public Sub saveAsExcel()
        Dim s As New SaveFileDialog
        ' Only an OK result continues. The file name defaults to data_ plus the current timestamp,
        ' and the chosen folder becomes the new default save location.
        s.DefaultExt = "xls"
        s.CheckFileExists = False

        s.InitialDirectory = UI.GetFileSaveLocation
        s.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
        s.Title = MultiLang.Translate("Save Data")
        s.FileName = "data_" & Format(Now(), "yyyyMMddHHmmss") & ".xls"
        Dim result As Boolean = s.ShowDialog() = DialogResult.OK
        If result Then
            UI.UpdateDefaultSaveLocation(s.FileName)

            Dim tmpFPSpread As New FpSpread
            Dim tmpDS As DataSet
            Dim tmpSheetView As SheetView

            Dim DSnumRecs As Integer

            Dim tmpRow As DataRow
            Dim maxColWidth As Integer

            ' The form's asset ids are taken from the current selection only when they are not set.
            ' Message composition and drag-drop later read the same fields.
            If String.IsNullOrEmpty(_assetUUID) Then
                _assetSiteId = UI.activeSelection.testHistory.asset_org_site
                _assetUUID = UI.activeSelection.testHistory.asset_UUID
            End If

            ' The asset summary rows fill the nameplate block. If that table is missing, the row
            ' budget falls back to the count below.
            tmpDS = PdO.getBelmeMexAssetSummaryList(_assetSiteId, _assetUUID)

            tmpSheetView = New SheetView

            If tmpDS.Tables.Contains("q_belmemex_as_sum") Then
                DSnumRecs = tmpDS.Tables("q_belmemex_as_sum").Rows.Count
            Else
                DSnumRecs = 3 'accounts for the 3 information points for PI/DA
            End If

            ' Layout: the grid is copied one row down under the Seconds/Mohms headers, one blank
            ' column follows it, and the nameplate and result block uses the two columns after
            ' that.
            tmpSheetView.ColumnCount = DataGrid.Sheets(0).ColumnCount + 5
            tmpSheetView.RowCount = DataGrid.Sheets(0).RowCount + DSnumRecs
            ' Row counts below 19 are raised to 20, so short grids still leave room for the side
            ' block.
            If tmpSheetView.RowCount < 19 Then
                tmpSheetView.RowCount = 20
            End If

            tmpSheetView.SheetName = Me.Text
            tmpSheetView.Cells(0, 0).Value = "Seconds"
            tmpSheetView.Cells(0, 1).Value = "Mohms"

            For rowIdx As Integer = 0 To DataGrid.Sheets(0).RowCount - 1
                For colIdx As Integer = 0 To DataGrid.Sheets(0).ColumnCount - 1
                    ' Grid row r lands on sheet row r + 1, leaving row 0 for the headers.
                    tmpSheetView.Cells(rowIdx + 1, colIdx).Value = DataGrid.Sheets(0).Cells(rowIdx, colIdx).Value
                Next
            Next

            Dim colIndex As Integer = DataGrid.Sheets(0).ColumnCount + 1

            Dim nameplateRowIndex As Integer
            Dim displayAssetType As String

            With tmpSheetView
                Try
                    If tmpDS.Tables.Contains("q_belmemex_as_sum") Then

                        Dim selectedAssetDS As DataSet
                        Dim assetTypeId As Integer

                        'grabbing asset_type_id
                        selectedAssetDS = PdO.getAssetsList("", _assetUUID)
                        ' The asset type id chooses the translated type caption below; ids outside
                        ' 1 to 8 show N/A.
                        assetTypeId = selectedAssetDS.Tables("asset").Rows(0).Item("belmemex_as_type_id")

                        'add a span across the two columns for 'Nameplate Information' and insert the nameplate information (type, which is determined by 'asset_type_id'
                        .Models.Span.Add(0, colIndex, 1, 2)
                        .Cells(0, colIndex).Value = MultiLang.Translate("Nameplate Information")
                        .Cells(0, colIndex).HorizontalAlignment = CellHorizontalAlignment.Center
                        .Cells(1, colIndex).Value = MultiLang.Translate("Type")

                        'set type titles
                        Select Case assetTypeId
                            Case 1
                                displayAssetType = MultiLang.Translate("AC Mtr.")
                            Case 2
                                displayAssetType = MultiLang.Translate("Sync Mtr.")
                            Case 3
                                displayAssetType = MultiLang.Translate("Wound Mtr.")
                            Case 4
                                displayAssetType = MultiLang.Translate("DC Mtr.")
                            Case 5
                                displayAssetType = MultiLang.Translate("AC Gen.")
                            Case 6
                                displayAssetType = MultiLang.Translate("Sync Gen.")
                            Case 7
                                displayAssetType = MultiLang.Translate("Wound Gen.")
                            Case 8
                                displayAssetType = MultiLang.Translate("DC Gen.")
                            Case Else
                                displayAssetType = MultiLang.Translate("N/A")
                        End Select

                        .Cells(1, colIndex + 1).Value = displayAssetType
                        .Cells(1, colIndex).HorizontalAlignment = CellHorizontalAlignment.Right
                        .Cells(1, colIndex + 1).HorizontalAlignment = CellHorizontalAlignment.Right

                        ' Summary rows start under the header and Type rows. With four summary
                        ' rows they fill rows 2 to 5, and the blank-row step below moves on to 7.
                        nameplateRowIndex = 2

                        For Each tmpRow In tmpDS.Tables("q_belmemex_as_sum").Rows
                            .Cells(nameplateRowIndex, colIndex).HorizontalAlignment = CellHorizontalAlignment.Right
                            .Cells(nameplateRowIndex, colIndex + 1).HorizontalAlignment = CellHorizontalAlignment.Right
                            .Cells(nameplateRowIndex, colIndex).Value = tmpRow("belmemex_point_name_abbr").ToString()
                            .Cells(nameplateRowIndex, colIndex + 1).Value = tmpRow("data_value").ToString()
                            nameplateRowIndex += 1
                        Next

                        nameplateRowIndex = nameplateRowIndex + 1
                    End If

                Catch ex As Exception

                End Try

                ' Without the summary table, or when it throws, nameplateRowIndex stays at
                ' whatever it reached, which is 0 if nothing was written. The motor section, test
                ' voltage, DA and polarization lines then start from there.
                .Cells(nameplateRowIndex, colIndex).Value = MultiLang.Translate("Motor Section")
                .Cells(nameplateRowIndex, colIndex + 1).Value = lblValMotSect.Text
                .columns(colIndex + 1).HorizontalAlignment = CellHorizontalAlignment.Right

                nameplateRowIndex = nameplateRowIndex + 1
                .Cells(nameplateRowIndex, colIndex).Value = MultiLang.Translate("Test")
                .Cells(nameplateRowIndex, colIndex + 1).Value = lblValVoltage.Text & MultiLang.Translate(" V")
                .columns(colIndex + 1).HorizontalAlignment = CellHorizontalAlignment.Right

                nameplateRowIndex = nameplateRowIndex + 1
                .Cells(nameplateRowIndex, colIndex).Value = MultiLang.Translate("DA Ratio")
                ' The export writes the raw DA and PI label texts, not the averaged ones.
                .Cells(nameplateRowIndex, colIndex + 1).Value = lblRawDataDA.Text
                .columns(colIndex + 1).HorizontalAlignment = CellHorizontalAlignment.Right

                nameplateRowIndex = nameplateRowIndex + 1
                .Cells(nameplateRowIndex, colIndex).Value = MultiLang.Translate("Polarization")
                .Cells(nameplateRowIndex, colIndex + 1).Value = lblRawDataPI.Text
                .columns(colIndex + 1).HorizontalAlignment = CellHorizontalAlignment.Right

                maxColWidth = 0

                ' Finds the widest preferred width of any column; if that fails partway, the width
                ' found so far is kept.
                Try
                    For idx As Integer = 0 To .ColumnCount - 1
                        If maxColWidth < .columns(idx).GetPreferredWidth() Then
                            maxColWidth = CInt(.columns(idx).GetPreferredWidth())
                        End If
                    Next
                Catch ex As Exception
                    maxColWidth = maxColWidth
                End Try


                For idx As Integer = 0 To .ColumnCount - 1
                    ' Every column gets the same width, the widest found, so no value is cut off
                    ' in the saved sheet.
                    .columns(idx).Width = maxColWidth
                Next

                .Protect = False
            End With

            tmpFPSpread.Sheets.Add(tmpSheetView)

            ' A False result from SaveExcel shows a translated message, and no retry follows.
            If Not tmpFPSpread.SaveExcel(s.FileName) Then
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns scientific notation into plain digits. "1.5E+03" is lower-cased and split on "e+" into
    ''' "1.5" and "03", multiplied by 10^3, and returned as "1500". Text without the key, or any
    ''' parse or overflow error, returns the input unchanged.
    ''' </summary>
    Public Function sciToStr(ByVal value As String, Optional ByVal key As String = "E+") As String
        Dim multiplier As Long
        Dim parts(3) As String
        Dim result As String = value
        Try
            parts = Split(value.ToLower(), key.ToLower())
            If parts.Length > 1 Then
                multiplier = CLng(Math.Pow(10, CDbl(parts(1))))
                result = CStr(CDbl(parts(0)) * multiplier)
            End If
        Catch ex As Exception
            result = value
        End Try
        Return result
    End Function

    Private Sub PIGraphData()
        If _displayingGraphData Then Return
        Try
            _displayingGraphData = True
            ' At least one series must stay visible, so clearing both boxes re-ticks the raw one.
            ' That re-tick re-enters through RawData_CheckedChanged, which the guard stops.
            If Not RawDataCheckBox.Checked And Not AveragedDataCheckBox.Checked Then RawDataCheckBox.Checked = True
            If RawDataCheckBox.Checked Then
                Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = SeriesDisplayEnum.Show
            Else
                Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = SeriesDisplayEnum.Hide
            End If
            lblRawDataDA.Visible = RawDataCheckBox.Checked
            lblRawDataPI.Visible = RawDataCheckBox.Checked

            Dim averagedSeriesIndex As Integer = 0
            ' The averaged series is series 1 only for tech type 7 data; otherwise both checkboxes
            ' refer to series 0.
            If DataIsMSeries() Then averagedSeriesIndex = 1
            If AveragedDataCheckBox.Checked Then
                Chart.ChartGroups.Group0.ChartData.SeriesList(averagedSeriesIndex).Display = SeriesDisplayEnum.Show
            Else
                ' Hiding is skipped when the chart has a single series, so unticking averaged data
                ' never hides the only series.
                If Chart.ChartGroups.Group0.ChartData.SeriesList.Count > 1 Then Chart.ChartGroups.Group0.ChartData.SeriesList(averagedSeriesIndex).Display = SeriesDisplayEnum.Hide
            End If
            lblAveragedDataDA.Visible = AveragedDataCheckBox.Checked
            lblAveragedDataPi.Visible = AveragedDataCheckBox.Checked
        Catch ex As Exception
            Debug.DisplayError(ex, "Error in PITest.PIGraphData()")
        Finally
            _displayingGraphData = False
        End Try
    End Sub

    Private Sub AveragedData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AveragedDataCheckBox.CheckedChanged
        ' Ignored until the form reports it is initialized, so setting the checkboxes during setup
        ' does not touch the chart.
        If _isInitialized Then
            PIGraphData()
            SetChartYAxisMax(Chart)
        End If
    End Sub

    Private Sub RawData_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RawDataCheckBox.CheckedChanged
        If _isInitialized Then
            PIGraphData()
            SetChartYAxisMax(Chart)
        End If
    End Sub

    ''' <summary>
    ''' Fits the Y axis to the visible data plus 5% headroom: series 0 when raw data is ticked,
    ''' otherwise series 1. A MaxY of 2000 gives an axis maximum of 2100.
    ''' </summary>
    Private Sub SetChartYAxisMax(ByRef chart As C1Chart)
        Try
            Dim yAxisMaxRange As Double
            If Not RawDataCheckBox.Checked Then
                yAxisMaxRange = chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(1).MaxY + chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(1).MaxY * 0.05
            Else
                yAxisMaxRange = chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(0).MaxY + chart.ChartGroups(_chGroupPrm).ChartData.SeriesList(0).MaxY * 0.05
            End If
            chart.ChartArea.AxisY.Max = yAxisMaxRange
        Catch ex As Exception
            ' When the needed series does not exist, the axis is left as it was and only an info
            ' line is logged.
            Debug.Info("PiRawDataCheckChanged")
        End Try
    End Sub

    Private Sub PIData_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Reacts only to changes of window state. Ordinary resizes within one state leave the axes
        ' alone.
        If Me.WindowState <> LastWindowState Then

            ' On maximizing from Normal, the current major and minor units of all three axes are
            ' saved so they can be put back later.
            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                If Chart Is Nothing = False Then

                    prevXMajor = Chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = Chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = Chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = Chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = Chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = Chart.ChartArea.AxisY2.UnitMinor
                End If
            End If
            ' On returning from Maximized to Normal, the saved units are restored, then automatic
            ' major, minor and origin are turned on again for each axis, and the form is
            ' repainted.
            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                If Chart Is Nothing = False Then
                    Chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    Chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    Chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    Chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    Chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    Chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                    'Axis x
                    Chart.ChartArea.AxisX.AutoMajor = True
                    Chart.ChartArea.AxisX.AutoMinor = True
                    Chart.ChartArea.AxisX.AutoOrigin = True

                    'Axis y
                    Chart.ChartArea.AxisY.AutoMajor = True
                    Chart.ChartArea.AxisY.AutoMinor = True
                    Chart.ChartArea.AxisY.AutoOrigin = True

                    'Axis y2
                    Chart.ChartArea.AxisY2.AutoMajor = True
                    Chart.ChartArea.AxisY2.AutoMinor = True
                    Chart.ChartArea.AxisY2.AutoOrigin = True

                    Update()
                    Refresh()

                End If
            End If
            LastWindowState = Me.WindowState
        End If
    End Sub
End Class
End Namespace
