' Partial form logic for a standard motor test: menu handlers, the read-only result properties,
' the test/stop/retest buttons, voltage and temperature setup, and the extra buttons used in
' simplified mode. A test starts from ButtonTest_Click, either from a click or once from
' tmrAutoButton. ButtonStop_Click raises _userStopTest, which ButtonTest_Click and Retest clear
' again before their next run. Clicking a grid row's button calls Retest, which reruns only that
' row's test. It allows saving only while _allowSave stays True. In simplified mode, the standard
' Exit and Save buttons are always hidden. Panel buttons created by AddInitialSimplifiedControls
' and AddStopButton take their place, and DisplaySimplifiedRetestPanel switches them.
Imports System.Threading.Thread
Imports System.Runtime.InteropServices
Imports belmemex.util.MultiLang
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util
Imports ZenroLin

Namespace belmemex.mce

Partial Public Class StandardTest
    Inherits BelmemexForm

    Private Sub print(ByVal IsPreview As Boolean)
        MsgBox("This function not yet implemented")
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Closing is ignored while _fileMenu is disabled, so this menu item cannot end the form in
    ''' that state; a close that does happen runs StandardTest_FormClosing.
    ''' </summary>
    Private Sub exitMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _fileMenu.Enabled Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless _viewMenu is enabled.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _viewMenu.Enabled Then
            ' Declared as Object, so the methodInterface call below is resolved late, at run time.
            Dim messageInterface As Object
            Dim Notes As New composeDiagnosticMsg
            Try
                ' Any failure here or in the call below is shown through Debug.DisplayError and
                ' not rethrown, so the menu click itself never throws.
                messageInterface = UI().getComponentRef("Messaging")
                ' The message carries the current asset, section and test type so the note is tied
                ' to this test.
                Notes.AssetOrgSite = _assetSiteId
                Notes.MsgTypeId = CStr(1)
                Notes.BelmemexAssetSectionId = CStr(_belmemexAssetSectionId)
                Notes.TestTypeID = CStr(_testTypeId)
                Notes.AssetName = _assetName
                Notes.AssetUUID = _assetUUID
                messageInterface.methodInterface("composeDiagnosticMsg", Notes)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End If
    End Sub

    Private Sub saveMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Retest buttons are disabled before SaveTest runs, so no row can be retested while the
        ' save is in progress.
        DissableRetestButtons()
        Dim testPassed As Boolean = SaveTest()
    End Sub
    ''' <summary>
    ''' The Standard* properties expose the current test's setup and results read-only for other
    ''' code. Each one returns its backing field as it stands at the time of the call.
    ''' </summary>
    Public ReadOnly Property StandardAssetSiteId() As String
        Get
            Return _assetSiteId
        End Get
    End Property
    Public ReadOnly Property StandardAssetUUID() As String
        Get
            Return _assetUUID
        End Get
    End Property
    Public ReadOnly Property StandardGMTDateTime() As String
        Get
            Return _gmtDateTime
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexAssetSectionId() As Integer
        Get
            Return _belmemexAssetSectionId
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexTechClassName() As String
        Get
            Return _belmemexTechClassName
        End Get
    End Property
    ''' <summary>
    ''' Returns the constant 1, not a field, so it does not change with the loaded asset.
    ''' </summary>
    Public ReadOnly Property StandardBelmemexTechClassId() As Integer
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property StandardTestTypeId() As Integer
        Get
            Return _testTypeId
        End Get
    End Property
    Public ReadOnly Property StandardUnitID() As Integer
        Get
            Return _unitID
        End Get
    End Property
    Public ReadOnly Property StandardIsBaseline() As Boolean
        Get
            Return _isBaseline
        End Get
    End Property
    Public ReadOnly Property StandardAgentName() As String
        Get
            Return _agentName
        End Get
    End Property
    Public ReadOnly Property StandardFrequency() As Integer
        Get
            Return _testFreq
        End Get
    End Property
    Public ReadOnly Property StandardChargeTime() As Integer
        Get
            Return _chargeTime
        End Get
    End Property
    Public ReadOnly Property StandardVoltage() As Integer
        Get
            Return _selectedVoltage
        End Get
    End Property
    Public ReadOnly Property StandardMotorTemp() As Single
        Get
            Return _ambTemp
        End Get
    End Property
    Public ReadOnly Property StandardRes() As Single
        Get
            Return _resToGroundMegResults
        End Get
    End Property
    Public ReadOnly Property StandardCorrRes() As Single
        Get
            Return _corrRes
        End Get
    End Property
    Public ReadOnly Property StandardCap() As Single
        Get
            Return _capToGroundVal
        End Get
    End Property
    ''' <summary>
    ''' Indexes 0, 1 and 2 of the phase-to-phase arrays map to the 12, 13 and 23 lead pairs. The
    ''' same mapping is used by the inductance, data-status and override-id properties below.
    ''' </summary>
    Public ReadOnly Property StandardRes12() As Single
        Get
            Return _resisVals(0)
        End Get
    End Property
    Public ReadOnly Property StandardRes13() As Single
        Get
            Return _resisVals(1)
        End Get
    End Property
    Public ReadOnly Property StandardRes23() As Single
        Get
            Return _resisVals(2)
        End Get
    End Property
    Public ReadOnly Property StandardInd12() As Single
        Get
            Return _indVals(0)
        End Get
    End Property
    Public ReadOnly Property StandardInd13() As Single
        Get
            Return _indVals(1)
        End Get
    End Property
    Public ReadOnly Property StandardInd23() As Single
        Get
            Return _indVals(2)
        End Get
    End Property
    Public ReadOnly Property StandardAveInd() As Single
        Get
            Return _inductanceAverage
        End Get
    End Property
    Public ReadOnly Property StandardResImbl() As Single
        Get
            Return _resImbl
        End Get
    End Property
    Public ReadOnly Property StandardIndImbl() As Single
        Get
            Return _indImbl
        End Get
    End Property
    Public ReadOnly Property StandardCorrRes12() As Single
        Get
            Return _corrRes12
        End Get
    End Property
    Public ReadOnly Property StandardResDataStatus() As Integer
        Get
            Return _resDataStatus
        End Get
    End Property
    ''' <summary>
    ''' The setter is Private, so only this class can change the status; outside code can only read
    ''' it.
    ''' </summary>
    Public Property StandardCorrResDataStatus() As Integer
        Get
            Return _corrResDataStatus
        End Get
        Private Set(ByVal value As Integer)
            _corrResDataStatus = value
        End Set
    End Property
    Public ReadOnly Property StandardCapDataStatus() As Integer
        Get
            Return _capDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardRes12DataStatus() As Integer
        Get
            Return _resValsDataStatus(0)
        End Get
    End Property
    Public ReadOnly Property StandardRes13DataStatus() As Integer
        Get
            Return _resValsDataStatus(1)
        End Get
    End Property
    Public ReadOnly Property StandardRes23DataStatus() As Integer
        Get
            Return _resValsDataStatus(2)
        End Get
    End Property
    Public ReadOnly Property StandardInd12DataStatus() As Integer
        Get
            Return _indValsDataStatus(0)
        End Get
    End Property
    Public ReadOnly Property StandardInd13DataStatus() As Integer
        Get
            Return _indValsDataStatus(1)
        End Get
    End Property
    Public ReadOnly Property StandardInd23DataStatus() As Integer
        Get
            Return _indValsDataStatus(2)
        End Get
    End Property
    Public ReadOnly Property StandardAveIndDataStatus() As Integer
        Get
            Return _aveIndDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardResImblDataStatus() As Integer
        Get
            Return _resImblDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardIndImblDataStatus() As Integer
        Get
            Return _indImblDataStatus
        End Get
    End Property
    Public ReadOnly Property StandardCorrRes12DataStatus() As Integer
        Get
            Return _corrRes12DataStatus
        End Get
    End Property
    Public ReadOnly Property StandardAveIndLCStatus() As Integer
        Get
            Return _aveIndLCStatus
        End Get
    End Property
    Public ReadOnly Property StandardResImblLCStatus() As Integer
        Get
            Return _resImblLCStatus
        End Get
    End Property
    Public ReadOnly Property StandardIndImblLCStatus() As Integer
        Get
            Return _indImblLCStatus
        End Get
    End Property
    Public ReadOnly Property StandardBelmemexMlocOverIdRes() As Integer
        Get
            Return _belmemexMlocOverID_Res
        End Get
    End Property
    ''' <summary>
    ''' Like StandardCorrResDataStatus, this value is writable only from inside the class.
    ''' </summary>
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
    Public ReadOnly Property GetTestLocID() As Integer
        Get
            Return _testLocItemID
        End Get
    End Property

    ''' <summary>
    ''' The getter hands out the array itself, not a copy. A caller that changes an element
    ''' therefore changes _whatToSave directly.
    ''' </summary>
    Public Property AllowSaves() As Boolean()
        Get
            Return _whatToSave
        End Get

        Set(ByVal Value As Boolean())
            _whatToSave = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no access modifier, so it is Public by the language default, and it is the only
    ''' result-related property with a public setter.
    ''' </summary>
    Property DoubleMagneticDischarge As Boolean
        Set(value As Boolean)
            _DoubleMagneticDischarge = value
        End Set
        Get
            Return _DoubleMagneticDischarge
        End Get
    End Property


    ''' <summary>
    ''' Prepares the form for a full run before RunTest: it clears the stop flag and hides Exit,
    ''' Save and Test. It disables the close box and custom fields, resets progress and clears row
    ''' highlights.
    ''' </summary>
    Private Sub ButtonTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
        _userStopTest = False
        DisplayExitButton(False)
        DisplaySaveButton(False)
        DisplayTestButton(False)
        ClsUtil.DisableX(Me)
        DisableCustomParameterFields()
        ProgressBar2.Value = 0
        DeHighLightAllRows()
        RunTest()
    End Sub
    ''' <summary>
    ''' Creates the stop button only in simplified mode, so _stopButton stays unset on the standard
    ''' form. It is registered with the simplified panel under this form's hash code, the same key
    ''' used for the other panel buttons.
    ''' </summary>
    Private Sub AddStopButton()
        Dim inSimplified As Boolean = UI.runningInSimplified()
        If inSimplified Then
            _stopButton = New Button
            _stopButton.Text = Translate("Stop Test")
            _stopButton.Tag = New Global.belmemex.util.SimplifiedButtonTag("Stop Test", SimplifiedIconSelection.stopTest, Nothing)
            _stopButton.Width = ButtonTest.Width
            AddHandler _stopButton.Click, AddressOf ButtonStop_Click
            UI.simplifiedmenucontroller.AddButtonToPanel(_stopButton, Me.GetHashCode())
        End If
    End Sub

    ''' <summary>
    ''' Only raises _userStopTest and updates the display; nothing in this method ends the
    ''' measurement itself.
    ''' </summary>
    Private Sub ButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonStop.Click
        _userStopTest = True
        DisplayStopTestButton(False)
        ' Application.DoEvents processes pending window messages so the hidden stop button
        ' repaints before the status text changes. It can also dispatch other queued events at
        ' this point.
        Application.DoEvents()
        LabelStatus.Text = Translate("Test Stopped")
        LabelStatus.ForeColor = Color.Black
        AddToTestText("")
        AddToTestText(Translate("User Stopped Test"))
        ' Exit is disabled here rather than hidden, so the user cannot leave while the stop is
        ' still taking effect.
        BtnExit.Enabled = False
        HideTestProgressLabels()
    End Sub

    ''' <summary>
    ''' In simplified mode Exit is always hidden whatever isVisible says; DisplaySaveButton follows
    ''' the same rule for Save.
    ''' </summary>
    Private Sub DisplayExitButton(ByVal isVisible As Boolean)
        BtnExit.Visible = isVisible
        If UI.RunningInSimplified Then
            BtnExit.Visible = False
        End If
    End Sub

    Private Sub DisplaySaveButton(ByVal isVisible As Boolean)
        btnSave.Visible = isVisible
        If UI.RunningInSimplified Then
            btnSave.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A button cell in the Spread grid reports its row in e.Row, and that row alone is retested.
    ''' </summary>
    Private Sub DataGrid_ButtonClicked(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.EditorNotifyEventArgs) Handles DataGrid.ButtonClicked
        Retest(e.Row)
    End Sub

    ''' <summary>
    ''' Reruns the single test at rowNumber, using the lead numbers stored for that row in
    ''' _leadVals. UI.TestInProgress is called first. The Finally block always calls UI.testEnded,
    ''' including on the early Exit Sub paths and after an error.
    ''' </summary>
    Private Sub Retest(ByVal rowNumber As Integer)
        Try
            UI.TestInProgress()
            Dim IsCompleted As Boolean

            ' Not binds tighter than Or, so this reads (Not _testDone) Or _inTest. A retest is
            ' allowed only after a completed test and while no test is running.
            If Not _testDone Or _inTest Then
                Exit Sub
            End If
            DisplaySimplifiedRetestPanel(False)
            DissableRetestButtons()
            'reset all status labels
            LabelStatus.Text = Translate("In Progress")
            LabelStatus.ForeColor = Color.Red
            DeHighLightAllRows()
            DisableMenus()
            ClsUtil.DisableX(Me)
            _saveMenu.Enabled = False
            DisplayStopTestButton(True)
            DisplaySaveButton(False)
            DisplaySaveButton(False)
            DisplayExitButton(False)
            _saveMenu.Enabled = False
            lblTestProgress.Text = ""
            lblTestProgress.Visible = False
            _userStopTest = False
            Dim curRow As Integer = rowNumber
            ' The row's test type is matched against _testTypes(0) to (4) in order, and only the
            ' first match runs. A row matching none of them runs no test, and IsCompleted stays
            ' False.
            If (_testAtLoc(curRow) = _testTypes(0)) Then
                HighLightRow(curRow)
                IsCompleted = TestLead(_leadVals(curRow, 0), curRow)
                If IsCompleted = False Then
                    ' _allowSave is only ever cleared in this method, never set back to True.
                    ' After one failed retest, saving stays blocked for all later retests here.
                    _allowSave = False
                End If
            ElseIf (_testAtLoc(curRow) = _testTypes(1)) Then
                HighLightRow(curRow)
                IsCompleted = TestResisToGnd(_leadVals(curRow, 0), curRow)
                ' Exiting here skips the button and status restoration below. The Finally block
                ' still calls UI.testEnded.
                Exit Sub
            ElseIf (_testAtLoc(curRow) = _testTypes(2)) Then
                HighLightRow(curRow)
                IsCompleted = TestResisLeadToLead(_leadVals(curRow, 0), _leadVals(curRow, 1), curRow)
                If IsCompleted = False Then
                    _allowSave = False
                End If
            ElseIf (_testAtLoc(curRow) = _testTypes(3)) Then
                HighLightRow(curRow)
                IsCompleted = TestIndLeadToLead(_leadVals(curRow, 0), _leadVals(curRow, 1), curRow)
                If IsCompleted = False Then
                    _allowSave = False
                End If
            ElseIf (_testAtLoc(curRow) = _testTypes(4)) Then
                HighLightRow(curRow)
                IsCompleted = TestCapToGnd(_leadVals(curRow, 0), curRow)
                If IsCompleted = False Then
                    _allowSave = False
                End If
            End If



            ' Or evaluates both operands. Restoration runs when the row is not a
            ' resistance-to-ground test or when _doPITest is False.
            If _testAtLoc(curRow) <> _testTypes(1) Or _doPITest = False Then
                ' With _allowSave still True, retest and Save are offered and Exit is hidden.
                ' Otherwise Save is hidden and Exit is shown so the user can leave without saving.
                If _allowSave Then
                    EnableRetestButtons()
                    _saveMenu.Enabled = True
                    DisplaySaveButton(True)
                    btnSave.Enabled = True
                    DisplayExitButton(False)
                Else
                    _saveMenu.Enabled = False
                    DisplaySaveButton(False)
                    DisplayExitButton(True)
                End If

                EnableMenus()
                ClsUtil.EnableX(Me)
                DisplayStopTestButton(False)
                DisplaySimplifiedRetestPanel(True)
                DeHighLightRow(curRow)

                ' IsCompleted is False when the row's test method returned False or no test type
                ' matched. In either case the status shows "Test Stopped".
                If IsCompleted = True Then
                    AddToTestText(Translate("Test Completed"))
                    LabelStatus.Text = Translate("Test Completed")
                Else
                    LabelStatus.Text = Translate("Test Stopped")
                End If
                LabelStatus.ForeColor = Color.Black
            End If
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(Translate("An error occurred!") & Environment.NewLine & ex.Message, _
                Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            UI.testEnded()
        End Try

    End Sub

    ''' <summary>
    ''' The timer is disabled before starting, so each time it is enabled it triggers the test only
    ''' once.
    ''' </summary>
    Private Sub tmrAutoButton_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrAutoButton.Tick
        tmrAutoButton.Enabled = False

        ButtonTest_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Runs on every close, whether from exitMenu or the window frame. It closes the comm port for
    ''' the current practice setting, turns the ready backlight off and finishes the test log with
    ''' _gmtDateTime and _logTestCompleted.
    ''' </summary>
    Private Sub StandardTest_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _MCERun.CloseCommport(UI.ActiveSelection.isPractice)
        _MCERun.TurnOnReadyForTestingBacklight("", False)
        _MCERun.FinishTest(_gmtDateTime, _logTestCompleted)
    End Sub

    Private ReadOnly Property IsPractice() As Boolean
        Get
            ' Any nonzero isPractice value counts as practice.
            Return (References.ActiveSelection.isPractice <> 0)
        End Get
    End Property


    ''' <summary>
    ''' Station settings take priority in simplified mode. Otherwise the value comes from the
    ''' test-setup row for this section and test type, and 40.0 is returned when no row exists. The
    ''' value is rounded to two decimals, midpoint away from zero, so 23.455 becomes 23.46 and
    ''' -1.005 becomes -1.01.
    ''' </summary>
    Private Function GetAmbientTemperature(ByVal testSetup As DataSet, ByVal sectionID As Integer, ByVal testTypeId As Integer) As Double
        If UI.runningInSimplified Then
            Dim settings = References.UI.simplifiedmodedata
            If settings.UseStationSettings() Then
                Return CType(settings.StationTesterTemperature, Double)
            End If

        End If
        ' The filter values are inserted as quoted strings into the DataTable.Select expression.
        ' Only the first matching row is used below.
        Dim stuff() As DataRow = testSetup.Tables("q_belmemex_ts_num_data_by_asset").Select(String.Format("belmemex_as_sect_id = '{0}' and test_type_id = '{1}' and ts_nc_id = '16'", sectionID, testTypeId))
        If stuff.Length = 0 Then
            Return 40.0
        End If
        Return Math.Round(Convert.ToDecimal(stuff(0)("data_value")), 2, MidpointRounding.AwayFromZero)

    End Function


    ''' <summary>
    ''' Fills cboxVoltage from the list values in the setup data. When the module is not 5 kV
    ''' enabled, only values up to 1000 are added. For example, with list values 500, 1000 and 2500,
    ''' only 500 and 1000 appear. If _selectedVoltage is 2500, no item is selected and
    ''' _selectedVoltage keeps 2500.
    ''' </summary>
    Private Sub PopulateVoltageBox()
        Dim testSetupVoltageData() As DataRow = _testSetupDataSet.Tables("q_belmemex_ts_list_values").Select("ts_list_id = '15'")
        Dim voltage As Integer = 0
        For Each v As DataRow In testSetupVoltageData
            voltage = CInt(v("ts_list_value"))
            If MceInterface.GetInstance().ModuleEnabledFor5kv() Then
                cboxVoltage.Items.Add(voltage)
            ElseIf voltage <= 1000 Then
                cboxVoltage.Items.Add(voltage)
            End If
            ' The selection check repeats the add condition, so SelectedIndex only points at an
            ' item that was actually added, namely the last one. If the same voltage is listed
            ' twice, the later entry ends up selected.
            If voltage = _selectedVoltage AndAlso (MceInterface.GetInstance().ModuleEnabledFor5kv() OrElse voltage <= 1000) Then
                ' Setting SelectedIndex raises cboxVoltage_SelectedIndexChanged, which writes the
                ' same voltage back into _selectedVoltage.
                cboxVoltage.SelectedIndex = cboxVoltage.Items.Count - 1
            End If
        Next
    End Sub

    Private Sub cboxVoltage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboxVoltage.SelectedIndexChanged
        ' Items are added as Integer, so CInt just unboxes the selected value. Every user change
        ' of the box replaces the voltage used for the test.
        _selectedVoltage = CInt(cboxVoltage.SelectedItem)
    End Sub

    ''' <summary>
    ''' Builds the simplified-mode controls. The Begin Test button is wired to the same handler as
    ''' ButtonTest. The panel's shared buttons get their initial enabled states. The up, down and
    ''' retest buttons start hidden. All of them are registered under this form's hash code.
    ''' </summary>
    Private Sub AddInitialSimplifiedControls()
        _testButton = New Button
        _testButton.Text = Translate("Begin Test")
        _testButton.Width = ButtonTest.Width
        _testButton.Tag = New Global.belmemex.util.SimplifiedButtonTag(Translate("Begin Test"), SimplifiedIconSelection.startTest, Nothing)
        AddHandler _testButton.Click, AddressOf ButtonTest_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_testButton, Me.GetHashCode())

        ' The states are applied as a group through SetButtonEnabledState after each one is set
        ' below.
        Dim buttonStates As SimpleControlPanelButtonsState = New SimpleControlPanelButtonsState(True)
        With buttonStates
            .ComposeNote.SetValues(True, False)
            .GoBack.SetValues(True, True)
            .TestSelection.SetValues(False, False)
            .FaultZone.SetValues(False, False)
            .TestHistory.SetValues(False, False)
            .MessageCenter.SetValues(True, False)
        End With
        UI.simplifiedmenucontroller.SetButtonEnabledState(buttonStates)

        _upButton = New Button
        _upButton.Visible = False
        _upButton.Tag = New Global.belmemex.util.SimplifiedButtonTag(Translate("Move Cursor Up"), SimplifiedIconSelection.moveCursorUp, Nothing)
        _upButton.ImageAlign = ContentAlignment.MiddleCenter
        _upButton.TextImageRelation = TextImageRelation.ImageBeforeText
        AddHandler _upButton.Click, AddressOf btnUp_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_upButton, Me.GetHashCode())

        _downButton = New Button
        _downButton.Visible = False
        _downButton.Tag = New Global.belmemex.util.SimplifiedButtonTag(Translate("Move Cursor Down"), SimplifiedIconSelection.moveCursorDown, Nothing)
        _downButton.ImageAlign = ContentAlignment.MiddleCenter
        _downButton.TextImageRelation = TextImageRelation.ImageBeforeText
        AddHandler _downButton.Click, AddressOf btnDown_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_downButton, Me.GetHashCode())

        _retestButton = New Button
        _retestButton.Visible = False
        _retestButton.Text = Translate("Retest")
        _retestButton.Tag = New Global.belmemex.util.SimplifiedButtonTag(Translate("Retest"), SimplifiedIconSelection.repeatTest, Nothing)
        _retestButton.Width = ButtonTest.Width
        AddHandler _retestButton.Click, AddressOf btnRetest_Click
        UI.simplifiedmenucontroller.AddButtonToPanel(_retestButton, Me.GetHashCode())
    End Sub

    ''' <summary>
    ''' Only acts in simplified mode. The up, down and retest buttons share one visibility, and the
    ''' stop button always takes the opposite, so stop is hidden whenever retesting is offered.
    ''' </summary>
    Private Sub DisplaySimplifiedRetestPanel(ByVal isVisible As Boolean)
        If UI.RunningInSimplified Then
            _upButton.Visible = isVisible
            _downButton.Visible = isVisible
            _retestButton.Visible = isVisible
            _stopButton.Visible = Not isVisible
        End If
    End Sub


End Class
End Namespace
