' Part of the standard-test form: it exposes the result-status fields as read-only properties and
' drives the Test, Stop, Retest and Save buttons. ButtonTest_Click, or the auto-button timer,
' resets the stop flag, hides exit, save and test, locks the form and calls RunTest. A row button
' in the grid instead re-runs that row's single test through Retest. In simplified mode the form's
' own buttons stay hidden, and matching buttons are built in code and placed on the simplified
' panel under this form's hash code. AddInitialSimplifiedControls and AddStopButton must run
' before DisplaySimplifiedRetestPanel, which uses those buttons with no null check.
Imports System.Threading
Imports belmemex.belmemexConst
Imports belmemex.common
Imports belmemex.common.plotting
Imports belmemex.util
Imports ZenroLin
Imports ZenroLin.Simplified
Imports ZenroLin.Mce.Test
Namespace belmemex.mce
Partial Public Class StandardTestForm
    Inherits System.Windows.Forms.Form
    Implements IFormStackable

#Region "Global Variables"

#End Region

#Region "Standard Test Routines (Exposed Functions)"
#Region "Standard: Class Properties"
#Region "Analyzer Functions - Standard: Class Properties"
    ''' <summary>
    ''' Status of the corrected-resistance result; only this form can set it, through the private
    ''' setter.
    ''' </summary>
    Public Property StandardCorrResDataStatus() As Integer
        Get
            Return _CorrResDataStatus

        End Get
        Private Set(ByVal value As Integer)
            _CorrResDataStatus = value
        End Set
    End Property
    Public ReadOnly Property StandardCapDataStatus() As Integer
        Get
            Return _CapDataStatus
        End Get
    End Property
    ''' <summary>
    ''' The three Res/Ind status arrays and the two PHtoPH arrays are indexed 0, 1, 2 for the lead
    ''' pairs 12, 13 and 23, so each of these getters reads one fixed slot.
    ''' </summary>
    Public ReadOnly Property StandardRes12DataStatus() As Integer
        Get
            Return _ResValsDataStatus(0)
        End Get
    End Property
    Public ReadOnly Property StandardRes13DataStatus() As Integer
        Get
            Return _ResValsDataStatus(1)
        End Get
    End Property
    Public ReadOnly Property StandardRes23DataStatus() As Integer
        Get
            Return _ResValsDataStatus(2)
        End Get
    End Property
    Public ReadOnly Property StandardInd12DataStatus() As Integer
        Get
            Return _IndValsDataStatus(0)
        End Get
    End Property
    Public ReadOnly Property StandardInd13DataStatus() As Integer
        Get
            Return _IndValsDataStatus(1)
        End Get
    End Property
    Public ReadOnly Property StandardInd23DataStatus() As Integer
        Get
            Return _IndValsDataStatus(2)
        End Get
    End Property
    Public ReadOnly Property StandardAveIndDataStatus() As Integer
        Get
            Return _AveIndDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardResImblDataStatus() As Integer
        Get
            Return _ResImblDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardIndImblDataStatus() As Integer
        Get
            Return _IndImblDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardCorrRes12DataStatus() As Integer
        Get
            Return _CorrRes12DataStatus
        End Get
    End Property
    Public ReadOnly Property StandardAveIndLCStatus() As Integer
        Get
            Return _AveIndLCStatus
        End Get
    End Property
    Public ReadOnly Property StandardResImblLCStatus() As Integer
        Get
            Return _ResImblLCStatus
        End Get
    End Property
    Public ReadOnly Property StandardIndImblLCStatus() As Integer
        Get
            Return _IndImblLCStatus
        End Get
    End Property
    ''' <summary>
    ''' The MlocOverID getters below read the per-result fields the same way the DataStatus getters
    ''' do; only the CorrRes one has a private setter.
    ''' </summary>
    Public ReadOnly Property StandardBelmemexMlocOverIdRes() As Integer
        Get
            Return _belmemexMlocOverID_Res
        End Get
    End Property
    Public Property StandardBelmemexMlocOverIdCorrRes() As Integer
        Get
            Return _belmemexMlocOverID_CorrRes
        End Get
        Private Set(ByVal value As Integer)
            _belmemexMlocOverID_CorrRes = value
        End Set
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdCap() As Integer
        Get
            Return _belmemexMlocOverID_Cap
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdRes12() As Integer
        Get
            Return _belmemexMlocOverID_ResPHtoPH(0)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdRes13() As Integer
        Get
            Return _belmemexMlocOverID_ResPHtoPH(1)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdRes23() As Integer
        Get
            Return _belmemexMlocOverID_ResPHtoPH(2)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdInd12() As Integer
        Get
            Return _belmemexMlocOverID_IndPHtoPH(0)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdInd13() As Integer
        Get
            Return _belmemexMlocOverID_IndPHtoPH(1)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdInd23() As Integer
        Get
            Return _belmemexMlocOverID_IndPHtoPH(2)
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdAveInd() As Integer
        Get
            Return _belmemexMlocOverID_AveInd
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdResImbl() As Integer
        Get
            Return _belmemexMlocOverID_ResImbl
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdIndImbl() As Integer
        Get
            Return _belmemexMlocOverID_IndImbl
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdCorrRes12() As Integer
        Get
            Return _belmemexMlocOverID_CorrRes12
        End Get
    End Property
    'Added for CollectData (6/18/08)
    Public ReadOnly Property GetTestLocID() As Integer
        Get
            Return _testLocID
        End Get
    End Property
    'Added for CollectData (7/3/08)
    Public Property AllowSaves() As Boolean()
        Get
            ' Returns the array itself rather than a copy, so a caller that changes an element
            ' changes the form's _WhatToSave flags.
            Return _WhatToSave
        End Get
        Set(ByVal value As Boolean())
            _WhatToSave = value
        End Set
    End Property
#End Region
#End Region
#End Region ' Standard Test Routines (Exposed Functions)

#Region "Standard: Form Elements"

#End Region

#Region "Standard: Event Handlers"
    Private Sub ButtonTest_Click(ByVal sender As System.Object,
                             ByVal e As System.EventArgs) _
                             Handles ButtonTest.Click

        ' Clears any stop request left over from an earlier run before the new run starts.
        _userStopTest = False

        DisplayExitButton(False)
        DisplaySaveButton(False)

        DisplayTestButton(False)


        ' Locks the window and the custom parameter fields so nothing can be closed or edited
        ' while RunTest is working.
        ClsUtil.DisableX(Me)
        DisableCustomParameterFields()

        ProgressBar2.Value = 0
        DeHighLightAllRows()

        ' RunTest runs last, after every control has been put into its in-test state.
        RunTest()

    End Sub
    ''' <summary>
    ''' Runs only in simplified mode; the stop button calls the same handler as the form's own
    ''' ButtonStop and is registered under this form's hash code.
    ''' </summary>
    Private Sub AddStopButton()
        If UI.runningInSimplified() Then
            _stopButton = New Button
            _stopButton.Text = MultiLang.Translate("Stop Test")
            _stopButton.Tag = New SimplifiedButtonTag("Stop Test", SimplifiedIconSelection.Stop, Nothing)
            _stopButton.Width = ButtonTest.Width
            AddHandler _stopButton.Click, AddressOf ButtonStop_Click
            UI.simplifiedmenucontroller.AddButtonToPanel(_stopButton, Me.GetHashCode())
        End If
    End Sub
    Private Sub ButtonStop_Click(sender As Object, e As EventArgs) Handles ButtonStop.Click
        ' Setting this flag is the only thing that asks the test to stop;
        ' AddAfterTestSimplifiedControls reads it later to decide whether to show the retest
        ' panel.
        _userStopTest = True
        DisplayStopTestButton(False)
        ' Lets the hidden stop button and the new status repaint at once while the test is still
        ' holding the UI thread.
        Application.DoEvents()
        LabelStatus.Text = MultiLang.Translate("Test Stopped")
        LabelStatus.ForeColor = Color.Black

        AddToTestText("")
        AddToTestText(MultiLang.Translate("User Stopped Test"))

        BtnExit.Enabled = False

        HideTestProgressLabels()
    End Sub
    Private Sub DisplayExitButton(ByVal isVisible As Boolean)
        BtnExit.Visible = isVisible
        ' In simplified mode the exit button stays hidden whatever the caller asks.
        If UI.RunningInSimplified Then BtnExit.Visible = False
    End Sub
    Private Sub DisplaySaveButton(ByVal isVisible As Boolean)
        btnSave.Visible = isVisible
        ' In simplified mode the save button stays hidden whatever the caller asks.
        If UI.RunningInSimplified Then btnSave.Visible = False
    End Sub
    Private Sub DataGrid_ButtonClicked(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles DataGrid.ButtonClicked
        ' The clicked cell's row number selects which single test to re-run.
        Retest(e.Row)
    End Sub
    Private Sub Retest(rowNumber As Integer)

        Dim testSuccess As Boolean

        Try

            ' UI.TestInProgress is called before the guard below, so an ignored click also reaches
            ' UI.testEnded in the Finally block.
            UI.TestInProgress()

            ' Retests are allowed only once the full run is done and no test is in progress.
            If Not _testDone Or _inTest Then
                'ignore clicks until all tests are completed, or if testing is still in progress, also ignore clicks
                Return
            End If
            'While disabling the retests buttons, also hide it.
            'This is to avoid making the button invisible after the test completes (particularly for retest) 
            DisplaySimplifiedRetestPanel(False)
            ' The retest panel is hidden before the buttons are disabled, so the controls are back
            ' in their in-test state before the test starts.
            DissableRetestButtons()
            LabelStatus.Text = MultiLang.Translate("In Progress")
            LabelStatus.ForeColor = Color.Red
            DeHighLightAllRows()
            ClsUtil.DisableX(Me)

            DisplayStopTestButton(True)
            'Make sure we don't save on a retest
            DisplaySaveButton(False)
            DisplaySaveButton(False)
            DisplayExitButton(False)
            lblTestProgress.Text = ""
            lblTestProgress.Visible = False
            ' Clears any stop request from an earlier run so this retest is not cut short at once.
            _userStopTest = False

            Dim goBackTo As Integer
            ' The row's entry in _testAtLoc is compared with _testTypes slots 0 to 4 to pick the
            ' test. Each branch highlights the row and passes that row's lead numbers from
            ' _leadVals, column 0 and, for lead-to-lead tests, column 1.
            goBackTo = rowNumber

            'Here you can re-do tests
            If _testAtLoc(goBackTo) = _testTypes(0) Then
                HighLightRow(goBackTo)
                testSuccess = TestLead(_leadVals(goBackTo, 0), goBackTo)
                ' A failed retest only ever clears _allowSave; nothing here sets it back to True.
                If Not testSuccess Then _allowSave = False
            ElseIf _testAtLoc(goBackTo) = _testTypes(1) Then
                HighLightRow(goBackTo)
                testSuccess = TestResisToGnd(_leadVals(goBackTo, 0), goBackTo)
                ' For this test type the method returns right away, so the button and status
                ' restoring block below is skipped; the Finally block still calls UI.testEnded.
                Exit Sub
            ElseIf _testAtLoc(goBackTo) = _testTypes(2) Then
                HighLightRow(goBackTo)
                testSuccess = TestResisLeadToLead(_leadVals(goBackTo, 0), _leadVals(goBackTo, 1), goBackTo)
                If Not testSuccess Then _allowSave = False
            ElseIf _testAtLoc(goBackTo) = _testTypes(3) Then
                HighLightRow(goBackTo)
                testSuccess = TestIndLeadToLead(_leadVals(goBackTo, 0), _leadVals(goBackTo, 1), goBackTo)
                If Not testSuccess Then _allowSave = False
            ElseIf _testAtLoc(goBackTo) = _testTypes(4) Then
                HighLightRow(goBackTo)
                testSuccess = TestCapToGnd(_leadVals(goBackTo, 0), goBackTo)
                If Not testSuccess Then _allowSave = False
            Else

            End If
            ' Restores the after-test state: save and retest are offered only while _allowSave is
            ' still True, and otherwise the exit button is shown instead.
            If _testAtLoc(goBackTo) <> _testTypes(1) Or Not _doPITest Then
                If Me._allowSave Then
                    EnableRetestButtons()
                    DisplaySaveButton(True)
                    btnSave.Enabled = True
                    DisplayExitButton(False)
                Else
                    DisplaySaveButton(False)
                    DisplayExitButton(True)
                End If
                ClsUtil.EnableX(Me)
                DisplayStopTestButton(False)
                DisplaySimplifiedRetestPanel(True)
                DeHighLightRow(goBackTo)
                ' testSuccess stays False when no branch matched, so an unknown test type shows
                ' "Test Stopped".
                If testSuccess Then
                    AddToTestText(MultiLang.Translate("Test Completed"))
                    LabelStatus.Text = MultiLang.Translate("Test Completed")
                Else
                    LabelStatus.Text = MultiLang.Translate("Test Stopped")
                End If
                LabelStatus.ForeColor = Color.Black
            End If
        Catch ex As Exception
            ' Errors are logged and shown in a message box, not rethrown, so a failed retest
            ' leaves the form open.
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("An error occurred!") & Environment.NewLine & ex.Message, MultiLang.Translate("Error"),
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            UI.testEnded()
        End Try



    End Sub

    Private Sub tmrAutoButton_Tick(sender As Object, e As EventArgs) Handles tmrAutoButton.Tick
        ' The timer is turned off before the click is simulated, so it starts the test only once
        ' per tick.
        tmrAutoButton.Enabled = False
        ButtonTest_Click(sender, e)
    End Sub
#End Region 'Standard tab


#Region "Standard: Form Event Handlers"

    'Do these routines when exiting the form
    Private Sub StandardTest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Close any open commports
        _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
        'Re-enable ready for testing backlight
        _MCERun.TurnOnReadyForTestingBacklight("", False)

        ' FinishTest runs after the comm port is closed and the backlight is reset, and gets the
        ' recorded time and the log flag.
        _MCERun.FinishTest(_gmtDateTime, _logTestCompleted)

    End Sub

#End Region 'Form Events

#Region "Standard: Form Functions"

    Private ReadOnly Property IsPractice() As Boolean
        Get
            Return references.ActiveSelection.isPractice
        End Get
    End Property

#End Region 'Form Functions

#Region "Standard Theta: Form Initialization"

    Public Sub FormInitializeAnalystView()
        ' The flag is set before FormInitialize runs, so the analyst view is in effect during
        ' setup. DirectCast throws if _testSetup is not an MceAutoTestSetup.
        isAnalystView = True
        FormInitialize(DirectCast(_testSetup, MceAutoTestSetup).AutoButtonTriggered)
    End Sub
    Private Function GetAmbientTemperature(ByVal testSetup As DataSet, ByVal sectionID As Integer, ByVal testTypeId As Integer) As Integer
        Dim tRows As DataRow()
        If UI.runningInSimplified Then
            ' Late-bound object: the station settings members are resolved at run time.
            Dim useStationTemperature As Object = references.UI.simplifiedmodedata
            ' With station settings on, the station temperature is returned and the dataset is not
            ' read at all.
            If useStationTemperature.UseStationSettings Then Return useStationTemperature.StationTesterTemperature
            useStationTemperature = Nothing
        End If

        ' Filters the numeric setup data by section, test type and ts_nc_id 16. When several rows
        ' match, only the first one is used.
        tRows = testSetup.Tables("q_belmemex_ts_num_data_by_asset").Select(String.Format("belmemex_as_sect_id = '{0}' and test_type_id = '{1}' and ts_nc_id = '16'", sectionID, testTypeId))
        If tRows.Length = 0 Then Return 40 'set default as 40 degree F when not found (ideally this should never happen
        ' The data_value column is converted to Integer on return.
        Return tRows(0)("data_value")
    End Function

#End Region 'Initialization

    Private Sub PopulateVoltageBox()
        Dim listRows() As DataRow
        ' Only list entries with ts_list_id 15 become voltage choices.
        listRows = TestSetupDS.Tables("q_belmemex_ts_list_values").Select("ts_list_id = '15'")
        Dim cur As Integer = 0
        For Each row In listRows
            cur = row("ts_list_value")

            ' Without the 5 kV module, values above 1000 are skipped. For example, the list 500,
            ' 1000, 2500 gives the items 500 and 1000.
            If MceInterface.GetInstance.ModuleEnabledFor5kv Then
                cboxVoltage.Items.Add(cur)
            Else
                If cur <= 1000 Then
                    cboxVoltage.Items.Add(cur)
                End If
            End If

            'Select listItem in dropdown box
            If cur = _selectedVoltage AndAlso (MceInterface.GetInstance.ModuleEnabledFor5kv OrElse cur <= 1000) Then cboxVoltage.SelectedIndex = cboxVoltage.Items.Count - 1

        Next
    End Sub
    Private Sub cboxVoltage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxVoltage.SelectedIndexChanged
        ' Also fires when PopulateVoltageBox sets SelectedIndex, which writes back the same value.
        _selectedVoltage = cboxVoltage.SelectedItem
    End Sub
    Private Sub AddInitialSimplifiedControls()

        ' The simplified Begin Test button calls the same handler as ButtonTest.
        _testButton = New Button
        _testButton.Text = MultiLang.Translate("Begin Test")
        _testButton.Width = ButtonTest.Width
        _testButton.Tag = New SimplifiedButtonTag(MultiLang.Translate("Begin Test"), SimplifiedIconSelection.BeginTestForm, Nothing)
        AddHandler _testButton.Click, AddressOf ButtonTest_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_testButton, Me.GetHashCode())

        ' Panel state before the test. Compared with AddAfterTestSimplifiedControls, only
        ' ComposeNote and MessageCenter differ, in their second value.
        Dim simplifiedButtonTestControlPanelState As New SimpleControlPanelButtonsState(True)
        With simplifiedButtonTestControlPanelState
            .ComposeNote.SetValues(True, False)
            .GoBack.SetValues(True, True)
            .TestSelection.SetValues(False, False)
            .FaultZone.SetValues(False, False)
            .TestHistory.SetValues(False, False)
            .MessageCenter.SetValues(True, False)
        End With

        UI.simplifiedmenucontroller.SetButtonEnabledState(simplifiedButtonTestControlPanelState)

        ' The up, down and retest buttons are created hidden; DisplaySimplifiedRetestPanel and
        ' AddAfterTestSimplifiedControls show them later.
        _upButton = New Button
        _upButton.Visible = False
        _upButton.Tag = New SimplifiedButtonTag(MultiLang.Translate("Move Cursor Up"), SimplifiedIconSelection.Up, Nothing)
        _upButton.ImageAlign = ContentAlignment.MiddleCenter
        _upButton.TextImageRelation = TextImageRelation.ImageBeforeText
        AddHandler _upButton.Click, AddressOf btnUp_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_upButton, Me.GetHashCode())

        _downButton = New Button
        _downButton.Visible = False
        _downButton.Tag = New SimplifiedButtonTag(MultiLang.Translate("Move Cursor Down"), SimplifiedIconSelection.Down, Nothing)
        _downButton.ImageAlign = ContentAlignment.MiddleCenter
        _downButton.TextImageRelation = TextImageRelation.ImageBeforeText
        AddHandler _downButton.Click, AddressOf btnDown_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_downButton, Me.GetHashCode())

        _retestButton = New Button
        _retestButton.Visible = False
        _retestButton.Text = MultiLang.Translate("Retest")
        _retestButton.Tag = New SimplifiedButtonTag(MultiLang.Translate("Retest"), SimplifiedIconSelection.Retest, Nothing)
        _retestButton.Width = ButtonTest.Width
        AddHandler _retestButton.Click, AddressOf btnRetest_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_retestButton, Me.GetHashCode())
    End Sub

    Private Sub DisplaySimplifiedRetestPanel(ByVal isVisible As Boolean)
        If UI.RunningInSimplified Then
            _upButton.Visible = isVisible
            _downButton.Visible = isVisible
            _retestButton.Visible = isVisible
            ' The stop button always has the opposite visibility of the retest controls: it shows
            ' during a test, and the retest panel shows after it.
            _stopButton.Visible = Not isVisible
        End If
    End Sub

    Private Sub AddAfterTestSimplifiedControls()
        Try
            If UI.runninginsimplified Then
                DisplayTestButton(False)
                DisplayStopTestButton(False)

                ' Panel state after the test; ComposeNote and MessageCenter now get True as their
                ' second value.
                Dim simplifiedButtonTestControlPanelState As New SimpleControlPanelButtonsState(True)
                With simplifiedButtonTestControlPanelState
                    .ComposeNote.SetValues(True, True)
                    .GoBack.SetValues(True, True)
                    .TestSelection.SetValues(False, False)
                    .FaultZone.SetValues(False, False)
                    .TestHistory.SetValues(False, False)
                    .MessageCenter.SetValues(True, True)
                End With

                UI.simplifiedmenucontroller.SetButtonEnabledState(simplifiedButtonTestControlPanelState)

                ' After a user stop, the up, down and retest buttons stay hidden.
                If Not _userStopTest Then
                    'If we run out of time, the test will be decided ot be stopped
                    _upButton.Visible = True
                    _downButton.Visible = True
                    _retestButton.Visible = True
                End If


            End If
        Catch ex As Exception
            ' Errors here are logged only, so a failure in building the panel does not break the
            ' end of the test.
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub DisplayTestButton(ByVal isVisible As Boolean)
        If references.UI.RunningInSimplified Then
            ' In simplified mode the form's own ButtonTest is always hidden, and only the panel
            ' button follows isVisible.
            SwitchVisibility(ButtonTest, False)
            SwitchVisibility(_testButton, isVisible)
        Else
            SwitchVisibility(ButtonTest, isVisible)
        End If
    End Sub

    Private Sub DisplayStopTestButton(ByVal isVisible As Boolean)
        If references.UI.RunningInSimplified Then
            ' The same split as DisplayTestButton: the form's ButtonStop stays hidden in
            ' simplified mode.
            SwitchVisibility(ButtonStop, False)
            SwitchVisibility(_stopButton, isVisible)
        Else
            SwitchVisibility(ButtonStop, isVisible)
        End If
    End Sub

    Private Sub SwitchVisibility(ByRef control As Button, ByVal isVisible As Boolean)
        ' The null check lets the callers run before the simplified buttons have been created.
        If control IsNot Nothing Then control.Visible = isVisible
    End Sub

    Private Sub AddToTestText(ByVal text As String)
        TestText.Items.Add(text)
        ' Scrolls the list so the newest line is always in view.
        TestText.TopIndex = TestText.Items.Count - 1
        ' Repaints right away so each line appears while a long test is still holding the UI
        ' thread.
        Update()

    End Sub

    Private Sub AddLeadCheckStatusToStatusWindow(ByVal leadNumber As Integer, ByVal dataQuality As Integer)
        Dim Quality As String = ""


        ' Only a quality of 2 counts as PASSED; any other value, including 0 or a negative one, is
        ' reported as FAILED.
        If dataQuality = 2 Then
            Quality = MultiLang.Translate("PASSED")
        Else
            Quality = MultiLang.Translate("FAILED")
        End If

        ' For example, lead 3 with quality 1 adds "Impedance - Test Lead 3: FAILED", after
        ' translation.
        AddToTestText(MultiLang.TranslateFormat("Impedance - Test Lead {0}: {1}", leadNumber, Quality))
    End Sub

End Class
End Namespace
