Imports System.ComponentModel

Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class PITest
    Inherits Global.belmemex.util.BelmemexForm

    Public Sub New(ByRef reference_object As ReferenceObjects)
        MyBase.New(reference_object, True)
        InitializeComponent()
    End Sub


    Dim taskCompleted As Boolean = False
    Dim taskIsrunning As Boolean = False
    Dim _chGroupParams As Byte = 0
    Dim _testsCompleted As Integer
    Private _inTesting As Boolean = False
    Private _MCENotRespond As Boolean

    Dim _testDataDS As DataSet

    Dim _isIndexTrans As Boolean = True
    Dim _isRatioTrans As Boolean = True

    Private _menuBar As MenuStrip = New MenuStrip
    Private _fileMenu As ToolStripMenuItem
    Private _printPreviewMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
    Private _printMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
    Private _exitMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, AddressOf exitMenu_Click, Keys.Control Or Keys.X)
    Private _saveMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save..."), Nothing, AddressOf saveMenu_Click)
    Private _viewMenu As ToolStripMenuItem

    Private _executionStatus As Integer         ' global variable to be used to track associated MCE code with calling function
    Private _utilityFunctionStatus As Integer   ' global variable to be used to track status of VB function calls

    Private _logTestCompleted As Boolean = True

    Private _rawDaRatio As Single = 0       ' used to store the da ratio
    Private _averageDaRatio As Single = 0   ' used to store the averaged da ratio
    Private _rawPiIndex As Single = 0       ' used to store the pi ratio (17 = "OVR")
    Private _averagePiIndex As Single = 0   ' used to store the averaged pi ratio (17 = "OVR")

    Private _limitChecker As New MceBufferedLowLimitChecker

    Private _displayingGraphData As Boolean = False

    Private LastWindowState As FormWindowState = FormWindowState.Minimized

#Region " Properties "
    Private Property PIDataStatus As DataStatus
    Private Property DADataStatus As DataStatus
    Private Property DALCStatus As DataLCStatus
    Private Property PILCStatus As DataLCStatus

    Public ReadOnly Property PIDAAssetSiteId As String
        Get
            Return _assetOrgSite
        End Get
    End Property

    Public ReadOnly Property PIDAAssetUUID As String
        Get
            Return _assetUUID
        End Get
    End Property

    Public ReadOnly Property PIDAGMTDateTime As String
        Get
            Return _gmtDateTime
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexAssetSectionID As Integer
        Get
            Return _belmemexAssetSectionId
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexTechClassName As String
        Get
            Return _belmemexTechClassName
        End Get
    End Property

    Public ReadOnly Property PIDABelmemexTechClassID As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property PIDATestTypeID As Integer
        Get
            Return _testTypeId
        End Get
    End Property

    Public ReadOnly Property PIDAUnitID As String
        Get
            Return "123" ' UnitId no longer used
        End Get
    End Property

    Public ReadOnly Property PIDAIsBaseline As Boolean
        Get
            Return _isBaseline
        End Get
    End Property

    Public ReadOnly Property PIDAAgentName As String
        Get
            Return _agentName
        End Get
    End Property

    Public ReadOnly Property PIDA_PIDataStatus As Integer
        Get
            Return PIDataStatus
        End Get
    End Property

    Public ReadOnly Property PIDA_DADataStatus As Integer
        Get
            Return DADataStatus
        End Get
    End Property

    Public ReadOnly Property PIDATestVoltage As Integer
        Get
            Return _testVoltage
        End Get
    End Property

    Public ReadOnly Property PIDA_DALCStatus As Integer
        Get
            Return DALCStatus
        End Get
    End Property

    Public ReadOnly Property PIDA_PILCStatus As Integer
        Get
            Return PILCStatus
        End Get
    End Property

    Public ReadOnly Property PIDAFinalPolarIndex As String
        Get
            Return _finalPolarIndex
        End Get
    End Property

    Public ReadOnly Property PIDAFinalDARatio As String
        Get
            Return _finalDARatio
        End Get
    End Property

    Public ReadOnly Property GetTestLocID As Integer
        Get
            Return _testLocItemID
        End Get
    End Property

#End Region

    Public WriteOnly Property setTestSelectionRef
        Set(ByVal value)
            _testSelection = value        ' Asset object for test being performed
        End Set
    End Property

    Public WriteOnly Property setLocation As String
        Set(ByVal Value As String)
            AssemblyLocation = Value      ' assembly location set by the calling UI
        End Set
    End Property

    Public Sub setUiRef(ByRef UI As Object)
        MyBase.UI = UI                ' reference to the main UI form
    End Sub

    Public Sub setpdoRef(ByRef pdo As Object)
        MyBase.PdO = pdo              ' reference to the PDO layer
    End Sub

    Public WriteOnly Property setReportRef
        Set(ByVal value)
            Report = value              ' reference to the Report class (used to create reports)
        End Set
    End Property

    Protected Overrides Sub OnGotFocus(ByVal e As System.EventArgs)
        ' The form's hash code is the key the main UI uses to track this open form.
        UI.openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub

    'Intercept form close event to ensure that the user has 
    'saved the data. Cancel close if the user gets an error when saving or clicks the
    'cancel button on the save Test Data prompt
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        ' SaveTest returns False on a failed save, so the form stays open instead of losing the
        ' data.
        If Not SaveTest() Then
            e.Cancel = True
        Else
            ' The form is removed from the open-form list only once the save check has passed.
            UI.openFormData.removeForm(Me.GetHashCode)
            UI.TestFormUnloading()
        End If
    End Sub

    Private Sub initMenu()
        'menu file item
        _fileMenu = _menuBar.Items.Add("&" & MultiLang.Translate("File"))
        Dim _saveTestMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Data"), Nothing, AddressOf saveMenu_Click, Keys.Control Or Keys.S)
        Dim _saveChartMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Save Graph Image As..."), Nothing, AddressOf saveBitmapMenu_Click)
        _fileMenu.DropDownItems.Add(_saveTestMenu)
        _fileMenu.DropDownItems.Add(New ToolStripSeparator)
        _fileMenu.DropDownItems.Add(_exitMenu)


        _saveChartMenu.Enabled = False
        _saveTestMenu.Enabled = False


        'add view item
        _viewMenu = _menuBar.Items.Add(MultiLang.Translate("Edit"))

        'add notes menu
        Dim notesMenu As ToolStripMenuItem = New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)
        _viewMenu.DropDownItems.Add(notesMenu)

        _viewMenu.Visible = False

        Controls.Add(_menuBar)
        MainMenuStrip = _menuBar
    End Sub



    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fileName As String = Me.Text
            ' When the caption has exactly one "|", the part after it is used as the image file
            ' name. Otherwise the whole caption is used.
            Dim names() As String = fileName.Split("|")
            If names.Length = 2 Then
                fileName = names(1).Trim
            End If
            _chartingObj.saveChartToFileDialog(Chart, fileName)
        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    Private Sub saveMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        SaveTest()
    End Sub
    Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The file menu is disabled while a test runs, which also blocks this shortcut.
        If _fileMenu.Enabled Then Me.Close()
    End Sub

    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The Edit menu is disabled during a test, which also blocks composing a message.
        If Not _viewMenu.Enabled Then Exit Sub

        ' create a communicator object to talk to the Messaging control to be used once this dialog is closed
        Dim communicator As New methodInterfaceObjects.composeDiagnosticMsg
        ' first need the control to get the reference for the control
        Dim messageControl = UI.getComponentRef("Messaging")

        ' transfer all appropriate information to the communicator
        communicator.AssetOrgSite = _assetOrgSite
        communicator.MsgTypeId = 1 ' DA diagnostic message
        communicator.BelmemexAssetSectionId = _belmemexAssetSectionId
        communicator.TestTypeID = _testTypeId
        communicator.AssetName = _assetName
        communicator.AssetUUID = _assetUUID
        ' send the compose method to the Messaging control
        messageControl.methodInterface("composeDiagnosticMsg", communicator)
    End Sub

    Private Sub ShowPatternsMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim startDel As Byte = 0

        Chart.Refresh()
    End Sub

    Private Sub ShowMarkersMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim startDel As Byte = 0

        Chart.Refresh()
    End Sub

    Private Sub changeMenuButtonCheck(ByVal menu_item As ToolStripMenuItem)
        With menu_item
            If .Checked Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub

    Private Sub AddReportInfo()
        ' Every label comes from the first row of DataAnalysis_Header, so that table must hold at
        ' least one row.
        Dim d_table As DataTable = _chartDS.Tables("ReportInfo")
        Dim d_row As DataRow

        Dim report_labels_ds As DataSet
        report_labels_ds = Report.getReportLabelDef

        d_row = d_table.NewRow
        d_row.Item("Name") = "Title"
        d_row.Item("Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Header").Rows(0).Item("Title")
        d_row.Item("Value") = Me.Text
        d_table.Rows.Add(d_row)

        d_row = d_table.NewRow
        d_row.Item("Name") = "TestName"
        d_row.Item("Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Header").Rows(0).Item("TestName")
        d_row.Item("Value") = _testName
        d_table.Rows.Add(d_row)

        d_row = d_table.NewRow
        d_row.Item("Name") = "Reporter"
        d_row.Item("Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Header").Rows(0).Item("Reporter")
        d_row.Item("Value") = _agentName
        d_table.Rows.Add(d_row)

        d_row = d_table.NewRow
        d_row.Item("Name") = "CreatedDate"
        d_row.Item("Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Header").Rows(0).Item("CreatedDate")
        d_row.Item("Value") = Format(Now(), "MM-dd-yyyy")
        d_table.Rows.Add(d_row)

        d_row = d_table.NewRow
        d_row.Item("Name") = "TestDate"
        d_row.Item("Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Header").Rows(0).Item("TestDate")
        d_row.Item("Value") = _displayDateTime
        d_table.Rows.Add(d_row)

        d_row = d_table.NewRow
        d_row.Item("Name") = "AssetName"
        d_row.Item("Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Header").Rows(0).Item("AssetName")
        d_row.Item("Value") = _assetName
        d_table.Rows.Add(d_row)

        d_row = d_table.NewRow
        d_row.Item("Name") = "AssetLocation"
        d_row.Item("Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Header").Rows(0).Item("AssetLocation")
        d_row.Item("Value") = _assetLocation
        d_table.Rows.Add(d_row)
    End Sub

    Private Sub AddGraphInfo()
        Dim d_table As DataTable = _chartDS.Tables("GraphInfo")
        Dim d_row As DataRow


        d_row = d_table.NewRow
        ' Test type "2" is labelled PI. Every other type is labelled DA.
        If _testTypeId = "2" Then
            d_row.Item("Name") = "PI"
        Else
            d_row.Item("Name") = "DA"
        End If

        d_row.Item("Type") = "XYPlot"
        d_row.Item("Displayed_Data") = ""
        d_row.Item("ShowGraph") = "True"
        d_row.Item("Displayed_Data") = ""

        Dim report_labels_ds As DataSet
        report_labels_ds = Report.getReportLabelDef
        d_row.Item("Scale_Display_Name") = report_labels_ds.Tables.Item("DataAnalysis_Report").Rows(0).Item("GraphScale")
        d_row.Item("Scale") = "FULL"
        d_table.Rows.Add(d_row)
    End Sub

    Private Sub UpdateGraphInfo()
        Dim d_table As DataTable = _chartDS.Tables("GraphInfo")
        Dim addRow As Boolean = True

        ' This needs the row added by AddGraphInfo to exist already.
        d_table.Rows(0).Item("Scale") = ""
    End Sub
    Private _testTime As Integer
    Private Sub ButtonTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonTest.Click
        RunTest()
    End Sub


    Private Sub tmrTestTime_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTestTime.Tick
        ' Static keeps this flag for the life of the form. Series visibility is therefore applied
        ' on the first tick only, once chart series exist.
        Static firstTick As Boolean = True
        If firstTick Then
            firstTick = False
            PIGraphData()
        End If

        ReadResistance()

    End Sub

    Private Sub cboTestLength_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTestLength.SelectedIndexChanged
        ' A 60 s run never reaches the 600 s reading, so the PI labels are disabled for it.
        If cboTestLength.Text = "60" Then
            lblIndex.Enabled = False
            lblAveragedDataPi.Enabled = False
            lblRawDataPI.Enabled = False
        ElseIf cboTestLength.Text = "600" Then
            lblIndex.Enabled = True
            lblAveragedDataPi.Enabled = True
            lblRawDataPI.Enabled = True
        End If
        FillOutDataGrid()
    End Sub

    Private Sub DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles DataGrid.CellDoubleClick
        e.Cancel = True
    End Sub

    Private Sub FlipMSeriesControls()

        ' M-series shows raw and averaged check boxes with averaged data on. Other types hide the
        ' raw labels and move the averaged labels into their places.
        If UI.ismseries Then
            RawData.Visible = True
            lblRawDataPI.Visible = True
            lblRawDataDA.Visible = True

            RawData.Checked = False


            AveragedData.Visible = True
            lblAveragedDataDA.Visible = False
            lblAveragedDataPi.Visible = False

            AveragedData.Checked = True
        Else
            RawData.Visible = False
            lblRawDataPI.Visible = False
            lblRawDataDA.Visible = False

            RawData.Checked = False

            AveragedData.Visible = False
            lblAveragedDataDA.Visible = True
            lblAveragedDataPi.Visible = True

            lblAveragedDataDA.Location = lblRawDataDA.Location
            lblAveragedDataPi.Location = lblRawDataPI.Location

            AveragedData.Checked = True

        End If

    End Sub

    ' Set the voltage selection list and force the selected item based on the setting in simplified mode
    Private Sub SetVoltageSelections(ByVal test_setup_dataset As DataSet)
        Try
            Dim voltages() As System.Data.DataRow = test_setup_dataset.Tables("q_belmemex_ts_list_values").Select("ts_list_id = '15'")

            Dim allow5kv As Boolean = MceInterface.GetInstance().ModuleEnabledFor5kv()
            Dim voltage As Integer = 0


            For Each voltage_row As DataRow In voltages
                voltage = CType(voltage_row.Item("ts_list_value"), Integer)
                ' Without the 5 kV module, only voltages of 1000 or less are offered.
                If allow5kv Then
                    cbVoltage.Items.Add(voltage)
                Else
                    If voltage <= 1000 Then
                        cbVoltage.Items.Add(voltage)
                    End If
                End If
            Next

            Dim get_previous_setting As Boolean = False
            If UI.runningInSimplified Then
                ' In simplified mode, station settings override the voltage saved for this asset
                ' section and test type.
                If References.UI.simplifiedmodedata.UseStationSettings Then
                    _testVoltage = References.UI.simplifiedmodedata.StationTesterVoltage
                Else
                    get_previous_setting = True
                End If
            Else
                get_previous_setting = True
            End If

            If get_previous_setting Then
                Dim params() As System.Data.DataRow = test_setup_dataset.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id = '15'")

                ' This expects at least one stored row for this section and test type. When there
                ' is none, the exception goes to the Catch and the voltage is left as it was.
                _testVoltage = CType(params(0).Item("data_value"), Integer)
            End If


            If allow5kv Then
                cbVoltage.Text = _testVoltage
            Else
                ' A stored voltage above 1000 cannot be chosen without the 5 kV module, so the
                ' first listed voltage is used instead.
                If _testVoltage <= 1000 Then
                    cbVoltage.Text = _testVoltage
                Else
                    cbVoltage.Text = cbVoltage.Items.Item(0)
                End If
            End If
        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    ' If in simplified mode then add the initial control needed for working in this mode.
    ' This includes adding the test status button to the generic simplified menu
    Private Sub AddInitialSimplifiedControls()
        Dim in_simplified As Boolean = UI.RunningInSimplified()


        If in_simplified Then
            _simplifiedTestButton = New Button()
            _simplifiedTestButton.Width = 120
            _simplifiedTestButton.Text = MultiLang.Translate("Begin Test")
            _simplifiedTestButton.Tag = New SimplifiedButtonTag("Begin Test", SimplifiedIconSelection.TEST_BEGIN_TEST, Nothing)
            AddHandler _simplifiedTestButton.Click, AddressOf ButtonTest_Click

            UI.AddButtonToSimplePanel(_simplifiedTestButton, Me.GetHashCode)
            ' In simplified mode the panel button replaces ButtonTest, and both are wired to
            ' ButtonTest_Click.
            ButtonTest.Visible = False
        End If

    End Sub

    Private Sub DoSomeStuff(ByRef pi_test_loop_save As Boolean, ByRef time_to_test As Double, ByRef beyond_midnight As Boolean, ByRef time_after_mid As Double)
        If pi_test_loop_save Then
            DADataStatus = DataStatus.CompletedTest
            PIDataStatus = DataStatus.CompletedTest

            ' Twelve readings is the full 60 s run, so the DA ratio is computed. Any other count
            ' is treated as the 600 s run and the PI index is computed.
            If _testsCompleted = 12 Then
                ' The DA part of the test is complete, calculate the DA ratio
                CalcDARatio()
            Else
                ' Calculate the PI index
                CalcPIIndex()
            End If
            ' SaveTest offers a save only when ButtonTest is disabled and _testEnded is True. Both
            ' must be set before the call and undone after it, or the loop result is not saved.
            _testEnded = True
            ButtonTest.Enabled = False

            SaveTest(True)
            _testEnded = False
            pi_test_loop_save = False
            Me.Cursor = Cursors.Default

            lblTestProgress.Text = "Starting Test"

            _testsCompleted = 0 'reset testCompleted
            ' Statuses go back to cancelled/incomplete so that a stop during the next loop is
            ' reported as a cancel, not as the previous completion.
            PIDataStatus = DataStatus.UserCancelledTest
            DADataStatus = DataStatus.UserCancelledTest
            PILCStatus = DataLCStatus.Incomplete
            DALCStatus = DataLCStatus.Incomplete

            ' ReDim without Preserve zeroes every reading but keeps both upper bounds, so the next
            ' loop fills the same columns.
            ReDim _testResults(UBound(_testResults, 1), UBound(_testResults, 2))
            _avgCount = 0
            _avgStarted = False
            _chartingObj.ClearGraphForNextTestLoop(Chart, _chGroupParams)


            ProgressBar1.Value = 0
            ' The next loop gets its own GMT timestamp. FinishTest and the log file name are keyed
            ' on it.
            _gmtDateTime = General.convertTestDateTime(Now.ToUniversalTime, _testTypeId)
            time_to_test = DateAndTime.Timer

            ' Get the current local system time, add it to AfterMidnight if necessary
            If TimeOfDay >= #11:59:55 PM# Then
                beyond_midnight = True
                time_after_mid = ClsUtil.AfterMidnight(5.0, time_to_test)

            End If

            tmrTestTime.Start()

            ButtonTest.Enabled = True
            ClsUtil.DisableX(Me)
        End If

    End Sub

    Private Sub PerformRTGTestLoopStuff(ByRef execution_status As Integer, ByRef data_quality As Integer, ByRef pi_test_loop_save As Boolean)
        '  Check to see if the MCE should do another Single Test or a PI/DA Loop Test for remote test running

        If (_testTime = 60 And _testsCompleted = 12) Or (_testTime = 600 And _testsCompleted = 120) Then
            If execution_status = MCEExecutionStatus.STATUS_USERCANCELLED Then
            Else
                pi_test_loop_save = _mceRunObj.PITestLoopSaveOn
                lblTestProgress.Text = "Starting Test"


                ' Open comm port
                execution_status = _mceRunObj.OpenHVCommport(CType(1, Short), AssemblyLocation, UI.ActiveSelection.isPractice)

                ' Discharge the motor before the test
                If (execution_status = MCEExecutionStatus.STATUS_NOERROR) And _mceRunObj.PrePITestDischarge Then
                    Dim enforce_voltage_within_range As Short = 1
                    ' The pre-test discharge enforces the voltage range only when
                    ' UseDeEnergizedVoltageCheckForPreTest is set. Otherwise 0 is passed.
                    If _mceRunObj.PrePITestDischarge And Not _mceRunObj.UseDeEnergizedVoltageCheckForPreTest Then
                        enforce_voltage_within_range = 0
                    End If

                    execution_status = _mceRunObj.DeEnergizedCheck(1, AssemblyLocation, 300, enforce_voltage_within_range, "Motor Discharge", UI.ActiveSelection.isPractice, False)
                End If

                If execution_status <> MCEExecutionStatus.STATUS_NOERROR Then
                    TestStartError()
                    Exit Sub
                Else
                    lblTestProgress.Text = "Setting Test Mode"

                    ' Set test mode
                    execution_status = _mceRunObj.SetFunction("02", AssemblyLocation, UI.ActiveSelection.isPractice)
                    If (execution_status <> MCEExecutionStatus.STATUS_NOERROR) Then
                        If (execution_status = MCEExecutionStatus.STATUS_INVALIDARGS) Then
                        ElseIf (execution_status = MCEExecutionStatus.STATUS_NOREPLY) Then
                        End If
                        TestStartError()
                        GoTo checkfordone

                    Else
                        lblTestProgress.Text = "Initializing Voltage"
                        execution_status = _mceRunObj.SetUISOWithRamping(0, AssemblyLocation, UI.ActiveSelection.isPractice)
                        If execution_status <> MCEExecutionStatus.STATUS_NOERROR Then
                            ' An error occured when attempting to initialize the Voltage, display the error to the user and exit test.
                            TestStartError()
                            Exit Sub
                        Else
                            lblTestProgress.Text = "Turning On Power Supply"
                            execution_status = _mceRunObj.SetHVPowerSupplyOn(AssemblyLocation, UI.ActiveSelection.isPractice)
                            If execution_status <> MCEExecutionStatus.STATUS_NOERROR Then
                                TestStartError()
                                Exit Sub
                            Else
                                lblTestProgress.Text = "Applying " & _testVoltage & " Volts"

                                execution_status = _mceRunObj.SetUISOWithRamping(_testVoltage, AssemblyLocation, UI.ActiveSelection.isPractice)
                                If (execution_status <> MCEExecutionStatus.STATUS_NOERROR) Then
                                    TestStartError()
                                Else
                                    'Confirm the voltage is in tolerance, return an error and exit the test if not
                                    'voltage in tolerance test
                                    lblTestProgress.Text = "Testing Voltage For Tolerance"

                                    execution_status = _mceRunObj.HVPowerToleranceCheck(_testVoltage, data_quality, AssemblyLocation, UI.ActiveSelection.isPractice)
                                    ' Only a data_quality of 2 lets the test continue. Every other
                                    ' value is handled as a start failure.
                                    If data_quality <> 2 Then
                                        TestStartError()
                                    Else
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If


        End If
checkfordone:
    End Sub


    Private Sub SetTestButtonEnabledState(ByVal is_enabled As Boolean)
        ButtonTest.Enabled = is_enabled


        '  Keep the simplified menu button in step with the test button
        If UI.runningInSimplified Then
            ' The simplified-mode button must follow the form button, because both trigger the
            ' same test handler.
            _simplifiedTestButton.Enabled = is_enabled

        End If
    End Sub

    Private Sub SetTestButtonText(ByVal button_state As Integer)
        Dim button_text As String = ""
        Dim button_icon_id As SimplifiedIconSelection = 0
        ' 0 shows Start and 1 shows Stop. Any other value leaves the text empty.
        Select Case button_state
            Case 0
                button_text = MultiLang.Translate("Start Test")
                button_icon_id = SimplifiedIconSelection.TEST_START
            Case 1
                button_text = MultiLang.Translate("Stop")
                button_icon_id = SimplifiedIconSelection.TEST_STOP
        End Select

        ButtonTest.Text = button_text

        If UI.runninginsimplified Then
            _simplifiedTestButton.Text = button_text
            UI.SimplifiedMenuController.ChangeIcon(_simplifiedTestButton, button_icon_id)
        End If
    End Sub

    Private Sub EndTest()
        Try
            Dim completion_status As Integer
            Dim caption As String = ""
            Dim msg_text As String = ""
            Dim msg_icon As MessageBoxIcon = MessageBoxIcon.Information


            Dim newRow As DataRow = _aalcAATemplateDS.Tables(0).NewRow

            SetTestButtonEnabledState(False)


            ' Grid row r holds the reading at 5 × r seconds, with row 0 as the header. So row
            ' _testsCompleted is the last reading row.
            DataGrid.ActiveSheet.ActiveRowIndex = _testsCompleted


            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White

            ' clear the limit checker buffer, allowing new datasets to be checked
            _limitChecker.ClearBuffer()
            ' Checks run in this order, so a user stop wins over a low-limit, tolerance or
            ' response failure flagged at the same time. A full run counts as completed only when
            ' no earlier flag is set.
            If _userStopTest = True Then 'The user canceled the Test
                ' Each reading is 5 s apart, so for example 24 completed readings are reported as
                ' 120 seconds.
                lblTestProgress.Text = MultiLang.TranslateFormat("User Stopped at {0} seconds", _testsCompleted * 5)
                caption = MultiLang.Translate("User Stopped")
                msg_text = MultiLang.TranslateFormat("User stopped test at {0} seconds", _testsCompleted * 5)
                msg_icon = MessageBoxIcon.Exclamation
                TestError = False

            ElseIf _lowLimitError Then
                lblTestProgress.Text = MultiLang.TranslateFormat("Low Limit Error at {0} seconds", _testsCompleted * 5)
                TestError = True
            ElseIf _toleranceFail Then
                caption = MultiLang.Translate("Voltage Tolerance Error")
                msg_text = MultiLang.Translate("Selected voltage is unavailable. Retest. If problem persists contact BelmeMex.") & vbNewLine &
                        MultiLang.TranslateFormat("Test stopped at  {0} seconds. Test will not be saved.", _testsCompleted * 5)
                msg_icon = MessageBoxIcon.Error
                TestError = True
            ElseIf _testsCompleted >= _maxTests Then

                ' MCE test completed normally
                lblTestProgress.Text = MultiLang.Translate("Test Completed")
                caption = MultiLang.Translate("Test Completed")
                msg_text = MultiLang.Translate("Test Completed")
                msg_icon = MessageBoxIcon.Information

            ElseIf _MCENotRespond Then
                caption = MultiLang.Translate("Test Stopped")
                msg_text = MultiLang.Translate("MCE Stopped Responding.")
                lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", _testsCompleted * 5)
                msg_icon = MessageBoxIcon.Error
                TestError = True
            Else
                'Poor Data Quality
                caption = MultiLang.Translate("Test Stopped")
                msg_text = MultiLang.TranslateFormat("Test stopped early at {0} seconds", _testsCompleted * 5)
                msg_icon = MessageBoxIcon.Exclamation
                TestError = True
            End If

            ' Calculate the DA ratio if the user cancels at a time before the ratio is calculated
            If DADataStatus = DataStatus.UserCancelledTest Or _testsCompleted < 12 Then CalcDARatio()
            ' Calculate the PI index
            CalcPIIndex()

            ' After the calculations are done, run the de-energized motor check
            completion_status = _mceRunObj.DeEnergizedCheck(CType(1, Short), AssemblyLocation, CType(1, Short), CType(0, Short), "De-Energized Motor Check", UI.ActiveSelection.isPractice, Not _mceRunObj.RtgTestLoopOn)

            If completion_status = MCEExecutionStatus.STATUS_USERCANCELLED Then
                Dim error_msg As String = MultiLang.Translate("User stopped test.")
                Dim error_caption As String = MultiLang.Translate("Test Stopped")
                MessageBox.Show(error_msg, error_caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            _closeOnExit = False
            ' Present the message last so it doesn't interupt the de-energize message
            Me.TopMost = True
            If Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Normal
            Else
                Me.WindowState = Me.WindowState
            End If
            Me.BringToFront()
            Me.TopMost = False

            If _lowLimitError Then
                ' A low-limit failure uses its own dialog, given the voltage and the stop time in
                ' seconds.
                LowLimitErrorMessage.Display(_testVoltage, CInt(_testsCompleted * 5))
            Else
                MessageBox.Show(msg_text, caption, MessageBoxButtons.OK, msg_icon)
            End If

            ' ensure that the last test is shown in the grid
            DataGrid.ShowCell(0, 0, _testsCompleted + 1, 0, VerticalPosition.Bottom, HorizontalPosition.Left)

            ProgressBar1.Visible = False
            ButtonTest.Visible = False
            btnExit.Visible = True
            ClsUtil.EnableX(Me)
            _exitMenu.Enabled = True

            UI.TestEnded()
            AddChartInfo()
            AddReportInfo()
            AddGraphInfo()


            _printPreviewMenu.Visible = True
            _printMenu.Visible = True

            EnableMenuBar()
            _saveMenu.Visible = True
            _testEnded = True
            If UI.runninginsimplified Then
                _simplifiedTestButton.Visible = False
            End If


        Catch ex As Exception
            DisplayError(ex)
        End Try

    End Sub

    ''' <summary>
    ''' By default the motor is discharged after a failed start. The log file is renamed with this
    ''' run's GMT time. _logTestCompleted is cleared so FinishTest at closing records the test as
    ''' not completed.
    ''' </summary>
    Private Sub TestStartError(Optional ByVal is_require_discharge As Boolean = True, Optional ByVal execution_status As Integer = 0)
        Dim status_message As New ExecutionStatusMessageBuilder(execution_status)

        MsgBox(status_message.getStatusMessage, MsgBoxStyle.Exclamation, status_message.getMessgeCaption)

        If is_require_discharge Then
            _mceRunObj.DeEnergizedCheck(1, AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True)
        End If

        _closeOnExit = False

        Me.Cursor = Cursors.Default


        SetTestButtonText(0)

        cboTestLength.Visible = True
        cboTestLength.Enabled = True
        lblTestLength.Visible = False
        SetTestButtonEnabledState(True)

        DataGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always

        ClsUtil.EnableX(Me)
        _exitMenu.Enabled = True
        EnableMenuBar()

        UI.TestEnded()

        _logTestCompleted = False

        Dim logviewer = UI.getComponentRef("logviewer")
        UI.activeSelection.actualLogFileTime = _gmtDateTime
        If logviewer IsNot Nothing Then
            logviewer._fileManager.editLogFileName(UI.activeSelection.initialLogFileName, UI.activeSelection.actualLogFileTime, 1, UI)
        End If

    End Sub

    Private Function DataIsMSeries() As Boolean
        ' Reads the first scalar data row, so at least one must exist. Tech type 7 counts as
        ' M-series.
        Dim d_row As DataRow = _testDataDS.Tables.Item("q_belmemex_test_scalar_data").Select("")(0)
        If d_row.Item("belmemex_tech_type_id") = 7 Then
            Return True
        Else
            Return False
        End If
    End Function

    ' Returns the averaged DA ratio
    Private Function GetCorrectDaRatio() As Single
        Return _averageDaRatio
    End Function

    ' Returns the averaged PI index
    Private Function GetCorrectPiIndex() As Single
        Return _averagePiIndex
    End Function

    Private Sub CalcDARatio()
        ' calculate the DA ratio, set the raw and averaged DA data labels according to those ratios
        If DADataStatus = DataStatus.CompletedTest Then
            ' Column i of _testResults holds the reading at (i + 1) × 5 seconds. So column 5 is 30
            ' s, column 11 is 60 s and column 119 is 600 s. Row 0 is raw and row 1 is averaged.
            _rawDaRatio = _testResults(0, 11) / _testResults(0, 5) ' Raw DA value [Resist(60 sec)]/[Resist(30 sec)]
            _averageDaRatio = _testResults(1, 11) / _testResults(1, 5) ' Average DA value [Resist(60 sec)]/[Resist(30 sec)]
            lblRawDataDA.Text = ResolutionFormatter.FormatValueForResolution(_rawDaRatio, 24, 3, -1, 3) ' format the raw da value and enter it into the label
            lblAveragedDataDA.Text = ResolutionFormatter.FormatValueForResolution(_averageDaRatio, 24, 3, -1, 3) ' format the averaged da value and enter it into the label

            _mceRunObj.LogDA(_rawDaRatio, -1, _averageDaRatio, _rawDaRatio, AssemblyLocation, UI.ActiveSelection.isPractice)
        Else
            ' DA test failed; set ratio values equal to test status to allow proper errors to be applied to DA/PI test
            _rawDaRatio = CInt(DADataStatus)
            _averageDaRatio = CInt(DADataStatus)
        End If

        AddDAAlertAlarm()

    End Sub

    Private Sub CalcPIIndex()
        Try

            If PIDataStatus = DataStatus.CompletedTest Then
                ' Needs a completed 600 s run. Column 119 (600 s) is divided by column 11 (60 s),
                ' raw from row 0 and averaged from row 1.
                _rawPiIndex = _testResults(0, 119) / _testResults(0, 11)    ' Raw PI value [Resist(600 sec)]/[Resist(60 sec)]
                _averagePiIndex = _testResults(1, 119) / _testResults(1, 11)    ' Average PI value [Resist(600 sec)]/[Resist(60 sec)]

                lblRawDataPI.Text = ResolutionFormatter.FormatValueForResolution(_rawPiIndex, 56, 3, -1, 3)  ' format the raw pi value and enter it into the label
                lblAveragedDataPi.Text = ResolutionFormatter.FormatValueForResolution(_averagePiIndex, 56, 3, -1, 3)  ' format the average pi value and enter it into the label

                _mceRunObj.LogPI(_rawPiIndex, -1, _averagePiIndex, _rawPiIndex, AssemblyLocation, UI.ActiveSelection.isPractice)
            Else
                ' PI test has failed; set the index equal to the PI data status to allow the main UI to display the error code for this test
                _rawPiIndex = CInt(PIDataStatus)
                _averagePiIndex = CInt(PIDataStatus)
            End If

            ' insure that the PI status codes are handled first
            If DADataStatus = DataStatus.Overranged And Not PIDataStatus = DataStatus.Tripped Then
                PIDataStatus = DataStatus.Overranged
            End If

            AddPIAlertAlarm()

        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Function LookupExceptionString(ByVal data_status As Integer) As String
        Try
            ' from database code
            Dim msg As String = ""
            Return _aaObject.lookupException(data_status, msg)

        Catch ex As Exception
            DisplayError(ex)
            Return MultiLang.Translate("Error")
        End Try
    End Function


    ''' <summary>
    ''' Same averaging as PiDaAveraging, but errors are reported through DisplayError instead of
    ''' being dropped.
    ''' </summary>
    Private Sub PiDaAveraging_2()
        ' This Averaging works on the theory that we have the number of tests going into the test profile ~60, ~600

        Try
            Dim i As Integer, j As Integer, k As Integer, n As Integer
            Dim summation As Double, wavg As Double
            Dim checkDAFeasibility As String
            Dim weight As Double
            Dim useStdDA As Double = 15         ' GE_std_da provides the number of tests that a da must complete before it is valid  = 15
            ' Set the value of the Polarization Index that indicates proping the fuse  = .67  says that GE manual
            Dim setPiFuseValue As Double = 20000
            Dim piMinVal As Double = 100

            summation = 0
            ' Weighted average of the last _avgCount readings, newest first. The five newest weigh
            ' 1 each, then 0.9 down to 0.1, and the fifteenth weighs 0.05. With all 15 slots in
            ' use the weights total 5 + 4.5 + 0.05 = 9.55. Fifteen readings that all equal R
            ' therefore give (9.55 × R) / 9.55 = R.
            wavg = _testResults(0, _testsCompleted)
            ' Set the checkDAFeasibility value to test on a running sum of the test results, allowing the test to be rerun if insufficent number of good data exists
            checkDAFeasibility = _testResults(0, _testsCompleted)

            ' Averaging is off until a reading reaches 20000. Until then, row 1 of _testResults
            ' just copies the raw reading.
            If checkDAFeasibility >= setPiFuseValue Then
                ' Fuse has blown, set AvgStarted to true to allow good averages to be taken; .67 says that GE manual
                _avgStarted = True
            End If

            If _avgStarted Then
                ' A reading of 100 or less clears the count and stops averaging. The count is then
                ' raised to 1 just below, so this reading is averaged on its own. Averaging
                ' resumes only after another reading of 20000 or more.
                If wavg <= 100 Then
                    ' reset avgCount if the values are below what is considered good data
                    _avgCount = 0
                    _avgStarted = False
                End If
                ' The window grows by one reading per call and caps at 15. k therefore steps back
                ' at most to the first reading taken since averaging started.
                If _avgCount < useStdDA Then
                    ' increase the number of good tests to average by 1 and update avgCount
                    _avgCount += 1
                End If

                weight = 0
                If _testsCompleted <> 0 Then
                    ' TESTS HAVE BEEN COMPLETED, CHECK THE TIMINGS OF THE TESTS

                    j = _testsCompleted - (_avgCount - 1)
                    k = _testsCompleted
                    n = 0
                    'Average over _avgCount datapoint less the 20% 
                    For i = 1 To _avgCount
                        Select Case n
                            Case 5
                                wavg = 0.9 * _testResults(0, k)
                                weight = weight + 0.9
                            Case 6
                                wavg = 0.8 * _testResults(0, k)
                                weight = weight + 0.8
                            Case 7
                                wavg = 0.7 * _testResults(0, k)
                                weight = weight + 0.7
                            Case 8
                                wavg = 0.6 * _testResults(0, k)
                                weight = weight + 0.6
                            Case 9
                                wavg = 0.5 * _testResults(0, k)
                                weight = weight + 0.5
                            Case 10
                                wavg = 0.4 * _testResults(0, k)
                                weight = weight + 0.4
                            Case 11
                                wavg = 0.3 * _testResults(0, k)
                                weight = weight + 0.3
                            Case 12
                                wavg = 0.2 * _testResults(0, k)
                                weight = weight + 0.2
                            Case 13
                                wavg = 0.1 * _testResults(0, k)
                                weight = weight + 0.1
                            Case 14
                                wavg = 0.05 * _testResults(0, k)
                                weight = weight + 0.05
                            Case Else
                                wavg = 1 * _testResults(0, k)
                                weight = weight + 1
                        End Select
                        ' wavg = the weighted average value of DA, value progressively shifted towards the latest test value
                        summation = summation + wavg
                        k = k - 1
                        n = n + 1
                    Next

                    summation = summation / weight
                    wavg = summation
                    checkDAFeasibility = wavg
                End If
            End If

            ' Row 1 of _testResults always gets a value for this reading: either the raw reading
            ' or the weighted average. CalcDARatio and CalcPIIndex read row 1 as the averaged
            ' series.
            _testResults(1, _testsCompleted) = checkDAFeasibility

        Catch ex As Exception
            DisplayError(ex)
        End Try
    End Sub

    Private Sub PiDaAveraging()

        ' Any runtime error jumps to the handler and leaves the sub. Row 1 then keeps whatever it
        ' held for this reading.
        On Error GoTo err_piDA_Averaging
        Dim i As Integer, j As Integer, k As Integer, n As Integer
        Dim summation As Double, wavg As Double
        Dim checkDAFeasibility As String
        Dim weight As Double
        Dim useStdDA As Double = 15         ' GE_std_da provides the number of tests that a da must complete before it is valid  = 15
        ' Set the value of the Polarization Index that indicates proping the fuse  = .67  says that GE manual
        'GE manual specifies fuse blown at 100 G-ohms, but it is better to be set as 200 G-ohms  
        Dim setPiFuseValue As Double = 20000
        Dim piMinVal As Double = 100

        summation = 0
        ' Same rules as PiDaAveraging_2: equal weights for the five newest readings, then tapering
        ' to 0.05, with at most 15 readings. Averaging starts at 20000 and resets at 100 or less.
        wavg = _testResults(0, _testsCompleted)

        ' Set the checkDAFeasibility value to test on a running sum of the test results, allowing the test to be rerun if insufficent number of good data exists
        checkDAFeasibility = _testResults(0, _testsCompleted)

        If checkDAFeasibility >= setPiFuseValue Then
            ' Fuse has blown, set AvgStarted to true to allow good averages to be taken; .67 says that GE manual
            _avgStarted = True
        End If

        If _avgStarted Then
            If wavg <= 100 Then
                ' reset avgCount if the values are below what is considered good data
                _avgCount = 0
                _avgStarted = False
            End If
            If _avgCount < useStdDA Then
                ' increase the number of good tests to average by 1 and update avgCount
                _avgCount += 1
            End If

            weight = 0
            If _testsCompleted <> 0 Then
                ' TESTS HAVE BEEN COMPLETED, CHECK THE TIMINGS OF THE TESTS

                j = _testsCompleted - (_avgCount - 1)
                k = _testsCompleted
                n = 0

                'Average over _avgCount datapoint less the 20%
                For i = 1 To _avgCount
                    Select Case n
                        Case 5
                            wavg = 0.9 * _testResults(0, k)
                            weight = weight + 0.9
                        Case 6
                            wavg = 0.8 * _testResults(0, k)
                            weight = weight + 0.8
                        Case 7
                            wavg = 0.7 * _testResults(0, k)
                            weight = weight + 0.7
                        Case 8
                            wavg = 0.6 * _testResults(0, k)
                            weight = weight + 0.6
                        Case 9
                            wavg = 0.5 * _testResults(0, k)
                            weight = weight + 0.5
                        Case 10
                            wavg = 0.4 * _testResults(0, k)
                            weight = weight + 0.4
                        Case 11
                            wavg = 0.3 * _testResults(0, k)
                            weight = weight + 0.3
                        Case 12
                            wavg = 0.2 * _testResults(0, k)
                            weight = weight + 0.2
                        Case 13
                            wavg = 0.1 * _testResults(0, k)
                            weight = weight + 0.1
                        Case 14
                            wavg = 0.05 * _testResults(0, k)
                            weight = weight + 0.05
                        Case Else
                            wavg = 1 * _testResults(0, k)
                            weight = weight + 1
                    End Select
                    ' wavg = the weighted average value of DA, value progressively shifted towards the latest test value

                    summation = summation + wavg
                    k = k - 1
                    n = n + 1
                Next i

                summation = summation / weight
                wavg = summation
                checkDAFeasibility = wavg
            End If
        End If

        _testResults(1, _testsCompleted) = checkDAFeasibility
        Exit Sub

err_piDA_Averaging:
        Dim Errnum As Integer
        Errnum = Err.Number
        Exit Sub
        Resume
    End Sub

    Private Sub FillOutDataGrid()
        Dim totalTime As Integer = CType(cboTestLength.Text, Integer)  ' = 60 or 600 seconds
        ' Each row is one 5 s reading. So 60 s gives 12 reading rows and 600 s gives 120, plus the
        ' header row.
        Dim totalTimes5 As Integer = totalTime / 5      ' Used a 5 second interval
        Dim dgCount As Integer = DataGrid.ActiveSheet.RowCount


        'delete the extra rows
        If dgCount > totalTimes5 + 1 Then
            ' We have shrunk the data window size from 600 to 60 seconds, remove the extra rows
            While DataGrid.ActiveSheet.RowCount > totalTimes5 + 1
                dgCount = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.RemoveRows(dgCount - 1, 1)
            End While


        ElseIf dgCount < totalTimes5 + 1 Then
            'add the rows if necessary
            'The data window has been expanded from 60 to 600 seconds, add the necessary extra empty rows
            While DataGrid.ActiveSheet.RowCount < totalTimes5 + 1
                dgCount = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.AddRows(dgCount, 1)
            End While
        End If

        'Generate the sheduled time in column 1 in seconds
        For tempCount As Integer = 0 To totalTimes5 - 1
            ' Row r is labelled 5 × r seconds, matching the reading index used by EndTest and the
            ' ratio calculations.
            DataGrid.ActiveSheet.Cells(tempCount + 1, 0).Text = 5 + (tempCount * 5)
        Next tempCount
        DataGrid.ShowCell(0, 0, 0, 0, VerticalPosition.Top, HorizontalPosition.Left) ' show the top of the data grid to start off.

    End Sub
    Private Sub DissableMenuBar()
        _fileMenu.Enabled = False
        _viewMenu.Enabled = False
    End Sub

    Private Sub EnableMenuBar()
        _fileMenu.Enabled = True
        _viewMenu.Enabled = True
    End Sub

    'start the save test process
    '-If there is error in saving the Data, return False
    '-Return True when the Data is either not taken or being saved OK
    Private Function SaveTest(Optional ByVal pi_test_loop_save As Boolean = False) As Boolean
        Try
            Dim result As DialogResult
            Dim testSaved As Boolean

            ' Returns True when there is nothing to save, when the data was already saved, or when
            ' the user declines. Close and loop code read True as "may proceed".
            If _isSaved Then Return True

            ' Save is offered only after a test has ended with the test button disabled. A voltage
            ' tolerance failure is never saved.
            If Not ButtonTest.Enabled And Not _toleranceFail And _testEnded Then


                'open save form
                If pi_test_loop_save Then
                    result = DialogResult.Yes
                Else
                    result = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                End If

                If result = DialogResult.Cancel Then Return False

                If result = DialogResult.Yes Then
                    clsSave = New ClsSaveMCEData(References)
                    Me.Cursor = Cursors.WaitCursor
                    clsSave.setParentForm = Me
                    ClsUtil.DisableX(Me)
                    '****** Save data for PI DA
                    testSaved = clsSave.SavePIDATest(_testResults, _testsCompleted, Nothing)
                    Me.Cursor = Cursors.Default

                    If pi_test_loop_save Then
                        If testSaved Then
                            lblTestProgress.Text = MultiLang.Translate("Save Completed")
                        Else
                            lblTestProgress.Text = MultiLang.Translate("Test Save Failed")
                        End If

                    Else
                        If testSaved Then
                            MessageBox.Show(MultiLang.Translate("Save Completed"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            clsSave.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                            _isSaved = True
                        Else
                            MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            ClsUtil.EnableX(Me)
                            ' False makes OnClosing cancel the close, so the form stays open with
                            ' the error shown.
                            Return False 'return false to stop closing to let user see the error message
                        End If
                    End If

                End If

            End If
            ClsUtil.EnableX(Me)


        Catch ex As Exception
            ClsUtil.EnableX(Me)
            DisplayError(ex)
            Return False
        End Try
        Return True
    End Function

    'Form caption
    Private Sub FormHeading()
        Dim strHead As String
        Dim percentD As Single

        ' Percent of readings done. For example, 30 of 120 gives 25. The Integer division here
        ' yields a Double, so there is no truncation.
        percentD = _testsCompleted / _maxTests * 100

        strHead = MultiLang.TranslateFormat("PI Test: {0}% - ({1} - {2})", ResolutionFormatter.DecimalFormat(percentD, 2), _assetName, _displayDateTime)
        Me.Text = strHead
    End Sub


    Public Sub updateAssetInfo(asset_UUID As String, asset_org_site As String, as_db_site As String, as_db_id As String, as_type_code As String, asset_dataset As DataSet)
        If asset_UUID <> _assetUUID Or asset_org_site <> _assetOrgSite Or as_db_id <> _asDBId Or as_db_site <> _asDBSite Or as_type_code <> _asTypeCode Then
            Exit Sub
        End If


    End Sub

    Private Sub cbVoltage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbVoltage.SelectedIndexChanged
        ' Every selection change updates _testVoltage, which the start-up ramp and tolerance check
        ' use.
        _testVoltage = Integer.Parse(cbVoltage.Text)
    End Sub

    Private Sub PITest_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.Cancel Then Exit Sub
        ' Close the session in the RunningDB
        _mceRunObj.FinishTest(_gmtDateTime, _logTestCompleted)

        ' refresh history data in testpanel after closing
        If Not TestError Then

            clsSave = New ClsSaveMCEData(References)
            clsSave.RefreshHistoryAfterClosing(Nothing)

        End If
    End Sub

    Private Sub PIGraphData()
        ' Setting RawData.Checked below raises CheckedChanged, which calls back into this sub. The
        ' flag stops that second pass.
        If _displayingGraphData Then Exit Sub

        Try
            _displayingGraphData = True
            ' At least one series must stay visible. If both are cleared, raw data is switched
            ' back on.
            If Not RawData.Checked And Not AveragedData.Checked Then
                'Must have either Raw or Averaged data displayed
                RawData.Checked = True
            End If
            If Chart.ChartGroups.Group0.ChartData.SeriesList.Count > 0 Then
                If RawData.Checked Then
                    Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                Else
                    Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                End If
            End If
            lblRawDataDA.Visible = RawData.Checked
            lblRawDataPI.Visible = RawData.Checked
            If Chart.ChartGroups.Group0.ChartData.SeriesList.Count > 1 Then
                If AveragedData.Checked Then
                    Chart.ChartGroups.Group0.ChartData.SeriesList(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
                Else
                    Chart.ChartGroups.Group0.ChartData.SeriesList(1).Display = C1.Win.C1Chart.SeriesDisplayEnum.Hide
                End If
            End If
            lblAveragedDataDA.Visible = AveragedData.Checked
            lblAveragedDataPi.Visible = AveragedData.Checked

        Catch ex As Exception
            DisplayError(ex, "Error in PITest.PIGraphData()")
        Finally
            _displayingGraphData = False
        End Try

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        Me.Close()

    End Sub

    Private Sub RawData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RawData.CheckedChanged
        PIGraphData()
        SetChartYAxisMax(Me.Chart)
    End Sub

    Private Sub AveragedData_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AveragedData.CheckedChanged
        PIGraphData()
        SetChartYAxisMax(Me.Chart)
    End Sub

    ' Set the y-axis max of the data graph to the Y max of the displayed data (stops the graph from auto-scaling)
    Private Sub SetChartYAxisMax(ByRef chart_obj As C1.Win.C1Chart.C1Chart)
        Try
            Dim y_max As Double
            If Not Me.RawData.Checked Then
                ' The axis top is set 5% above the largest visible value. For a MaxY of 2000 that
                ' gives 2100. The averaged series (index 1) is used only when raw data is hidden.
                y_max = chart_obj.ChartGroups(_chGroupParams).ChartData.SeriesList(1).MaxY + (chart_obj.ChartGroups(_chGroupParams).ChartData.SeriesList(1).MaxY * 0.05)
            Else
                y_max = chart_obj.ChartGroups(_chGroupParams).ChartData.SeriesList(0).MaxY + (chart_obj.ChartGroups(_chGroupParams).ChartData.SeriesList(0).MaxY * 0.05)
            End If
            chart_obj.ChartArea.AxisY.Max = y_max
        Catch
            Debug.Info("PiRawDataCheckChanged")
        End Try

    End Sub

    Private Sub PITest_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' LastWindowState starts as Minimized, so the first resize only records the state.
            If Me.WindowState <> LastWindowState Then
                ' Axis units are stored when going from Normal to Maximized and put back when
                ' returning. The axes are then switched to auto-scaling.
                If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then
                    If Chart IsNot Nothing Then   ' copy the zoomed x's and y scales to restore
                        prevXMajor = Chart.ChartArea.AxisX.UnitMajor
                        prevXMinor = Chart.ChartArea.AxisX.UnitMinor
                        prevYMajor = Chart.ChartArea.AxisY.UnitMajor
                        prevYMinor = Chart.ChartArea.AxisY.UnitMinor
                        prevY2Major = Chart.ChartArea.AxisY2.UnitMajor
                        prevY2Minor = Chart.ChartArea.AxisY2.UnitMinor
                    End If
                End If
                If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then
                    If Chart IsNot Nothing Then     ' restore the zoomed x's and y scale settings
                        Chart.ChartArea.AxisX.UnitMajor = prevXMajor
                        Chart.ChartArea.AxisX.UnitMinor = prevXMinor
                        Chart.ChartArea.AxisY.UnitMajor = prevYMajor
                        Chart.ChartArea.AxisY.UnitMinor = prevYMinor
                        Chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                        Chart.ChartArea.AxisY2.UnitMinor = prevY2Minor
                        Chart.ChartArea.AxisX.AutoMajor = True
                        Chart.ChartArea.AxisX.AutoMinor = True
                        Chart.ChartArea.AxisX.AutoOrigin = True
                        Chart.ChartArea.AxisY.AutoMajor = True
                        Chart.ChartArea.AxisY.AutoMinor = True
                        Chart.ChartArea.AxisY.AutoOrigin = True
                        Chart.ChartArea.AxisY2.AutoMajor = True
                        Chart.ChartArea.AxisY2.AutoMinor = True
                        Chart.ChartArea.AxisY2.AutoOrigin = True
                        Me.Update()
                        Me.Refresh()
                    End If
                End If

                LastWindowState = Me.WindowState
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Error in PI Test form resize"), MultiLang.Translate("PI Test"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

End Class
End Namespace
