' Drives a two-group DC test screen: it shows the test voltage and ambient temperature, starts,
' stops and retests through the injected ComboTestController, and paints each result into fixed
' rows of a Spread grid. The controller pushes progress and results back through TestStatusUpdater
' events, which are routed to the Display* methods. The Display*State methods switch buttons
' between the pre-test, in-progress and completed layouts. In simplified mode a parallel set of
' panel buttons is driven alongside the form's own buttons. Each painted row keeps its TestResult
' in the row Tag, which repainting, highlighting and retests all read back.
Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports belmemex.util

Namespace belmemex.mce
Public Class FormComboTest
    ''' <summary>
    ''' Translated once per form instance and used by SetTextOnGrid as the placeholder value for
    ''' rows that have no result yet.
    ''' </summary>
    Private NONETAKEN As String = MultiLang.Translate("none taken")
    Private OHMS As String = MultiLang.Translate("ohms")
    ''' <summary>
    ''' Back colour of the single highlighted row; DeHighLightRow removes it by repainting the row
    ''' from its stored result.
    ''' </summary>
    Private HIGHLIGHT_COLOR As System.Drawing.Color = System.Drawing.Color.LightSteelBlue

    Private _controller As ComboTestController
    Private _testSetup As DataSet
    ''' <summary>
    ''' Grid row resolved by AddRowToGrid for the latest result; it is reset to 0 at the start of
    ''' every AddRowToGrid call.
    ''' </summary>
    Private _currentRow As Integer = 1
    Private _statusUpdaterRegistry As Dictionary(Of Integer, TestStatusUpdater)
    Private _ambientTemperature As Single

    Private _testButton As New Button
    Private _upButton As New Button
    Private _downButton As New Button
    Private _retestButton As New Button
    Private _stopButton As New Button
    Private _saveButton As New Button

    ''' <summary>
    ''' Voltage passed to the controller when a test starts; it is kept in step with the voltage
    ''' combo box by cboxVoltage_SelectedIndexChanged.
    ''' </summary>
    Private _selectedVoltage As Integer = 500

    ''' <summary>
    ''' The grid labels are written first so the later state methods have rows to hide, show and
    ''' highlight; _selectedVoltage must be final before PopulateVoltageBox so the matching list
    ''' entry can be preselected.
    ''' </summary>
    Public Sub New(ByRef referenceObject As ReferenceObjects, ByRef controller As ComboTestController, ByVal testSetup As DataSet)

        MyBase.New(referenceObject, True)
        InitializeComponent()

        _controller = controller
        _testSetup = testSetup

        _statusUpdaterRegistry = New Dictionary(Of Integer, TestStatusUpdater)

        totalProgressBar.Maximum = 100
        subtestProgressBar.Maximum = 100
        testProgressPanel.Visible = False

        Me.DisplayState("")

        Me.FillOutDataGrid()

        ' The simplified panel buttons must exist before DisplayPreTestState, because the
        ' Show*Button helpers toggle them in simplified mode.
        If UI.runninginsimplified Then
            InitializeSimplifiedControls()

            If UI.simplifiedmodedata.UseStationSettings Then
                _selectedVoltage = UI.simplifiedmodedata.StationTesterVoltage
                tboxTemp.Text = UI.simplifiedmodedata.StationTesterTemperature
            End If
        End If
        ' In simplified mode with station settings these calls return the same station values
        ' assigned just above; otherwise they read the test setup or fall back to 500 volts and 40
        ' degrees.
        _ambientTemperature = GetTemperature(_testSetup)
        _selectedVoltage = GetVoltage(_testSetup)
        PopulateVoltageBox()
        EnableCustomParameterFields()
        Me.DisplayPreTestState()
        ' Overwrites whatever the station block wrote, so the text box always starts with the
        ' value GetTemperature chose.
        tboxTemp.Text = _ambientTemperature

    End Sub

    ''' <summary>
    ''' Station settings take precedence in simplified mode; otherwise the first matching setup row
    ''' with ts_nc_id 15 supplies the voltage, and an empty match gives 500.
    ''' </summary>
    Private Function GetVoltage(ByVal testSetup As DataSet) As Integer
        If UI.runningInSimplified Then
            With References.UI.simplifiedmodedata
                If .UseStationSettings Then
                    Return .StationTesterVoltage
                End If
            End With
        End If

        ' The filter compares every column as a quoted string, so the setup table must hold
        ' matching values for the section, test type and ts_nc_id; only the first matching row is
        ' read.
        Dim voltageRows() As DataRow = testSetup.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '4' and test_type_id = '" & 7 & "' and ts_nc_id = '15'")
        If voltageRows.Length > 0 Then
            Return CInt(voltageRows(0).Item("data_value"))
        Else
            Return 500
        End If
    End Function
    ''' <summary>
    ''' Mirrors GetVoltage but reads the row with ts_nc_id 16 and converts it with CSng, falling
    ''' back to 40.0 when no row matches.
    ''' </summary>
    Private Function GetTemperature(ByVal testSetup As DataSet) As Single
        If UI.runninginsimplified Then
            With References.UI.simplifiedmodedata
                If .UseStationSettings Then
                    Return .StationTesterTemperature
                End If
            End With
        End If
        Dim voltageRows() As DataRow = testSetup.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '4' and test_type_id = '" & 7 & "' and ts_nc_id = '16'")
        If voltageRows.Length > 0 Then
            Return CSng(voltageRows(0).Item("data_value"))
        Else
            Return 40.0
        End If
    End Function
    ''' <summary>
    ''' Fills the combo box from the list-value rows with ts_list_id 15 and selects the entry equal
    ''' to _selectedVoltage; if none matches, nothing is selected and _selectedVoltage keeps its
    ''' value.
    ''' </summary>
    Private Sub PopulateVoltageBox()
        Dim voltageRows As DataRow() = _testSetup.Tables("q_belmemex_ts_list_values").Select("ts_list_id = '15'")
        For Each row As DataRow In voltageRows
            Me.cboxVoltage.Items.Add(row.Item("ts_list_value"))

            ' Late-bound comparison of the row value with an Integer; setting SelectedIndex raises
            ' SelectedIndexChanged, which writes the same item back into _selectedVoltage.
            If row.Item("ts_list_value") = _selectedVoltage Then
                Me.cboxVoltage.SelectedIndex = cboxVoltage.Items.Count - 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' SelectedItem is the raw list value and is converted to Integer on assignment; a value that
    ''' cannot convert throws here.
    ''' </summary>
    Private Sub cboxVoltage_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboxVoltage.SelectedIndexChanged
        _selectedVoltage = cboxVoltage.SelectedItem
    End Sub

    ''' <summary>
    ''' The temperature handlers are attached here with AddHandler, so calling this more than once
    ''' would validate each edit more than once.
    ''' </summary>
    Private Sub EnableCustomParameterFields()
        gbTemp.Enabled = True
        AddHandler tboxTemp.LostFocus, AddressOf tboxTemp_LostFocus
        AddHandler tboxTemp.KeyUp, AddressOf tboxTemp_KeyUp
        gbVoltage.Enabled = True
    End Sub
    ''' <summary>
    ''' Validation happens when focus leaves the box, which also covers the Enter key because
    ''' tboxTemp_KeyUp moves focus to the next control.
    ''' </summary>
    Private Sub tboxTemp_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.VerifyTemperature(Me.tboxTemp.Text)
    End Sub
    Private Sub tboxTemp_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            MyBase.SelectNextControl(Me.tboxTemp, True, True, False, True)
        End If
    End Sub
    ''' <summary>
    ''' On failure the error is shown and _ambientTemperature is left unchanged; in both cases the
    ''' box is rewritten with whatever the checker returned, so the user sees the value it produced.
    ''' </summary>
    Private Sub VerifyTemperature(ByVal textToVerify As String)
        Dim errorMessage As String = Nothing
        ' The checker reports problems through the ByRef errorMessage argument; Nothing afterwards
        ' means the input was accepted.
        Dim verifiedTemperature As Single = UserInputGeneral.CheckTemperatureFromUserInput(textToVerify, errorMessage, _testSetup, 1, 17)
        If errorMessage IsNot Nothing Then
            MessageBox.Show(errorMessage, MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            _ambientTemperature = verifiedTemperature
            statusLabel.Text = MultiLang.Translate("Temperature Changed to:") & _ambientTemperature & "°"
        End If
        tboxTemp.Text = verifiedTemperature.ToString
    End Sub

#Region " Simplified Panel "

    ''' <summary>
    ''' Each panel button is registered with the simplified menu controller under this form's hash
    ''' code and wired to the same handler as its normal form counterpart.
    ''' </summary>
    Public Sub InitializeSimplifiedControls()

        _testButton.Text = MultiLang.Translate("Begin Test")
        _testButton.Width = 120

        _testButton.Tag = New SimplifiedButtonTag("Begin Asset", SimplifiedIconSelection.Run)
        AddHandler _testButton.Click, AddressOf Me.btnRunTest_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_testButton, Me.GetHashCode)

        _upButton.ImageKey = "upArrow"
        _upButton.Tag = New SimplifiedButtonTag("Move Cursor Up", SimplifiedIconSelection.Up)
        _upButton.Width = 120
        _upButton.ImageAlign = ContentAlignment.MiddleCenter
        _upButton.TextImageRelation = TextImageRelation.ImageBeforeText
        AddHandler _upButton.Click, AddressOf Me.btnUp_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_upButton, Me.GetHashCode)

        _downButton.ImageKey = "downArrow"
        _downButton.Tag = New SimplifiedButtonTag("Move Cursor Down", SimplifiedIconSelection.Down)
        _downButton.Width = 120
        _downButton.ImageAlign = ContentAlignment.MiddleCenter
        _downButton.TextImageRelation = TextImageRelation.ImageBeforeText
        AddHandler _downButton.Click, AddressOf Me.btnDown_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_downButton, Me.GetHashCode)

        _retestButton.Text = MultiLang.Translate("Retest")
        _retestButton.Width = 120
        _retestButton.Tag = New SimplifiedButtonTag("Retest Point", SimplifiedIconSelection.Retest)
        AddHandler _retestButton.Click, AddressOf Me.btnRetest_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_retestButton, Me.GetHashCode)

        _stopButton.Tag = New SimplifiedButtonTag("Stop Test", SimplifiedIconSelection.Stop)
        _stopButton.TextImageRelation = TextImageRelation.ImageBeforeText
        _stopButton.Width = 120
        ' Stop and save start hidden; ShowStopTestButton and ShowSaveButton reveal them once a
        ' test is running or finished.
        _stopButton.Visible = False
        AddHandler _stopButton.Click, AddressOf Me.btnStop_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_stopButton, Me.GetHashCode)

        _saveButton.Text = MultiLang.Translate("Save Data")
        _saveButton.Tag = New SimplifiedButtonTag("Save Data", SimplifiedIconSelection.Save)
        _saveButton.Width = 120
        _saveButton.Visible = False
        AddHandler _saveButton.Click, AddressOf Me.btnSave_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_saveButton, Me.GetHashCode)

    End Sub

#End Region


#Region " Control Visibility "

    ''' <summary>
    ''' Initial layout: only the test button visible and the grid's retest column hidden.
    ''' </summary>
    Public Sub DisplayPreTestState()

        ShowTestButton(True)
        ShowStopTestButton(False)
        ShowReTestButton(False)
        ShowSaveButton(False)

        Me.DisableGridRetestButtons()

        If UI.runningInSimplified Then
            ShowSimplifiedRetestPanel(False)
            SetDefaultSimplifiedButtonState()
        End If
    End Sub

    ''' <summary>
    ''' Default side-panel state: compared with the in-progress state in DisplayTestInProgressState,
    ''' the second value is True for MessageCenter, ComposeNote and GoBack.
    ''' </summary>
    Private Sub SetDefaultSimplifiedButtonState()
        Dim buttonstate As New SimpleControlPanelButtonsState(True)
        With buttonstate
            .ComposeNote.SetValues(True, True)
            .GoBack.SetValues(True, True)
            .TestSelection.SetValues(False, False)
            .FaultZone.SetValues(False, False)
            .TestHistory.SetValues(False, False)
            .MessageCenter.SetValues(True, True)
        End With
        UI.simplifiedmenucontroller.SetButtonEnabledState(buttonstate)
    End Sub

    ''' <summary>
    ''' Shows the progress panel and leaves only stop visible; the grid retest column is hidden so
    ''' no retest can start mid-run.
    ''' </summary>
    Public Sub DisplayTestInProgressState()
        DisplayState(MultiLang.Translate("Test in Progress"))

        testProgressPanel.Visible = True
        ClsUtil.DisableX(Me)
        UI.TestInProgress()

        ShowTestButton(False)
        ShowStopTestButton(True)
        ShowReTestButton(False)
        ShowSaveButton(False)
        Me.DisableGridRetestButtons()

        If UI.runningInSimplified Then
            ShowSimplifiedRetestPanel(False)
            Dim buttonstate As New SimpleControlPanelButtonsState(True)
            With buttonstate
                .MessageCenter.SetValues(True, False)
                .ComposeNote.SetValues(True, False)
                .FaultZone.SetValues(False, False)
                .TestHistory.SetValues(False, False)
                .TestSelection.SetValues(False, False)
                .GoBack.SetValues(True, False)
            End With
            UI.simplifiedmenucontroller.SetButtonEnabledState(buttonstate)
        End If

    End Sub
    ''' <summary>
    ''' After a valid run, retest and save become available, the grid retest column appears and row
    ''' 1 (the first result row) is highlighted.
    ''' </summary>
    Public Sub DisplayAfterValidTestCompletedState()
        Me.DisplayState(MultiLang.Translate("Testing Completed"))

        testProgressPanel.Visible = False
        ClsUtil.EnableX(Me)
        UI.TestEnded()

        Me.ShowTestButton(False)
        Me.ShowStopTestButton(False)
        Me.ShowReTestButton(True)
        Me.ShowSaveButton(True)
        Me.EnableGridRetestButtons()
        Me.HighLightRow(1)

        If UI.runningInSimplified Then
            ShowSimplifiedRetestPanel(True)
            SetDefaultSimplifiedButtonState()
        End If

    End Sub

    ''' <summary>
    ''' Used after a run that cannot be retested or saved and after a successful save: it offers
    ''' only the close button and hides the retest column.
    ''' </summary>
    Public Sub DisplayAfterInvalidTestCompletedState()
        DisplayState(MultiLang.Translate("Testing Completed"))
        testProgressPanel.Visible = False
        ClsUtil.EnableX(Me)
        UI.testEnded()

        Me.ShowTestButton(False)
        Me.ShowStopTestButton(False)
        Me.ShowReTestButton(False)
        Me.ShowSaveButton(False)
        Me.ShowCloseButton(True)
        Me.DisableGridRetestButtons()
        Me.HighLightRow(1)

        If UI.runningInSimplified Then
            ShowSimplifiedRetestPanel(False)
            SetDefaultSimplifiedButtonState()
        End If

    End Sub

    ''' <summary>
    ''' Only the up, down and retest panel buttons are touched; they navigate and retest grid rows,
    ''' so they are shown only in the valid completed state.
    ''' </summary>
    Private Sub ShowSimplifiedRetestPanel(ByVal isVisible As Boolean)
        If UI.RunningInSimplified Then
            _upButton.Visible = isVisible
            _downButton.Visible = isVisible
            _retestButton.Visible = isVisible
        End If
    End Sub
    ''' <summary>
    ''' In simplified mode the form's own button is always hidden and the panel button takes its
    ''' place; the same pattern is used by the other Show*Button helpers.
    ''' </summary>
    Private Sub ShowTestButton(ByVal isVisible As Boolean)
        If References.UI.RunningInSimplified Then
            Me.SwitchVisibility(Me.btnRunTest, False)
            Me.SwitchVisibility(_testButton, isVisible)
        Else
            Me.SwitchVisibility(Me.btnRunTest, isVisible)
        End If

    End Sub
    Private Sub ShowReTestButton(ByVal isVisible As Boolean)
        If References.UI.RunningInSimplified Then
            Me.SwitchVisibility(Me.btnReRunSelectedTest, False)
            Me.SwitchVisibility(_retestButton, isVisible)
        Else
            Me.SwitchVisibility(Me.btnReRunSelectedTest, isVisible)
        End If

    End Sub
    Private Sub ShowSaveButton(ByVal isVisible As Boolean)
        If References.UI.RunningInSimplified Then
            Me.SwitchVisibility(Me.btnSave, False)
            Me.SwitchVisibility(_saveButton, isVisible)
        Else
            Me.SwitchVisibility(Me.btnSave, isVisible)
        End If

    End Sub
    ''' <summary>
    ''' Close has no panel equivalent, so in simplified mode it is simply kept hidden.
    ''' </summary>
    Private Sub ShowCloseButton(ByVal isVisible As Boolean)
        If References.UI.RunningInSimplified Then
            Me.SwitchVisibility(btnClose, False)
        Else
            Me.SwitchVisibility(btnClose, isVisible)
        End If
    End Sub
    ''' <summary>
    ''' Besides toggling the buttons, this switches the side panel between the locked in-progress
    ''' state and the default state in simplified mode.
    ''' </summary>
    Private Sub ShowStopTestButton(ByVal isVisible As Boolean)
        If References.UI.RunningInSimplified Then
            Me.SwitchVisibility(Me.btnStop, False)
            Me.SwitchVisibility(_stopButton, isVisible)
            If isVisible Then
                Dim buttonstate As New SimpleControlPanelButtonsState(True)
                With buttonstate
                    .MessageCenter.SetValues(True, False)
                    .ComposeNote.SetValues(True, False)
                    .FaultZone.SetValues(False, False)
                    .TestHistory.SetValues(False, False)
                    .TestSelection.SetValues(False, False)
                    .GoBack.SetValues(True, False)
                End With
                UI.simplifiedmenucontroller.SetButtonEnabledState(buttonstate)
            Else
                SetDefaultSimplifiedButtonState()
            End If
        Else
            Me.SwitchVisibility(btnStop, isVisible)
        End If

    End Sub
    ''' <summary>
    ''' Guards against a button that has not been created; in non-simplified mode the panel buttons
    ''' exist but are never added to a panel.
    ''' </summary>
    Private Sub SwitchVisibility(ByRef control As Button, ByVal isVisible As Boolean)
        If control IsNot Nothing Then
            control.Visible = isVisible
        End If
    End Sub

#End Region

#Region " Manage Grid "
    ''' <summary>
    ''' Column 0 holds the label, 1 the value and 2 the unit; a missing value becomes the translated
    ''' "none taken" and the literal unit "ohms" is swapped for its translation.
    ''' </summary>
    Private Sub SetTextOnGrid(ByVal row As Integer, ByVal text As String, Optional ByVal value As String = Nothing, Optional ByVal unit As String = "ohms")
        If value Is Nothing Then value = NONETAKEN
        If unit = "ohms" Then unit = OHMS

        DataGrid.ActiveSheet.Cells(row, 0).Text = text
        DataGrid.ActiveSheet.Cells(row, 1).Text = value
        DataGrid.ActiveSheet.Cells(row, 2).Text = unit
    End Sub

    ''' <summary>
    ''' Rows 1 to 10 hold the first group and rows 12 to 21 the second; rows 0 and 11 stay
    ''' unlabelled and are painted as separators by PaintTheRow.
    ''' </summary>
    Private Sub FillOutDataGrid()
        Try
            Me.Text = MultiLang.Translate("DC Standard Test")
            Me.SetTextOnGrid(1, MultiLang.Translate("Res. Lead 1"))
            Me.SetTextOnGrid(2, MultiLang.Translate("Res. Lead 2"))
            Me.SetTextOnGrid(3, MultiLang.Translate("Lead Res. Gnd"))
            Me.SetTextOnGrid(4, MultiLang.Translate("Cap. Lead 1 to Gnd"), , MultiLang.Translate("pF"))
            Me.SetTextOnGrid(5, MultiLang.Translate("Res. Lead 1 to Lead 2"))
            Me.SetTextOnGrid(6, MultiLang.Translate("Ind. Lead 1 to Lead 2"), , MultiLang.Translate("mH"))
            Me.SetTextOnGrid(7, MultiLang.Translate("Res. Lead 1"))
            Me.SetTextOnGrid(8, MultiLang.Translate("Res. Lead 2"))
            Me.SetTextOnGrid(9, MultiLang.Translate("Lead Res. Gnd"))
            Me.SetTextOnGrid(10, MultiLang.Translate("Res. Lead 1 to Gnd"), , MultiLang.Translate("Mohm"))
            Dim totalRows As Integer = DataGrid.ActiveSheet.Rows.Count

            ' The second group repeats the first layout 11 rows lower, which AddRowToGrid relies
            ' on when it offsets row indexes.
            Me.SetTextOnGrid(12, MultiLang.Translate("Res. Lead 4"))
            Me.SetTextOnGrid(13, MultiLang.Translate("Res. Lead 3"))
            Me.SetTextOnGrid(14, MultiLang.Translate("Lead Res. Gnd"))
            Me.SetTextOnGrid(15, MultiLang.Translate("Cap. Lead 4 to Gnd"), , MultiLang.Translate("pF"))
            Me.SetTextOnGrid(16, MultiLang.Translate("Res. Lead 4 to Lead 3"))
            Me.SetTextOnGrid(17, MultiLang.Translate("Ind. Lead 4 to Lead 3"), , MultiLang.Translate("mH"))
            Me.SetTextOnGrid(18, MultiLang.Translate("Res. Lead 4"))
            Me.SetTextOnGrid(19, MultiLang.Translate("Res. Lead 3"))
            Me.SetTextOnGrid(20, MultiLang.Translate("Lead Res. Gnd"))
            Me.SetTextOnGrid(21, MultiLang.Translate("Res. Lead 4 to Gnd"), , MultiLang.Translate("Mohm"))
            totalRows = DataGrid.ActiveSheet.Rows.Count

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Column 3 carries the per-row retest buttons that raise DataGrid.ButtonClicked.
    ''' </summary>
    Private Sub DisableGridRetestButtons()
        Me.DataGrid.ActiveSheet.Columns(3).Visible = False
    End Sub
    Private Sub EnableGridRetestButtons()
        Me.DataGrid.ActiveSheet.Columns(3).Visible = True
    End Sub

#End Region

#Region "Add Display Event Handlers"
    ''' <summary>
    ''' Registers a TestStatusUpdater to pass status and message information to the view
    ''' </summary>
    Public Sub RegisterTestStatusEvents(ByRef statusUpdater As TestStatusUpdater)
        ' Update the current test status and message
        AddHandler statusUpdater.UpdateTestStatus, AddressOf DisplayTestStatusMessage

        'Update the current test progress percent
        AddHandler statusUpdater.UpdateTestProgress, AddressOf DisplayTestProgress

        'Update the test results in the grid
        AddHandler statusUpdater.TestResult, AddressOf DisplayTestResultTestTwo

        ' Sub-test events drive the secondary progress bar and its label, which appear only while
        ' a sub-test is under 100 percent.
        AddHandler statusUpdater.UpdateSubTestProgress, AddressOf DisplaySubTestProgress

        AddHandler statusUpdater.UpdateSubTestStatus, AddressOf DisplaySubTestMessage

    End Sub

    ''' <summary>
    ''' Must be given the same updater instance that was registered, or the handlers stay attached
    ''' and keep updating this form.
    ''' </summary>
    Public Sub UnRegisterTestStatusEvents(ByRef statusUpdater As TestStatusUpdater)
        ' Update the current test status and message
        RemoveHandler statusUpdater.UpdateTestStatus, AddressOf DisplayTestStatusMessage

        'Update the current test progress percent
        RemoveHandler statusUpdater.UpdateTestProgress, AddressOf DisplayTestProgress

        'Update the test results in the grid
        RemoveHandler statusUpdater.TestResult, AddressOf DisplayTestResultTestTwo

        RemoveHandler statusUpdater.UpdateSubTestProgress, AddressOf DisplaySubTestProgress

        RemoveHandler statusUpdater.UpdateSubTestStatus, AddressOf DisplaySubTestMessage
    End Sub
#End Region

#Region " Modify Display of Test Results "
    Private Sub DisplayTestResultTestOne(ByVal result As TestResult)
        AddRowToGrid(result, 0)
        RefreshUI()
    End Sub

    ''' <summary>
    ''' All result events from a registered updater arrive here; placement depends only on the
    ''' result's title, section and Tag, as worked out in AddRowToGrid.
    ''' </summary>
    Private Sub DisplayTestResultTestTwo(ByVal result As TestResult)
        AddRowToGrid(result, 1)
        RefreshUI()
    End Sub

    ''' <summary>
    ''' Selecting the newest entry keeps the list scrolled to the latest message.
    ''' </summary>
    Public Sub DisplayTestStatusMessage(ByVal message As String)
        'Add this message to the results list box
        resultsListBoxTestOne.Items.Add(message)
        resultsListBoxTestOne.SelectedIndex = resultsListBoxTestOne.Items.Count - 1
        RefreshUI()
    End Sub

    ''' <summary>
    ''' ProgressBar.Value throws ArgumentOutOfRangeException outside 0 to Maximum, so percentDone
    ''' must stay within 0 to 100.
    ''' </summary>
    Public Sub DisplayTestProgress(ByVal percentDone As Integer)

        'Update the label indicating % done
        lblProgress.Text = percentDone.ToString & "%"

        'Change the position of the progress bar
        totalProgressBar.Value = percentDone
        RefreshUI()

    End Sub

    ''' <summary>
    ''' Visibility depends on the bar value last set by DisplaySubTestProgress, so the order of
    ''' progress and status events decides whether the label shows.
    ''' </summary>
    Public Sub DisplaySubTestMessage(ByVal message As String)
        If subtestProgressBar.Value < 100 Then
            'Update the text for the label giving the current subtest name
            lblSubTest.Text = message
            lblSubTest.Visible = True
        Else
            lblSubTest.Text = ""
            lblSubTest.Visible = False
        End If
        RefreshUI()
    End Sub

    ''' <summary>
    ''' Reaching 100 resets the bar to 0 and hides the bar and label, ready for the next sub-test.
    ''' </summary>
    Public Sub DisplaySubTestProgress(ByVal percentDone As Integer)
        If percentDone < 100 Then
            'Update the Sub Test progress bar.
            subtestProgressBar.Value = percentDone

            subtestProgressBar.Visible = True
            lblSubTest.Visible = True
        Else
            subtestProgressBar.Value = 0
            subtestProgressBar.Visible = False
            lblSubTest.Visible = False
        End If
        RefreshUI()
    End Sub
    ''' <summary>
    ''' Selects one row across columns 0 to 3; the selection's AnchorRow is what the up, down and
    ''' retest buttons act on.
    ''' </summary>
    Private Sub SetSelection(ByVal rowIndex As Integer)
        DataGrid.ActiveSheet.Models.Selection.SetSelection(rowIndex, 0, 1, 4)
    End Sub
    ''' <summary>
    ''' Repaints every row from the result in its Tag, which removes the highlight colour from
    ''' whichever row had it.
    ''' </summary>
    Private Sub DeHighLightAllRows()
        With DataGrid.ActiveSheet
            For rowIndex As Integer = 0 To .RowCount - 1
                Me.DeHighLightRow(rowIndex)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Application.DoEvents processes pending window messages so the grid and bars repaint while
    ''' the caller keeps the UI thread, and queued clicks such as stop can run in between.
    ''' </summary>
    Private Sub RefreshUI()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Prepares the progress display for a new run; the list box gets a separator line instead of
    ''' being cleared, so earlier runs' messages remain above it.
    ''' </summary>
    Public Sub ResetTestStateFollowers()
        totalProgressBar.Value = 0
        subtestProgressBar.Value = 0
        Me.DisplayState("")
        lblProgress.Text = "0 %"
        lblSubTest.Text = ""
        resultsListBoxTestOne.Items.Add("===========================")
        testProgressPanel.Visible = True
    End Sub

#End Region


    Public Sub DisplayMessage(ByVal message As String, ByVal caption As String, ByVal icon As MessageBoxIcon)
        MessageBox.Show(message, caption, MessageBoxButtons.OK, icon)
    End Sub
    ''' <summary>
    ''' Used for a retest result: the given row is repainted with the new result and then becomes
    ''' the highlighted row.
    ''' </summary>
    Public Sub UpdateRow(ByRef result As TestResult, ByRef row As Row)
        Me.PaintTheRow(result, row.Index)
        Me.HighLightRow(row.Index)
    End Sub


    ''' <summary>
    ''' Height is half the grid; width is what remains of the form after the grid, the results list
    ''' and a 27-pixel margin.
    ''' </summary>
    Public Function GetCorrectSizeForAddedChart() As Size
        ' VB's "/" gives a Double that is rounded on assignment to Integer, so a 301-pixel grid
        ' yields 150, since 150.5 rounds to the even 150.
        Dim correctHeight As Integer = Me.DataGrid.Height / 2
        Dim correctWidth As Integer = Me.Width - Me.DataGrid.Width - Me.resultsListBoxTestOne.Width - 27
        Return New Size(correctWidth, correctHeight)
    End Function

    Public Function GetLocationForChartOne() As Point
        Return GenerateCorrectLocationForDesiredChart(Me.DataGrid, 1)
    End Function

    Public Function GetLocationForChartTwo() As Point
        Return GenerateCorrectLocationForDesiredChart(Me.DataGrid, 2)
    End Function
    Public Sub DisplayState(ByVal message As String)
        Me.stateLabel.Text = message
    End Sub

    ''' <summary>
    ''' Places a chart 6 pixels right of the component, top-aligned for chart 1 and half the
    ''' component's height plus 6 lower for chart 2; a grid at (10, 20) sized 400 by 300 gives (416,
    ''' 20) and (416, 176).
    ''' </summary>
    Private Function GenerateCorrectLocationForDesiredChart(ByVal component As Control, ByVal rowLocation As Integer) As Point
        Dim offSetX As Integer = component.Location.X + component.Size.Width + 6
        Dim offsetY As Integer = component.Location.Y
        If rowLocation = 2 Then
            offsetY = component.Size.Height / 2 + offsetY + 6
        End If

        Return New Point(offSetX, offsetY)
    End Function
    Private Sub HighlightSpecificRow(ByVal row As Integer)
        With Me.DataGrid.ActiveSheet
            .ActiveRowIndex = row
            .ActiveRow.BackColor = Me.HIGHLIGHT_COLOR
        End With
    End Sub
    ''' <summary>
    ''' Clearing every row first keeps at most one row in the highlight colour.
    ''' </summary>
    Private Sub HighLightRow(ByVal row As Integer)
        Me.DeHighLightAllRows()
        Me.HighlightSpecificRow(row)
    End Sub
    ''' <summary>
    ''' The row Tag is Object and is converted to TestResult when passed; rows with no stored result
    ''' go to PaintTheRow's Nothing branch.
    ''' </summary>
    Private Sub DeHighLightRow(ByVal row As Integer)
        Dim theSheet As FarPoint.Win.Spread.SheetView = Me.DataGrid.ActiveSheet

        Me.PaintTheRow(theSheet.Rows(row).Tag, row)
    End Sub

    ''' <summary>
    ''' Maps a result's title to its grid row and adds offsets: "Lead Res. Ground" with
    ''' AssetSectionId 5 goes from 3 to 14, and a Tag of integer 1 adds 6, so "Res. Lead 1" with Tag
    ''' 1 lands on row 7 and the section-5 ground result on row 20.
    ''' </summary>
    Private Sub AddRowToGrid(ByVal result As TestResult, ByVal groupIndex As Integer)
        Try
            _currentRow = 0
            Select Case result.TestPerformedTitle
                Case "Res. Lead 1"
                    _currentRow = 1
                Case "Res. Lead 2"
                    _currentRow = 2
                Case "Lead Res. Ground"
                    _currentRow = 3
                    ' Only the ground test is shared by both groups, so it alone needs the section
                    ' check to move into the second group.
                    If result.AssetSectionId = 5 Then
                        _currentRow += 11
                    End If

                Case "Cap. Lead 1 to Gnd"
                    _currentRow = 4
                Case "Res. Lead 1 to Lead 2"
                    _currentRow = 5
                Case "Ind. Lead 1 to Lead 2"
                    _currentRow = 6
                Case "Res. Lead 1 to Gnd"
                    _currentRow = 10
                Case "Res. Lead 4"
                    _currentRow = 12
                Case "Res. Lead 3"
                    _currentRow = 13
                Case "Cap. Lead 4 to Gnd"
                    _currentRow = 15
                Case "Res. Lead 4 to Lead 3"
                    _currentRow = 16
                Case "Ind. Lead 4 to Lead 3"
                    _currentRow = 17
                Case "Res. Lead 4 to Gnd"
                    _currentRow = 21
                ' An unmatched title leaves the row at 0, or at 6 if the Tag offset then applies.
                Case Else
                    Debug.WriteLine(String.Format("For some reason ::{0}:: fell through", result.TestPerformedTitle))
            End Select

            ' The offset applies only when Tag is boxed as an Integer; any other Tag type leaves
            ' the row as resolved above.
            If TypeOf (result.Tag) Is Integer Then
                If (result.Tag = 1)
                    _currentRow += 6
                End If
            End If

            ' Painting is skipped past the row count, but highlighting is still attempted with the
            ' same index.
            If _currentRow <= DataGrid.ActiveSheet.Rows.Count Then
                Me.PaintTheRow(result, _currentRow)
            End If
            Me.HighLightRow(_currentRow)

            _currentRow += 1

        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred while displaying the test data to the screen."), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' A Nothing result restores the plain colour: NavajoWhite for separator rows 0 and 11, white
    ''' for others; otherwise the colour and text follow the result's alarm.
    ''' </summary>
    Private Sub PaintTheRow(ByVal result As TestResult, ByVal rowIndex As Integer)
        If result Is Nothing Then
            If rowIndex = 0 Or rowIndex = 11 Then
                DataGrid.ActiveSheet.Rows(rowIndex).BackColor = System.Drawing.Color.NavajoWhite
            Else
                DataGrid.ActiveSheet.Rows(rowIndex).BackColor = System.Drawing.Color.White
            End If
        Else
            ' With an alarm the row takes the alarm's Win32 colour, except for PASSED and FAILED,
            ' which use a white row and green or red value text.
            If result.HasAlarm Then
                ' Set the background color to the assigned color
                DataGrid.ActiveSheet.Rows(rowIndex).BackColor = ColorTranslator.FromWin32(result.AlertAlarm.DisplayColor)

                'Handle and adjust background and foreground color for CUSTOM PASS-FAIL result types
                If result.AlertAlarm.DisplayValue.Equals("PASSED") Or result.AlertAlarm.DisplayValue.Equals("FAILED") Then

                    'Set the text color to green or red
                    If result.AlertAlarm.DisplayValue.Equals("PASSED") Then
                        DataGrid.ActiveSheet.Cells(rowIndex, 1).ForeColor = Color.Green
                        DataGrid.ActiveSheet.Rows(rowIndex).BackColor = System.Drawing.Color.White
                    Else
                        DataGrid.ActiveSheet.Cells(rowIndex, 1).ForeColor = Color.Red
                        DataGrid.ActiveSheet.Rows(rowIndex).BackColor = System.Drawing.Color.White
                    End If

                    'Set the text of the value cell to pass or fail
                    If result.Tag = 0 Then
                        ' Tag 0 shows the pass or fail word and blanks the unit; any other Tag
                        ' shows the measured value to 3 decimals with its unit.
                        DataGrid.ActiveSheet.Cells(rowIndex, 1).Text = result.AlertAlarm.DisplayValue
                        DataGrid.ActiveSheet.Cells(rowIndex, 2).Text = ""
                    Else
                        DataGrid.ActiveSheet.Cells(rowIndex, 1).Text = ResolutionFormatter.DecimalFormat(result.n, 3)
                        DataGrid.ActiveSheet.Cells(rowIndex, 2).Text = result.Unit
                    End If

                Else
                    ' For other alarm values the text is reset to black, and a black background is
                    ' replaced by white so the black text stays readable.
                    DataGrid.ActiveSheet.Cells(rowIndex, 1).ForeColor = Color.Black
                    If DataGrid.ActiveSheet.Rows(rowIndex).BackColor = Color.Black Then DataGrid.ActiveSheet.Rows(rowIndex).BackColor = Color.White
                    DataGrid.ActiveSheet.Cells(rowIndex, 1).Text = result.AlertAlarm.DisplayValue
                End If
            Else
                ' Without an alarm the raw value goes in without formatting and the unit cell
                ' keeps the unit written by SetTextOnGrid.
                DataGrid.ActiveSheet.Cells(rowIndex, 1).Text = result.n
                Me.DataGrid.ActiveSheet.Rows(rowIndex).BackColor = System.Drawing.Color.White
            End If
            ' Stored so that DeHighLightRow can repaint the row and ReTest can pass the result
            ' back to the controller.
            DataGrid.ActiveSheet.Rows(rowIndex).Tag = result
        End If
    End Sub

    ''' <summary>
    ''' Rows that have never received a result, including separators and untested rows, have no Tag
    ''' and produce an error message instead of a retest.
    ''' </summary>
    Private Sub ReTest(ByVal row As FarPoint.Win.Spread.Row)
        Dim theResult As Object = row.Tag
        If theResult IsNot Nothing Then
            _controller.RunReTest(theResult, row)
        Else
            MessageBox.Show(MultiLang.Translate("The specified action could not be taken"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' At row 0 the selection stays put and Math.Max keeps the highlight on row 0; otherwise both
    ''' move up one row.
    ''' </summary>
    Private Sub MoveUpOneRowOnChart()
        Dim oldRow As Integer = Me.DataGrid.ActiveSheet.Models.Selection.AnchorRow
        If oldRow > 0 Then
            Me.SetSelection(oldRow - 1)
        End If ' Else I'm already at the top row, so don't do anything
        Me.DeHighLightRow(oldRow)
        HighLightRow(Math.Max(oldRow - 1, 0))
    End Sub
    ''' <summary>
    ''' Mirrors MoveUpOneRowOnChart, with Math.Min keeping the highlight on the last grid row.
    ''' </summary>
    Private Sub MoveDownOneRowOnChart()
        Dim oldRow As Integer = Me.DataGrid.ActiveSheet.Models.Selection.AnchorRow
        Dim maxRow As Integer = Me.DataGrid.ActiveSheet.Rows.Count - 1
        If oldRow < maxRow Then
            Me.SetSelection(oldRow + 1)
        End If ' Else I'm already at the max row, so don't do anything
        Me.DeHighLightRow(oldRow)
        HighLightRow(Math.Min(oldRow + 1, maxRow))
    End Sub
    ''' <summary>
    ''' The controller reports the save outcome through TestDataHasBeenSaved; on failure save stays
    ''' visible so the user can try again.
    ''' </summary>
    Private Sub SaveCurrentTestData()
        _controller.SaveTestData()
        If _controller.TestDataHasBeenSaved Then
            ' A successful save leaves only close available, so the same data cannot be saved or
            ' retested again from this screen.
            DisplayAfterInvalidTestCompletedState()
        Else
            ShowSaveButton(True)
        End If
    End Sub
    ''' <summary>
    ''' Nothing runs unless the user confirms the voltage; declining restores the pre-test buttons
    ''' and re-enables the voltage and temperature inputs.
    ''' </summary>
    Private Sub RunTest()
        Dim checkVoltage As DialogResult = MessageBox.Show(MultiLang.Translate("You are about to apply ") & _selectedVoltage & MultiLang.Translate(" volts to the circuit.  Do you wish to continue?"), MultiLang.Translate("Continue?"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If checkVoltage = Windows.Forms.DialogResult.Yes Then
            ' Clears progress from the previous run before the controller starts sending events.
            ResetTestStateFollowers()

            ShowTestButton(False)
            ShowStopTestButton(True)

            DeHighLightAllRows()
            gbVoltage.Enabled = False
            gbTemp.Enabled = False

            ' The temperature and voltage are read once here, and the input groups are re-enabled
            ' as soon as this call returns.
            _controller.RunTest(_ambientTemperature, _selectedVoltage)

            gbVoltage.Enabled = True
            gbTemp.Enabled = True
        Else
            ShowTestButton(True)
            ShowStopTestButton(False)
            gbVoltage.Enabled = True
            gbTemp.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Driving both progress handlers to 100 hides the sub-test bar and shows 100 percent before
    ''' the panel is hidden.
    ''' </summary>
    Private Sub StopTest()
        _controller.StopTest()
        Me.DisplaySubTestProgress(100)
        Me.DisplayTestProgress(100)
        testProgressPanel.Visible = False
    End Sub

    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MoveUpOneRowOnChart()
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.MoveDownOneRowOnChart()
    End Sub

    Private Sub btnRetest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Retests the row anchored by the selection that the up and down buttons move.
        Me.ReTest(DataGrid.ActiveSheet.Rows(DataGrid.ActiveSheet.Models.Selection.AnchorRow))
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        SaveCurrentTestData()
    End Sub

    Private Sub btnRunTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunTest.Click
        RunTest()
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        StopTest()
    End Sub


    ''' <summary>
    ''' Raised by the retest buttons in grid column 3; e.Row identifies the clicked row.
    ''' </summary>
    Private Sub DataGrid_ButtonClicked(ByVal sender As Object, ByVal e As EditorNotifyEventArgs) Handles DataGrid.ButtonClicked
        Try
            Me.ReTest(DataGrid.ActiveSheet.Rows(e.Row))
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Setting this changes the voltage used by the next RunTest but does not update the combo box
    ''' selection.
    ''' </summary>
    Public Property VoltageAppliedToCircuit() As Integer
        Get
            Return _selectedVoltage
        End Get
        Set(ByVal value As Integer)
            _selectedVoltage = value
        End Set
    End Property
#Region "Form Events"

    ''' <summary>
    ''' Unsaved data that may be saved prompts the user; if they choose to save and saving fails,
    ''' closing is cancelled, and once data is saved the condition code selection is shown.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As CancelEventArgs)
        If Not _controller.TestDataHasBeenSaved Then
            ' When saving is not allowed or the user answers No, the form closes without saving
            ' and without the condition code selection.
            If _controller.AllowedToSaveTestData() Then
                Dim resp As DialogResult
                resp = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If resp = DialogResult.Yes Then
                    _controller.SaveTestData()
                    If _controller.TestDataHasBeenSaved Then
                        _controller.DisplayConditionCodeSelection()
                    Else
                        e.Cancel = True
                    End If
                End If
            End If
        Else
            _controller.DisplayConditionCodeSelection()
        End If

    End Sub
#End Region

#Region " Add Display Event Handlers "
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Runs after the close has gone through, so the controller is told only when the form has
    ''' actually closed; errors are reported instead of thrown.
    ''' </summary>
    Private Sub FormComboTest_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            _controller.DisplayViewHasClosed()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

End Class
End Namespace
