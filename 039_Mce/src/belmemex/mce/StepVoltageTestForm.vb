' Runs a step voltage test on a motor through the MCE hardware, optionally after a pre-charge
' PI/DA run, and offers the results for saving when the form closes. The start, final and
' increment combo boxes set StartVoltage, FinalVoltage and VoltageIncr, and from these the test
' time label and the result grid rows are rebuilt. The tmrPITest and tmrTestTime timers take the
' readings through ReadResistance and ReadCurrent. The Pre-Charge button runs PITest, waits in a
' DoEvents loop until the PI run stops, then calls runStepTest; EndPITest and EndTest report why a
' run stopped and set the save flags. Closing calls SaveTest first, and only if it returns True
' does the Closing handler stop the timer and shut the comm ports; in simplified mode, twin
' buttons on a shared UI panel mirror the form's own buttons.
Imports System.ComponentModel
Imports Mce.FormStackableBase
Imports Mce.FormSynchronizableBase
Imports Mce.FormMceRunBase
Imports belmemex.util
Imports belmemex.util.database
Imports belmemex.util.General
Imports belmemex.util.Enums
Imports ZenroLin
Imports ZenroLin.Simplified

Namespace belmemex.mce

    Partial Public Class StepVoltageTestForm
        Implements IFormStackable

        Private _testSelection As Object
        Private _assetManager As Object
        Private _charting As Object
        Private _assetSiteId, _assetUUID As String
        Private _assetName As String
        Private _severityName As String
        Private _severityColor As Integer
        Private _HealthLevelID As Integer
        Private _belmemexAssetSectionName As String
        Private _belmemexTechClassName As String
        Private _agentName As String
        Private _assetLocation As String
        Private _cLinelegendTime As C1.Win.C1Chart.ChartDataSeries
        Private _cLinelegendVoltage As C1.Win.C1Chart.ChartDataSeries
        ''' <summary>
        ''' Index of the chart group that every SliderScroll, chartzoom and legend lookup in this
        ''' form addresses.
        ''' </summary>
        Private _chartGroupPrmIndex As Byte = 0
        Private _chGroupSecIndex As Byte = 1
        ''' <summary>
        ''' Step test readings, passed with _testsCompleted to ClsSaveMCEData.SaveStepVoltageTest;
        ''' _testsCompleted also picks the grid row EndTest highlights and gives stop times at 5
        ''' seconds per row.
        ''' </summary>
        Private _testResults As Single(,)
        Private _maxTests As Integer
        Private _testsCompleted As Integer
        Private _betweenTest As Integer
        Private _MCERun As IMCERun
        Private _eCaptureStatus As eCaptureStatus
        Private _testVoltage As Integer
        Private _testTime As Integer
        Private _inReadCurrent As Boolean
        Private _userStopTest As Boolean
        Private _testStarted As Boolean
        ''' <summary>
        ''' True while the hardware may be energized; the Closing handler stops the timer and comm
        ''' ports only when it is set, and EndTest and TestStartError clear it after doing that
        ''' shutdown themselves, so the shutdown is not repeated.
        ''' </summary>
        Private _closeOnExit As Boolean
        Private _gmtDateTime, _displayDateTime As String
        Private _isBaseline As Boolean
        Private _testTypeId As Integer
        Private _belmemexAssetSectionId As Integer
        Private DefLowLimResis As Single
        Private StartVoltage As Integer
        Private FinalVoltage As Integer
        Private VoltageIncr As Integer
        Private CurrentVoltage As Integer
        ''' <summary>
        ''' Candidate start voltages in ascending order, filled by SetupVoltageStartVoltArray;
        ''' AdjustStartVoltage lists only the entries below the chosen final voltage.
        ''' </summary>
        Private StartVoltArray() As String
        ''' <summary>
        ''' Gates the three voltage combo handlers, which ignore changes while it is False;
        ''' AdjustStartVoltage clears it while it edits the start list.
        ''' </summary>
        Private CboBoxInit As Boolean
        Private TestError As Boolean        'Error during test
        Private MCEResponseError As Boolean  'MCE not responding
        Private LowLimitTriggered As Boolean 'Low limit esceeded
        Private ResisErrorValue As Single
        Private CurrentSpike As Boolean
        Private CurrentErrorValue As Single
        Private LastCurrent As Single
        Private _asDBSite As String
        Private _asDBId As String
        Private _asTypeCode As String
        Private _chartDS As DataSet
        Private _testLocItemId As Integer
        ''' <summary>
        ''' Set once SaveTest's step voltage branch has reported a result, so a later close does not
        ''' prompt again.
        ''' </summary>
        Private _isSaved As Boolean
        Private gridNamePlate As FarPoint.Win.Spread.FpSpread

        'PI Test variables...
        Private PITestDataTemplate As DataSet
        Private PIAAsettingsByAsset As DataSet
        Private PIAAsettingsGlobal As DataSet
        Private OverRangeDataSet As DataSet
        Private ExceptionDataSet As DataSet
        Private AAsettingsByAsset As DataSet
        Private AAsettingsGlobal As DataSet
        Private PITestData As DataSet
        Private PITestEventsByAssetList As DataSet
        Private PIBaselineDateTime As String
        Private PIBaseLineExists As Boolean
        Private OverRangeVal As Single
        Private OverRangePlotValue As Single
        Private ChargeTime As Integer = 600
        Private DefVolt1 As Integer
        Private PIInReadResistance As Boolean
        Private PIMCENotRespond As Boolean
        Private LowLimitError As Boolean
        Private UserStopPITest As Boolean
        Private PITestStopped As Boolean
        Private PIDataStatus As DataStatus
        Private DADataStatus As DataStatus
        Private PILCStatus As DataLCStatus
        Private DALCStatus As DataLCStatus
        Private FinalPolarIndex As String
        Private FinalDARatio As String
        ''' <summary>
        ''' Kept between PiDaAveraging calls: averaging turns on once a raw reading reaches 20000,
        ''' and PIAvgCount then grows by one per call up to 15.
        ''' </summary>
        Private PIAvgStarted As Boolean
        Private PIAvgCount As Integer
        ''' <summary>
        ''' PIAllowSave and PIDAIsSaved together decide whether SaveTest offers the PI data.
        ''' EndPITest sets them to a value and its negation, and the Pre-Charge click sets
        ''' PIDAIsSaved True until then.
        ''' </summary>
        Private PIAllowSave As Boolean
        Private Const BELMEMEX_MLOC_TYPE_ID_DA As Integer = 24
        Private Const BELMEMEX_MLOC_TYPE_ID_PI As Integer = 56
        Private _belmemexAssetTypeId As Integer
        Private _alertAlarmRef As Object
        Private CalcAATemplateDataSet As DataSet
        ''' <summary>
        ''' Row 0 holds the raw reading for each PI sample and row 1 the value PiDaAveraging derives
        ''' from it; CalcPIIndex and CalcDARatio divide row 1 entries.
        ''' </summary>
        Private PITestResults As Single(,)
        Private PIMaxTests As Integer
        Private PITestsCompleted As Integer
        ''' <summary>
        ''' Set only by the stop button; it ends the Pre-Charge wait loop and keeps the step test
        ''' from starting after it.
        ''' </summary>
        Private stopAllTests As Boolean
        Private UnitID As Integer
        Private PIIsBaseline As Boolean
        Private PIGMTDateTime As String
        Private PIDisplayDateTime As String
        Private PIDAIsSaved As Boolean
        ''' <summary>
        ''' Starts True. TestStartError is the only code that clears it, EndTest's completed branch
        ''' is the only code that sets it again, and EndTest passes it to FinishTest.
        ''' </summary>
        Private _logTestCompleted As Boolean = True
        Private _nameplateVoltage As Integer
        ''' <summary>
        ''' Buffered low-limit checker; EndTest and EndPITest clear its buffer so readings from one
        ''' run do not carry into the next.
        ''' </summary>
        Private _limitChecker As MceBufferedLowLimitChecker = New MceBufferedLowLimitChecker

        ''' <summary>
        ''' Each of these three properties reads through references on every call, so references
        ''' must be assigned, as the constructor does, before any of them is used.
        ''' </summary>
        Private ReadOnly Property UI As Object
            Get
                Return references.UI
            End Get
        End Property

        Private ReadOnly Property AssemblyLocation As String
            Get
                Return references.Location
            End Get
        End Property

        Private ReadOnly Property pdo As Object
            Get
                Return references.Pdo
            End Get
        End Property

        Private references As ReferenceObjects
        Private testSetup As ZenroLin.Mce.Test.StepVoltageTestSetup

        ''' <summary>
        ''' references and testSetup are stored before InitializeComponent runs, Panel1 of the split
        ''' container starts collapsed, and ButtonTest's click is wired here with AddHandler rather
        ''' than a Handles clause.
        ''' </summary>
        Public Sub New(ByRef referenceObject As ReferenceObjects, ByVal _testSetup As ZenroLin.Mce.Test.StepVoltageTestSetup)
            references = referenceObject
            testSetup = _testSetup
            InitializeComponent()
            Me.SplitContainer1.Panel1Collapsed = True
            AddHandler ButtonTest.Click, AddressOf ButtonTest_Click
        End Sub

        Public WriteOnly Property setTestSelectionRef As Object
            Set(ByVal value As Object)
                _testSelection = value
            End Set
        End Property

        ''' <summary>
        ''' Registers this form, by its hash code, as the UI's selected form and marks the MCE
        ''' selection group active each time the form gains focus.
        ''' </summary>
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            UI.openFormData.selectedForm = Me.GetHashCode
            UI.activeFormSelectionGroup = MceNotifyType.Mce
        End Sub

        ''' <summary>
        ''' The save prompt runs before MyBase.OnClosing. When SaveTest returns False the close is
        ''' cancelled and the base method, which raises Closing, is skipped, so
        ''' StepVoltageTest_Closing neither stops the timer nor de-energizes.
        ''' </summary>
        Protected Overrides Sub OnClosing(e As CancelEventArgs)
            If SaveTest() = False Then
                e.Cancel = True
            Else
                MyBase.OnClosing(e)
            End If
        End Sub

#Region "Step voltage test setup"
        Public ReadOnly Property StepAssetSiteId As String
            Get
                Return _assetSiteId
            End Get
        End Property

        Public ReadOnly Property StepAssetUUID As String
            Get
                Return _assetUUID
            End Get
        End Property

        Public ReadOnly Property StepGMTDateTime As String
            Get
                Return _gmtDateTime
            End Get
        End Property

        Public ReadOnly Property StepBelmemexAssetSectionId As Integer
            Get
                Return _belmemexAssetSectionId
            End Get
        End Property

        Public ReadOnly Property StepBelmemexTechClassName As String
            Get
                Return _belmemexTechClassName
            End Get
        End Property

        ''' <summary>
        ''' Returns a fixed value, as StepUnitID below does; neither depends on the test state.
        ''' </summary>
        Public ReadOnly Property StepBelmemexTechClassId As Integer
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property StepTestTypeId As Integer
            Get
                Return _testTypeId
            End Get
        End Property

        Public ReadOnly Property StepUnitID As String
            Get
                Return "123"
            End Get
        End Property

        Public ReadOnly Property StepIsBaseline As Boolean
            Get
                Return _isBaseline
            End Get
        End Property

        Public ReadOnly Property StepAgentName As String
            Get
                Return _agentName
            End Get
        End Property

        Public ReadOnly Property StepStartVoltage As Integer
            Get
                Return StartVoltage
            End Get
        End Property

        Public ReadOnly Property StepCurrentVoltage As Integer
            Get
                Return CurrentVoltage
            End Get
        End Property

        Public ReadOnly Property StepVoltageIncr As Integer
            Get
                Return VoltageIncr
            End Get
        End Property

        Public ReadOnly Property GetTestLocID As Integer
            Get
                Return _testLocItemId
            End Get
        End Property
#End Region

#Region "Close, ToolBar and MenuBar Methods"
        ''' <summary>
        ''' Close goes through OnClosing, so the save prompt and the Closing shutdown run before
        ''' Dispose.
        ''' </summary>
        Private Sub Close_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Me.Close()
            Me.Dispose()
        End Sub

        ''' <summary>
        ''' Flips the menu item's Checked state.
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
#End Region


#Region "Timer related code"
        ''' <summary>
        ''' Each tick of tmrTestTime takes one step test reading through ReadCurrent.
        ''' </summary>
        Private Sub tmrTestTime_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTestTime.Tick
            ReadCurrent()
        End Sub

#End Region

#Region "Combo box voltage setting controls"
        ''' <summary>
        ''' A start change reads all three combos, trims or extends the increment list for the new
        ''' start, then reads the increment again because AdjustIncrRange may have changed the
        ''' selection. Test time is one minute per step: 500 to 5000 by 500 gives (4500 / 500 + 1) *
        ''' 60 = 600 seconds.
        ''' </summary>
        Private Sub cboValStart_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboValStart.SelectedIndexChanged
            If CboBoxInit = True Then
                StartVoltage = cboValStart.Text
                FinalVoltage = cboValFinal.Text
                VoltageIncr = cboValIncr.Text
                AdjustIncrRange()
                VoltageIncr = cboValIncr.Text
                ' All three texts must be numeric and the increment non-zero; otherwise the
                ' implicit conversions or the CInt of the division throw.
                _testTime = CInt(((FinalVoltage - StartVoltage) / VoltageIncr + 1) * 60)
                lblValTime.Text = _testTime
                cboValIncr.Enabled = True
                FillOutDataGrid()
            End If
        End Sub

        ''' <summary>
        ''' A final change goes through AdjustStartVoltage first, because a lower final voltage can
        ''' remove the selected start value; the rest matches the start handler.
        ''' </summary>
        Private Sub cboValFinal_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboValFinal.SelectedIndexChanged
            If CboBoxInit = True Then
                AdjustStartVoltage()
                StartVoltage = cboValStart.Text
                FinalVoltage = cboValFinal.Text
                VoltageIncr = cboValIncr.Text
                AdjustIncrRange()
                VoltageIncr = cboValIncr.Text
                _testTime = CInt(((FinalVoltage - StartVoltage) / VoltageIncr + 1) * 60)
                lblValTime.Text = _testTime
                cboValIncr.Enabled = True
                FillOutDataGrid()
            End If
        End Sub


        ''' <summary>
        ''' An increment change leaves the item lists as they are and only recomputes the test time
        ''' and grid; 250 to 1000 by 250 gives (750 / 250 + 1) * 60 = 240 seconds.
        ''' </summary>
        Private Sub cboValIncr_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboValIncr.SelectedIndexChanged
            If CboBoxInit = True Then
                StartVoltage = cboValStart.Text
                FinalVoltage = cboValFinal.Text
                VoltageIncr = cboValIncr.Text
                _testTime = CInt(((FinalVoltage - StartVoltage) / VoltageIncr + 1) * 60)
                lblValTime.Text = _testTime
                FillOutDataGrid()
            End If
        End Sub

#End Region

#Region "Exit StepVoltageTest Form Code"

        ''' <summary>
        ''' Runs from the Closing event, so only after SaveTest has let the close go ahead; any
        ''' exception during the shutdown is swallowed so the close still completes.
        ''' </summary>
        Private Sub StepVoltageTest_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            Try
                If _closeOnExit Then
                    tmrTestTime.Stop()
                    CloseCommPortsAndDeEnergize()
                End If

            Catch ex As Exception
                'Point to trap errors...
            End Try
        End Sub

        ''' <summary>
        ''' Order matters: the first comm port is closed, the de-energized check runs, and then the
        ''' Hi-Pot port is closed. The practice flag from the UI's active selection is passed to
        ''' each call.
        ''' </summary>
        Private Sub CloseCommPortsAndDeEnergize()
            Dim success As Integer

            _MCERun.CloseHVCommport(AssemblyLocation, UI.ActiveSelection.isPractice, True)
            success = _MCERun.DeEnergizedCheck(1, AssemblyLocation,
                                               1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, False)
            _MCERun.CloseHVCommport(AssemblyLocation, UI.ActiveSelection.isPractice, False) 'Close the Hi-Pot comm port.
        End Sub
#End Region

#Region "Grid code"
        ''' <summary>
        ''' When sync is turned on, the voltage chart takes the time chart's zoom index and slider
        ''' position; setting cboScaleCV.SelectedIndex also runs that combo's own zoom handler.
        ''' </summary>
        Private Sub chkSyncCont_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            If chkSyncCont.Checked = True Then
                cboScaleCV.SelectedIndex = cboScaleCT.SelectedIndex
                GraphSliderCV.Value = GraphSliderCT.Value
                _charting.SliderScroll(ChartVoltage.ChartArea.AxisX, ChartVoltage.ChartGroups.Item(_chartGroupPrmIndex), GraphSliderCV)
            End If
        End Sub

        ''' <summary>
        ''' DoEvents lets pending paint and input run before the scroll. The check that the values
        ''' differ keeps the two slider handlers from calling each other forever: once the other
        ''' slider is set, its handler finds both values equal and goes no further.
        ''' </summary>
        Private Sub GraphSliderCT_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSliderCT.ValueChanged
            Application.DoEvents()
            If _testStarted = True Then
                _charting.SliderScroll(ChartTime.ChartArea.AxisX, ChartTime.ChartGroups.Item(_chartGroupPrmIndex), GraphSliderCT)
                If chkSyncCont.Checked = True And GraphSliderCV.Value <> GraphSliderCT.Value Then
                    GraphSliderCV.Value = GraphSliderCT.Value
                    _charting.SliderScroll(ChartVoltage.ChartArea.AxisX, ChartVoltage.ChartGroups.Item(_chartGroupPrmIndex), GraphSliderCV)
                End If
            End If
        End Sub


        Private Sub GraphSliderCV_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GraphSliderCV.ValueChanged
            Application.DoEvents()
            If _testStarted = True Then
                _charting.SliderScroll(ChartVoltage.ChartArea.AxisX, ChartVoltage.ChartGroups.Item(_chartGroupPrmIndex), GraphSliderCV)
                If chkSyncCont.Checked = True And GraphSliderCT.Value <> GraphSliderCV.Value Then
                    GraphSliderCT.Value = GraphSliderCV.Value
                    _charting.SliderScroll(ChartTime.ChartArea.AxisX, ChartTime.ChartGroups.Item(_chartGroupPrmIndex), GraphSliderCT)
                End If
            End If
        End Sub

        ''' <summary>
        ''' SelectedIndexChanged fires only when the index really changes, so copying the index to
        ''' the other combo triggers at most one extra zoom and no loop.
        ''' </summary>
        Private Sub cboScaleCT_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScaleCT.SelectedIndexChanged
            _charting.chartzoom(ChartTime.ChartArea.AxisX, ChartTime.ChartGroups.Item(_chartGroupPrmIndex), cboScaleCT.SelectedIndex, GraphSliderCT)
            If chkSyncCont.Checked Then
                cboScaleCV.SelectedIndex = cboScaleCT.SelectedIndex
            End If
        End Sub

        Private Sub cboScaleCV_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboScaleCV.SelectedIndexChanged
            _charting.chartzoom(ChartVoltage.ChartArea.AxisX, ChartVoltage.ChartGroups.Item(_chartGroupPrmIndex), cboScaleCV.SelectedIndex, GraphSliderCV)
            If chkSyncCont.Checked Then
                cboScaleCT.SelectedIndex = cboScaleCV.SelectedIndex
            End If
        End Sub
        Private Sub StepVoltageTest_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        End Sub
#End Region

#Region "Simplified controls"
        Private _simplifiedPreChargeButton As Button
        Private _simplifiedStopTestsButton As Button
        ''' <summary>
        ''' In simplified mode the form's pre-charge and stop buttons get twin buttons on the UI's
        ''' shared panel, registered under this form's hash code and wired to the same click
        ''' handlers. Button1_Click chooses its action from PITestButton.Text, so the twin's text
        ''' has to stay equal to it through SetPitestbuttonText.
        ''' </summary>
        Private Sub AddInitialSimplifiedControls()
            If UI.RunningInSimplified Then
                _simplifiedPreChargeButton = New Button()
                _simplifiedPreChargeButton.Text = Me.PITestButton.Text
                _simplifiedPreChargeButton.Width = 160
                AddHandler _simplifiedPreChargeButton.Click, AddressOf Me.Button1_Click
                UI.AddButtonToSimplePanel(_simplifiedPreChargeButton, Me.GetHashCode())

                _simplifiedStopTestsButton = New Button()
                _simplifiedStopTestsButton.Text = Me.stopTestButton.Text
                _simplifiedStopTestsButton.Width = 120
                _simplifiedStopTestsButton.Tag = "remove"
                AddHandler _simplifiedStopTestsButton.Click, AddressOf Me.Button2_Click
                UI.AddButtonToSimplePanel(_simplifiedStopTestsButton, Me.GetHashCode())

                ' Starting state: only the pre-charge twin is shown, and the form's own pre-charge
                ' button is hidden.
                _simplifiedStopTestsButton.Visible = False
                _simplifiedPreChargeButton.Visible = True
                Me.PITestButton.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' The form button's Enabled always follows isEnabled. isVisible matters only in simplified
        ''' mode, where the form button stays hidden and the twin takes both flags.
        ''' </summary>
        Private Sub DisplayPreChargeButton(isVisible As Boolean, Optional isEnabled As Boolean = True)
            Me.PITestButton.Enabled = isEnabled

            If UI.runningInSimplified Then
                Me.PITestButton.Visible = False
                _simplifiedPreChargeButton.Enabled = isEnabled
                _simplifiedPreChargeButton.Visible = isVisible
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as DisplayPreChargeButton, applied to the stop button and its twin.
        ''' </summary>
        Private Sub DisplayStopTestButton(isVisible As Boolean, Optional isEnabled As Boolean = True, Optional isStartup As Boolean = False)
            Me.stopTestButton.Enabled = isEnabled

            If UI.runningInSimplified Then
                Me.stopTestButton.Visible = False
                _simplifiedStopTestsButton.Enabled = isEnabled
                _simplifiedStopTestsButton.Visible = isVisible
            End If
        End Sub

        ''' <summary>
        ''' In simplified mode ButtonTest has no twin of its own, so the pre-charge twin is shown
        ''' and enabled in its place.
        ''' </summary>
        Private Sub DisplayTestButton(isVisible As Boolean, Optional isEnabled As Boolean = True)
            Me.ButtonTest.Enabled = isEnabled

            If UI.runningInSimplified Then
                Me.ButtonTest.Visible = False
                Me._simplifiedPreChargeButton.Visible = isVisible
                Me._simplifiedPreChargeButton.Enabled = isEnabled
            End If
        End Sub

        ''' <summary>
        ''' Keeps the twin's text equal to PITestButton's, which Button1_Click compares to decide
        ''' between starting and stopping.
        ''' </summary>
        Private Sub SetPitestbuttonText(text As String)

            Me.PITestButton.Text = text
            If UI.RunningInSimplified Then
                _simplifiedPreChargeButton.Text = text
            End If

        End Sub

        Private Sub SetTestbuttonText(text As String)
            Me.ButtonTest.Text = text
            If UI.RunningInSimplified Then
                'Nothing here..
            End If
        End Sub

#End Region

#Region "Setting up Voltage values"

        ''' <summary>
        ''' The items depend on whether the MCE module reports 5 kV support. With it, the starts run
        ''' from 250 to 2500 and the finals up to 5000; without it, the only start is 250 and the
        ''' finals are 500 and 1000. FinalVoltage is set to the top of the chosen range, and
        ''' AdjustStartVoltage builds the start combo from StartVoltArray.
        ''' </summary>
        Private Sub SetupVoltageStartVoltArray()
            cboValFinal.Items.Clear()
            If MceInterface.GetInstance().ModuleEnabledFor5kv Then
                StartVoltArray = {"250", "500", "1000", "2500"}

                cboValFinal.Items.AddRange(New Object() {"500", "1000", "1250", "1500", "2000", "2500", "3000", "5000"})
                FinalVoltage = 5000
            Else
                StartVoltArray = {"250"}
                cboValFinal.Items.AddRange(New Object() {"500", "1000"})
                FinalVoltage = 1000
            End If
        End Sub
        ''' <summary>
        ''' Returns three values in slots 0, 1 and 2. With maxVoltage 0 the nameplate range picks
        ''' them: below 1000 gives 500, 1000, 125; 1000 to 2500 gives 500, 5000, 500; above 2500 up
        ''' to 5000 gives 1000, 5000, 500; above 5000 gives 2500, 5000, 500. Any non-zero maxVoltage
        ''' gives 500, 1000, 125. Example: nameplate 4160 with maxVoltage 0 returns 1000, 5000, 500.
        ''' </summary>
        Public Function CalculateDefaultVoltageSettings(nameplateVoltage As Integer, maxVoltage As Integer) As Object()
            ' The slots start at zero, but the four ranges below together cover every nameplate
            ' value, so with maxVoltage 0 all three slots are always replaced.
            Dim returnVoltages As Object() = {0, 0, 0}


            If maxVoltage = 0 Then
                If nameplateVoltage < 1000 Then
                    returnVoltages(0) = 500
                    returnVoltages(1) = 1000
                    returnVoltages(2) = 125


                ElseIf nameplateVoltage >= 1000 And nameplateVoltage <= 2500 Then
                    returnVoltages(0) = 500
                    returnVoltages(1) = 5000
                    returnVoltages(2) = 500

                ElseIf nameplateVoltage > 2500 And nameplateVoltage <= 5000 Then
                    returnVoltages(0) = 1000
                    returnVoltages(1) = 5000
                    returnVoltages(2) = 500

                ElseIf nameplateVoltage > 5000 Then
                    returnVoltages(0) = 2500
                    returnVoltages(1) = 5000
                    returnVoltages(2) = 500

                End If

            Else ' has tested previously

                returnVoltages(0) = 500
                returnVoltages(1) = 1000
                returnVoltages(2) = 125

            End If
            Return returnVoltages

        End Function

        ''' <summary>
        ''' CboBoxInit is cleared while the items change so that the start handler does not run on a
        ''' half-built list. Example with starts 250, 500, 1000, 2500 and a new final of 1000:
        ''' trailing starts of 1000 or more are removed, 250 and 500 are added if absent, and a
        ''' previous start of 1000, no longer listed, is replaced by 500, the last item.
        ''' </summary>
        Private Sub AdjustStartVoltage()
            'This should only be called when the final voltage has been adjusted
            '  as of 12TH 252016 this routine adjusts the total ITEMS of the start volt box properly
            Dim i As Integer, s, start As String

            i = 0
            CboBoxInit = False
            s = cboValFinal.Text
            start = cboValStart.Text

            'Modify the Start Combo box to insert or remove items depending
            'on the current Final value selected.
            Do While cboValStart.Items.Count > 0 AndAlso CInt(cboValStart.Items(cboValStart.Items.Count - 1)) >= CInt(s) : cboValStart.Items.RemoveAt(cboValStart.Items.Count - 1) : Loop

            'Rebuild the start values
            Do While i < StartVoltArray.Length
                ' Stops at the first candidate that is not below the final voltage, so only lower
                ' starts are added back.
                If CInt(StartVoltArray(i)) >= CInt(s) Then Exit Do
                If Not cboValStart.Items.Contains(StartVoltArray(i)) Then cboValStart.Items.Add(StartVoltArray(i))
                i += 1
            Loop

            ' The comparison is on text: the previous start is kept only if the same string is
            ' still listed, otherwise the highest remaining start is selected and copied to
            ' StartVoltage.
            If Not cboValStart.Items.Contains(start) Then
                cboValStart.Text = cboValStart.Items(cboValStart.Items.Count - 1)
                StartVoltage = cboValStart.Text
            End If
            CboBoxInit = True

        End Sub

        ''' <summary>
        ''' incr is the number of increment items to keep: 3 for start 250, 5 for start 1000 with
        ''' final 5000, and 4 otherwise. Growing from 3 items adds 500, and adds 1000 as well when 5
        ''' are wanted. Shrinking removes items from the end, and if the earlier selection's index
        ''' falls outside the list, the last remaining item is selected. Example: start 1000 and
        ''' final 5000 on a 4-item list adds 1000 as a fifth choice.
        ''' </summary>
        Private Sub AdjustIncrRange()
            Dim value As Integer, incr, ixNewIncr As Integer
            Dim countItems As Integer

            countItems = cboValIncr.Items.Count
            value = cboValIncr.Text
            ixNewIncr = cboValIncr.Items.IndexOf(value)

            Select Case StartVoltage
                Case Is = 250
                    incr = 3
                Case Is = 1000
                    If FinalVoltage = 5000 Then
                        incr = 5
                    Else
                        incr = 4
                    End If
                Case Else
                    incr = 4
            End Select

            If incr > countItems Then
                'Increase the maximum value range...
                If countItems = 3 Then cboValIncr.Items.Add(500)
                If incr = 5 Then cboValIncr.Items.Add(1000)
            ElseIf incr < countItems Then
                'Decrease the maximum value range...
                Do While incr < countItems : cboValIncr.Items.RemoveAt(countItems - 1) : countItems = cboValIncr.Items.Count : Loop
                If Not ixNewIncr < incr Then cboValIncr.Text = cboValIncr.Items(incr - 1)
            End If

        End Sub
#End Region


        ''' <summary>
        ''' Recovery when the supply voltage could not be set. It de-energizes, clears _closeOnExit
        ''' so closing does not repeat the shutdown, shows the editable combos in place of the
        ''' read-only labels, and clears _logTestCompleted so a later EndTest passes False to
        ''' FinishTest unless a run completes.
        ''' </summary>
        Private Sub TestStartError()
            MsgBox(MultiLang.Translate("Please Check MCE Connection"), MsgBoxStyle.Exclamation, MultiLang.Translate("Unable To Set Supply Voltage"))


            CloseCommPortsAndDeEnergize()
            _closeOnExit = False
            Me.Cursor = Cursors.Default
            SetTestbuttonText(MultiLang.Translate("Test"))
            'Show start and final voltage combo boxes
            cboValStart.Visible = True
            cboValFinal.Visible = True
            cboValIncr.Visible = True
            cboValStart.Enabled = True
            cboValFinal.Enabled = True
            cboValIncr.Enabled = True

            lblValStart.Visible = False
            lblValFinal.Visible = False
            lblValIncr.Visible = False
            DataGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            _logTestCompleted = False 'False since TESTS is not completed
        End Sub

        ''' <summary>
        ''' Step data is offered for saving only when more than one reading exists and it has not
        ''' been saved; with 0 or 1 readings SaveTest treats the step data as nothing to save.
        ''' </summary>
        Private Function AllowedToSave() As Boolean

            If _testsCompleted > 1 And Not _isSaved Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Returns False to cancel the close. If both the step and PI data are already saved, it
        ''' returns True at once. Otherwise the step data is offered first, with the PI data saved
        ''' alongside when PIAllowSave is set; if no step data can be saved, the PI data alone is
        ''' offered. An exception is shown and blocks the close.
        ''' </summary>
        Private Function SaveTest() As Boolean
            Dim resp As DialogResult
            Dim openForm As Form
            Dim SaveComplete As Boolean


            If _isSaved And PIDAIsSaved Then
                SaveTest = True
                Exit Function
            End If

            Try
                If AllowedToSave() Then

                    ' Answering No skips both saves and reaches the final True, so the form closes
                    ' without saving.
                    resp = MessageBox.Show(MultiLang.Translate("Do you want to save the test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If resp = DialogResult.Cancel Then
                        SaveTest = False
                        Exit Function

                    ElseIf resp = DialogResult.Yes Then

                        Dim CreateSaveTestMsg As Boolean = False
                        Dim SaveMceData As New ClsSaveMCEData(references)
                        Me.Cursor = Cursors.WaitCursor
                        SaveMceData.setParentForm = Me
                        ' The step and PI results are saved one after the other; a PI failure
                        ' shows its own error text but does not stop the summary below.
                        SaveComplete = SaveMceData.SaveStepVoltageTest(_testResults, _testsCompleted)

                        If PIAllowSave Then
                            Dim errMsg As String = ""
                            PIDAIsSaved = SaveMceData.SavePIDATest(PITestResults, PITestsCompleted, errMsg)
                            If PIDAIsSaved = False Then
                                MessageBox.Show(errMsg, MultiLang.Translate("PI Save Data Failed"))
                            End If
                        End If
                        Me.Cursor = Cursors.Default

                        ' Reached when at least one save succeeded. The message says which half
                        ' failed, and a test message is created only when the step voltage save
                        ' succeeded. _isSaved is set in every case so the prompt does not come
                        ' back.
                        If _isSaved Or SaveComplete Or (PIAllowSave And PIDAIsSaved) Then
                            Dim msgString As String
                            If PIAllowSave Then
                                If PIDAIsSaved Then
                                    If SaveComplete Then
                                        msgString = MultiLang.Translate("Test Save Completed")
                                        CreateSaveTestMsg = True
                                    Else
                                        msgString = MultiLang.Translate("Step Voltage Save Failed")
                                    End If
                                Else
                                    If SaveComplete Then
                                        msgString = MultiLang.Translate("Step Voltage Save Successful") + Environment.NewLine + MultiLang.Translate("PI Test Save Failed")
                                        CreateSaveTestMsg = True
                                    Else
                                        msgString = MultiLang.Translate("Test Save Failed")
                                    End If
                                End If
                            Else
                                If SaveComplete Then
                                    msgString = MultiLang.Translate("Step Voltage Save Completed")
                                    CreateSaveTestMsg = True
                                Else
                                    msgString = MultiLang.Translate("Step Voltage Save Failed")
                                End If
                            End If
                            MessageBox.Show(msgString, MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                            If CreateSaveTestMsg Then
                                SaveMceData.createTestMessage(_assetSiteId, _assetUUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                            End If

                            _isSaved = True
                        Else
                            ' Both saves failed: EnableX is called on this form and the close is
                            ' cancelled.
                            MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"),
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                            openForm = Me
                            EnableX(openForm)
                            SaveTest = False
                            Exit Function
                        End If
                    End If

                ElseIf PIAllowSave Then
                    If PIDAIsSaved Then
                        SaveTest = True 'Nothing more to do...
                        Exit Function
                    Else
                        resp = MessageBox.Show(MultiLang.Translate("Do you want to save the PI test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        If resp = DialogResult.Cancel Then
                            SaveTest = False
                            Exit Function
                        ElseIf resp = DialogResult.Yes Then
                            Dim SaveMceData As New ClsSaveMCEData(references)
                            Dim CreateSaveTestMsg As Boolean = False

                            Me.Cursor = Cursors.WaitCursor
                            SaveMceData.setParentForm = Me
                            Dim errMsg As String = ""
                            PIDAIsSaved = SaveMceData.SavePIDATest(PITestResults, PITestsCompleted, errMsg)
                            Me.Cursor = Cursors.Default
                            Dim msg As String
                            If PIDAIsSaved Then
                                msg = MultiLang.Translate("PI Test Save Completed")
                                CreateSaveTestMsg = True
                            Else
                                msg = MultiLang.Translate("PI Test Save Failed")
                            End If
                            MessageBox.Show(msg, MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.None)
                            If CreateSaveTestMsg Then
                                SaveMceData.createTestMessage(_assetSiteId, _assetUUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                            End If
                        End If
                        openForm = Me
                        EnableX(openForm)
                    End If
                End If

            Catch ex As Exception
                Call DisplayError(ex, "")

                SaveTest = False
                Exit Function
            End Try

            ' Reached on every path that did not exit early, including a No answer.
            SaveTest = True

        End Function


        ''' <summary>
        ''' Reports how the step test ended and shuts the hardware down. The cause is chosen in this
        ''' order: MCE response error, low limit, current spike, user stop, all steps done, then
        ''' early stop. Times use 5 seconds per completed row, so 7 rows reads as 35 seconds, while
        ''' response errors and spikes use 2.5 per _betweenTest count.
        ''' </summary>
        Private Sub EndTest()
            Dim testTitle As String = ""
            Dim testMsg As String = ""

            DataGrid.ActiveSheet.ActiveRowIndex = _testsCompleted
            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White

            'comm port and DeEnergized motor stuff
            DisplayStopTestButton(True, False, False)

            _limitChecker.ClearBuffer()

            If MCEResponseError Then
                lblTestProgress.Text = MultiLang.TranslateFormat("MCE Response Error at {0}.", (_betweenTest * 2.5))
                testTitle = MultiLang.Translate("Test Error")
                testMsg = MultiLang.TranslateFormat("Test stopped due to MCE Response Error at {0}", (_betweenTest * 2.5))

            ElseIf LowLimitTriggered Then
            ElseIf CurrentSpike Then
                lblTestProgress.Text = MultiLang.TranslateFormat("Current Spike at {0} seconds.", (_betweenTest * 2.5))
                testTitle = MultiLang.Translate("Test Error")
                testMsg = MultiLang.TranslateFormat("Test stopped due to current spike.  Current level was {0}.", CurrentErrorValue)
            ElseIf _userStopTest Then
                lblTestProgress.Text = MultiLang.TranslateFormat("User Stop at {0}", _testsCompleted * 5)
                testTitle = MultiLang.Translate("User Stopped")
                testMsg = MultiLang.TranslateFormat("User stopped test at {0} seconds.", _testsCompleted * 5)
            ElseIf _testsCompleted >= _maxTests Then
                lblTestProgress.Text = MultiLang.Translate("Test Completed")
                testTitle = MultiLang.Translate("Test Completed")
                testMsg = MultiLang.Translate("Test Completed")
                ' Only this branch sets the completion flag; the other branches leave its earlier
                ' value for FinishTest.
                _logTestCompleted = True
            Else
                testTitle = MultiLang.Translate("Test Stopped")
                testMsg = MultiLang.TranslateFormat("Test stopped early at {0} seconds.", _testsCompleted * 5)
            End If

            ' The zoom choices are filled only now, after the run; selecting index 0 in each combo
            ' runs its zoom handler at full scale.
            FillGraphZooms()
            CloseCommPortsAndDeEnergize()
            ' Cleared after the shutdown so the Closing handler does not repeat it.
            _closeOnExit = False

            If LowLimitTriggered Then
                StepVoltageLowLimitErrorMessage.DisplayStepVoltageTest(_testsCompleted * 5)
            Else
                MessageBox.Show(testMsg, testTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            'SM-5464
            DataGrid.ShowCell(0, 0, _testsCompleted + 1, 0, FarPoint.Win.Spread.VerticalPosition.Center, FarPoint.Win.Spread.HorizontalPosition.Nearest)

            ' A new data set is created at each test end and given to _charting.CreateChartDataSet
            ' before AddChartInfo runs.
            _chartDS = New DataSet("RIC")
            _charting.CreateChartDataSet(_chartDS)
            AddChartInfo()

            ' The UI is told first; then the run is finished with the current UTC time, converted
            ' for this test type, and the completion flag.
            UI.TestEnded()
            _MCERun.FinishTest(General.convertTestDateTime(Now.ToUniversalTime(), _testTypeId), _logTestCompleted)
        End Sub 'EndTest

        ''' <summary>
        ''' Each scale combo gets five zoom levels, Full through x 16, and chartzoom receives the
        ''' selected index. Automatic major and minor ticks are turned on for every axis of both
        ''' charts, and the sync box becomes usable only from this point.
        ''' </summary>
        Private Sub FillGraphZooms()
            With cboScaleCV
                .Items.Add(MultiLang.Translate("Full"))
                .Items.Add(MultiLang.Translate("x 2"))
                .Items.Add(MultiLang.Translate("x 4"))
                .Items.Add(MultiLang.Translate("x 8"))
                .Items.Add(MultiLang.Translate("x 16"))
                .SelectedIndex = 0
            End With

            With cboScaleCT
                .Items.Add(MultiLang.Translate("Full"))
                .Items.Add(MultiLang.Translate("x 2"))
                .Items.Add(MultiLang.Translate("x 4"))
                .Items.Add(MultiLang.Translate("x 8"))
                .Items.Add(MultiLang.Translate("x 16"))
                .SelectedIndex = 0
            End With

            'This allows the scroll bar for the zooming on the x axis to be able to be used on the initial zoom for the x axis
            With ChartVoltage.ChartArea
                .AxisX.AutoMajor = True
                .AxisX.AutoMinor = True
                .AxisY.AutoMajor = True
                .AxisY.AutoMinor = True
                .AxisY2.AutoMajor = True
                .AxisY2.AutoMinor = True
            End With

            'This allows the scroll bar for the zooming on the x axis to be able to be used on the initial zoom for the x axis
            With ChartTime.ChartArea
                .AxisX.AutoMajor = True
                .AxisX.AutoMinor = True
                .AxisY.AutoMajor = True
                .AxisY.AutoMinor = True
                .AxisY2.AutoMajor = True
                .AxisY2.AutoMinor = True
            End With
            chkSyncCont.Enabled = True
        End Sub

        ''' <summary>
        ''' Copies the line style, symbol, label and legend entry of each chart's first series into
        ''' the legend chart's two series: legend item 0 from the time chart and item 1 from the
        ''' voltage chart. The legend chart is then hidden, and both legend series are kept in
        ''' fields.
        ''' </summary>
        Private Sub InitiateChartLegend()
            Dim seriesTime As C1.Win.C1Chart.ChartDataSeries
            Dim seriesVoltage As C1.Win.C1Chart.ChartDataSeries
            Dim linelegendVoltage, linelegendTime As C1.Win.C1Chart.ChartDataSeries

            _charting.InitializeChartLegends(chartLegend, _chartGroupPrmIndex, 2, 0)
            seriesTime = ChartTime.ChartGroups.Item(_chartGroupPrmIndex).ChartData.SeriesList(0)
            seriesVoltage = ChartVoltage.ChartGroups.Item(_chartGroupPrmIndex).ChartData.SeriesList(0)
            linelegendVoltage = chartLegend.ChartGroups.Item(_chartGroupPrmIndex).ChartData.SeriesList.Item(0)
            linelegendTime = chartLegend.ChartGroups.Item(_chartGroupPrmIndex).ChartData.SeriesList.Item(1)

            linelegendVoltage.LineStyle = seriesTime.LineStyle
            linelegendVoltage.SymbolStyle = seriesTime.SymbolStyle
            linelegendVoltage.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            linelegendVoltage.Label = seriesTime.Label
            linelegendVoltage.LegendEntry = seriesTime.LegendEntry

            linelegendTime.LineStyle = seriesVoltage.LineStyle
            linelegendTime.SymbolStyle = seriesVoltage.SymbolStyle
            linelegendTime.Display = C1.Win.C1Chart.SeriesDisplayEnum.Show
            linelegendTime.Label = seriesVoltage.Label
            linelegendTime.LegendEntry = seriesVoltage.LegendEntry

            _cLinelegendVoltage = linelegendVoltage
            _cLinelegendTime = linelegendTime
            chartLegend.Visible = False
        End Sub


#Region "Filling out the Data grid"
        ''' <summary>
        ''' Rebuilds the grid with 12 rows per voltage step, plus row 0, which is not written here.
        ''' Column 0 gets elapsed seconds in steps of 5 and column 1 the step voltage. Example: 500
        ''' to 1000 by 250 gives (500 / 250 + 1) * 12 = 36 rows: rows 1 to 12 at 500, 13 to 24 at
        ''' 750 and 25 to 36 at 1000, timed 5 to 180.
        ''' </summary>
        Private Sub FillOutDataGrid()
            Dim _currentStartVoltage As Integer
            Dim _currentEndVoltage As Integer
            Dim _currentVoltageIncrement As Integer
            Try
                _currentStartVoltage = cboValStart.Text
                _currentEndVoltage = cboValFinal.Text
                _currentVoltageIncrement = cboValIncr.Text
                Dim _currentVoltage As Integer = _currentStartVoltage 'The current voltage to test
                Dim numRows, totalRows, i As Integer

                numRows = DataGrid.ActiveSheet.RowCount
                ' Uses the same step count as the test time; the sheet is then trimmed or extended
                ' one row at a time until it has totalRows + 1 rows.
                totalRows = CInt(((_currentEndVoltage - _currentStartVoltage) / _currentVoltageIncrement + 1) * 12)
                If numRows > (totalRows + 1) Then 'Leave room for after the last tests has been completed
                    Do While DataGrid.ActiveSheet.RowCount > (totalRows + 1)
                        numRows = DataGrid.ActiveSheet.RowCount
                        DataGrid.ActiveSheet.RemoveRows(numRows - 1, 1)
                    Loop


                ElseIf numRows < (totalRows + 1) Then
                    Do While DataGrid.ActiveSheet.RowCount < (totalRows + 1)
                        numRows = DataGrid.ActiveSheet.RowCount
                        DataGrid.ActiveSheet.AddRows(numRows, 1)
                    Loop

                End If

                For i = 0 To (totalRows - 1) Step 1
                    DataGrid.ActiveSheet.Cells(i + 1, 0).Text = (5 + (i * 5))
                    DataGrid.ActiveSheet.Cells(i + 1, 1).Text = _currentVoltage

                    ' The voltage goes up by one increment after every twelfth row.
                    If (i + 1) Mod 12 = 0 Then
                        _currentVoltage = _currentVoltage + _currentVoltageIncrement
                    End If
                Next
                DataGrid.ShowCell(0, 0, 0, 0, FarPoint.Win.Spread.VerticalPosition.Nearest, FarPoint.Win.Spread.HorizontalPosition.Nearest) 'Scroll to the top of the sheet when we load in each voltage step.

            Catch ex As Exception
                Call DisplayError(ex, "")
            End Try
        End Sub
#End Region


        ''' <summary>
        ''' Each tmrPITest tick takes one PI reading through ReadResistance.
        ''' </summary>
        Private Sub tmrPITest_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrPITest.Tick
            ReadResistance()
        End Sub

        ''' <summary>
        ''' Stores a smoothed copy of the newest PI reading in row 1 of PITestResults. Once a raw
        ''' reading reaches 20000, averaging stays on; a later reading of 100 or less resets the
        ''' count and turns it off, though that call still stores its own value. While it is on, the
        ''' newest PIAvgCount readings, at most 15, are averaged newest first, weighted 1 for the
        ''' first five, then 0.9 down to 0.1, then 0.05. Example with PIAvgCount at 3 and readings
        ''' 21000, 24000, 30000: (30000 + 24000 + 21000) / 3 = 25000.
        ''' </summary>
        Private Sub PiDaAveraging()
            On Error GoTo ErrorTrap
            Dim k, m, n, countRow As Integer
            Dim Sum As Double
            Dim reducSum, reducFactor As Double
            Dim reducMax, AveStart As Double
            Dim tempValue, MinChart As Double
            Dim startValue As String

            reducMax = 15
            AveStart = 20000
            MinChart = 100
            Sum = 0
            reducFactor = PITestResults(0, PITestsCompleted)
            startValue = PITestResults(0, PITestsCompleted)
            If startValue >= AveStart Then
                PIAvgStarted = True
            End If
            If PIAvgStarted Then
                If reducFactor <= 100 Then
                    PIAvgCount = 0
                    PIAvgStarted = False
                End If
                If PIAvgCount < reducMax Then
                    PIAvgCount = PIAvgCount + 1
                End If
                reducSum = 0
                ' For the first sample, index 0, the raw value is stored unchanged.
                If PITestsCompleted <> 0 Then
                    countRow = PITestsCompleted - (PIAvgCount - 1)
                    k = PITestsCompleted
                    m = 0
                    For n = 1 To PIAvgCount Step 1
                        Select Case m
                            Case 5
                                reducFactor = 0.9 * PITestResults(0, k)
                                reducSum = reducSum + 0.9
                            Case 6
                                reducFactor = 0.8 * PITestResults(0, k)
                                reducSum = reducSum + 0.8
                            Case 7
                                reducFactor = 0.7 * PITestResults(0, k)
                                reducSum = reducSum + 0.7
                            Case 8
                                reducFactor = 0.6 * PITestResults(0, k)
                                reducSum = reducSum + 0.6
                            Case 9
                                reducFactor = 0.5 * PITestResults(0, k)
                                reducSum = reducSum + 0.5
                            Case 10
                                reducFactor = 0.4 * PITestResults(0, k)
                                reducSum = reducSum + 0.4
                            Case 11
                                reducFactor = 0.3 * PITestResults(0, k)
                                reducSum = reducSum + 0.3
                            Case 12
                                reducFactor = 0.2 * PITestResults(0, k)
                                reducSum = reducSum + 0.2
                            Case 13
                                reducFactor = 0.1 * PITestResults(0, k)
                                reducSum = reducSum + 0.1
                            Case 14
                                reducFactor = 0.05 * PITestResults(0, k)
                                reducSum = reducSum + 0.05
                            Case Else
                                reducFactor = 1.0F * PITestResults(0, k)
                                reducSum = reducSum + 1
                        End Select
                        Sum = Sum + reducFactor
                        k = k - 1
                        m = m + 1
                    Next
                    ' Dividing by the total weight makes this a weighted mean; with six readings
                    ' the oldest counts 0.9, so the divisor is 5.9.
                    Sum = (Sum / reducSum)
                    reducFactor = Sum
                    startValue = reducFactor
                End If

            End If
            ' When averaging is off, this is the raw reading itself.
            PITestResults(1, PITestsCompleted) = startValue

            Exit Sub
' Any runtime error lands here: the error number is kept in n, and row 1 for this sample is left
' unwritten.
ErrorTrap:
            n = Err.Number
            Exit Sub
            Resume
        End Sub

        ''' <summary>
        ''' For a completed test the ratio divides averaged sample 11 by averaged sample 5;
        ''' otherwise the DataStatus code itself is passed on as the value. Either way the text goes
        ''' to AddDAAlertAlarm, and a zero Single denominator gives Infinity or NaN rather than an
        ''' exception.
        ''' </summary>
        Private Sub CalcDARatio()
            Dim tempno As String
            Try
                If DADataStatus = DataStatus.CompletedTest Then
                    tempno = PITestResults(1, 11) / PITestResults(1, 5)
                Else
                    tempno = DADataStatus
                End If
                Debug.WriteLine("DARatio: " & tempno)
                AddDAAlertAlarm(tempno)

            Catch ex As Exception
                Call DisplayError(ex, "")
            End Try
        End Sub

        ''' <summary>
        ''' Same scheme as CalcDARatio, dividing averaged sample 119 by sample 11 and passing the
        ''' result to AddPIAlertAlarm; EndPITest calls it.
        ''' </summary>
        Private Sub CalcPIIndex()
            Dim tempno As String
            Try
                If PIDataStatus = DataStatus.CompletedTest Then
                    tempno = PITestResults(1, 119) / PITestResults(1, 11)
                Else
                    tempno = PIDataStatus
                End If
                Debug.WriteLine("PIIndex: " & tempno)
                AddPIAlertAlarm(tempno)

            Catch ex As Exception
                Call DisplayError(ex, "")
            End Try
        End Sub

#Region "Look up status string"
        ''' <summary>
        ''' Late-bound call on _alertAlarmRef. Any failure, including an unset reference, is shown,
        ''' and the translated word Error is returned.
        ''' </summary>
        Private Function LookupExceptionString(ByVal dataStatus As Integer) As String
            Dim errMsg As String

            Try
                errMsg = ""
                Return _alertAlarmRef.lookupException(dataStatus, errMsg)

            Catch ex As Exception
                Call DisplayError(ex, "")
                Return MultiLang.Translate("Error")
            End Try

        End Function

#End Region


        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PITestButton.Click
            ' Matches both the translated and the literal label, so the check holds with or
            ' without a translation.
            If PITestButton.Text = MultiLang.Translate("Pre-Charge") Or PITestButton.Text = "Pre-Charge" Then
                Dim pitestBool As Boolean

                ' Marked as saved up front so that a close during the PI run does not offer PI
                ' data; EndPITest sets the real value.
                PIDAIsSaved = True
                DisplayPreChargeButton(False, isEnabled:=False)

                pitestBool = PITest()
                If pitestBool = True Then
                    DisplayPreChargeButton(True, isEnabled:=True)
                    DisplayStopTestButton(True, isEnabled:=True)
                    SetPitestbuttonText(MultiLang.Translate("Start Step Voltage Test"))

                    ' Busy wait that keeps the form responsive. The clicks and ticks processed by
                    ' DoEvents are what end it: tmrPITest being disabled, PITestStopped, or
                    ' stopAllTests from the stop button. A click on this button meanwhile
                    ' re-enters this handler and takes the else branch, because its text no longer
                    ' reads Pre-Charge.
                    While tmrPITest.Enabled = True And PITestStopped = False And stopAllTests = False
                        Application.DoEvents()
                    End While

                    ' The step test follows the PI run directly unless the stop button was used.
                    If stopAllTests = False Then
                        DisplayPreChargeButton(False, isEnabled:=False)

                        Chart.Visible = False
                        runStepTest()
                    End If
                Else

                    DisplayPreChargeButton(True, isEnabled:=True)
                End If

            Else
                ' Flags the PI run to stop and disables the button; the first click's wait loop
                ' keeps running until one of its conditions is met.
                UserStopPITest = True
                DisplayPreChargeButton(False, isEnabled:=False)
            End If

        End Sub

        ''' <summary>
        ''' Hides this form's control box and the UI's together; EnableFormCloseButton restores
        ''' both.
        ''' </summary>
        Private Sub DisableFormCloseButton()
            Me.ControlBox = False
            UI.controlbox = False
        End Sub

        Private Sub EnableFormCloseButton()
            Me.ControlBox = True
            UI.controlbox = True
        End Sub

        ''' <summary>
        ''' savePITest decides whether SaveTest will offer the PI data: PIAllowSave takes its value
        ''' and PIDAIsSaved its negation, so a run that should not be saved counts as already saved.
        ''' The PI index goes to the alarm check before any message, and with endAllTests the
        ''' hardware is de-energized and both buttons disabled. A user stop is reported before a
        ''' low-limit error; 24 samples reads as 120 seconds.
        ''' </summary>
        Private Sub EndPITest(savePITest As Boolean, Optional endAllTests As Boolean = False)

            Me.Chart.Visible = False
            PIAllowSave = savePITest
            PIDAIsSaved = (Not savePITest) 'used to track whether PITest was saved separately.
            _limitChecker.ClearBuffer()

            CalcPIIndex()
            If endAllTests Then
                CloseCommPortsAndDeEnergize()
                DisplayStopTestButton(False, isEnabled:=False)
                DisplayPreChargeButton(False, isEnabled:=False)
            End If

            If _userStopTest = True Then
                Dim endString As String = MultiLang.TranslateFormat("User stopped test at {0} seconds", PITestsCompleted * 5)
                lblTestProgress.Text = endString
                MessageBox.Show(endString, MultiLang.Translate("User Stopped"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ElseIf LowLimitError Then
                lblTestProgress.Text = MultiLang.TranslateFormat("Low Limit Error at {0} seconds", PITestsCompleted * 5)
                StepVoltageLowLimitErrorMessage.DisplayStepVoltageTest((PITestsCompleted * 5))
            Else

            End If

        End Sub


        ''' <summary>
        ''' Stop button. It sets the all-tests flag, which ends the Pre-Charge wait loop and skips
        ''' the step test, and the user-stop flag, which is checked when a run reports how it ended.
        ''' Both buttons stay visible but disabled, and no timer is stopped here.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stopTestButton.Click
            stopAllTests = True
            _userStopTest = True
            DisplayPreChargeButton(True, isEnabled:=False)
            DisplayStopTestButton(True, isEnabled:=False)

            Me.ProgressBar1.Value = 0

        End Sub

#Region "IPDMATestSetup Implementation"
        ''' <summary>
        ''' Public read-only view of the PI/DA run. SaveTest hands this form to ClsSaveMCEData
        ''' through setParentForm; PIDATestTypeID and PIDABelmemexTechClassID return fixed values.
        ''' </summary>
        Public ReadOnly Property PIDAAssetSiteId As String
            Get
                Return _assetSiteId
            End Get
        End Property

        Public ReadOnly Property PIDAAssetUUID As String
            Get
                Return _assetUUID
            End Get
        End Property

        Public ReadOnly Property PIDAGMTDateTime As String
            Get
                Return PIGMTDateTime
            End Get
        End Property

        Public ReadOnly Property PIDADisplayDateTime As String
            Get
                Return PIDisplayDateTime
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
                Return 2
            End Get
        End Property

        Public ReadOnly Property PIDAUnitID As String
            Get
                ' UnitID is an Integer, returned as text through implicit conversion.
                Return UnitID
            End Get
        End Property

        Public ReadOnly Property PIDAIsBaseline As Boolean
            Get
                Return PIIsBaseline
            End Get
        End Property

        Public ReadOnly Property PIDAAgentName As String
            Get
                Return _agentName
            End Get
        End Property

#End Region


#Region "IMceMoTestSetup"

        ''' <summary>
        ''' The status enums are exposed as their Integer values.
        ''' </summary>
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
                Return DefVolt1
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
                Return FinalPolarIndex
            End Get
        End Property

        Public ReadOnly Property PIDAFinalDARatio As String
            Get
                Return FinalDARatio
            End Get
        End Property

        Public ReadOnly Property PIDABaselineExists As Boolean
            Get
                Return PIBaseLineExists
            End Get
        End Property

        Public ReadOnly Property PIDABaslineGMTDateTime As String
            Get
                Return PIBaselineDateTime
            End Get
        End Property

#End Region

        ''' <summary>
        ''' The IFormStackable close goes through Close, and therefore through the save prompt in
        ''' OnClosing.
        ''' </summary>
        Public Sub CloseFormStackable() Implements IFormStackable.CloseFormStackable
            Me.Close()
        End Sub

        ''' <summary>
        ''' Overloads hides Form.Show for callers that hold this type and passes straight through to
        ''' the base Show.
        ''' </summary>
        Public Overloads Sub Show() Implements IFormStackable.Show
            MyBase.Show()
        End Sub

    End Class
End Namespace
