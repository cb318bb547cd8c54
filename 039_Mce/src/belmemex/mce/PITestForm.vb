' A form that runs a timed PI/DA test. Each tick of tmrTestTime calls ReadResistance, and readings
' are indexed by TestsCompleted at 5 seconds per reading. PiDaAveraging turns the raw reading in
' row 0 of TestResults into a weighted moving average in row 1 at the same index. When a test
' ends, EndTest picks a message from the flags UserStopTest, LowLimitError, ToleranceFail and
' MCENotRespond and from the reading count. CalcDARatio then divides the 12th reading by the 6th,
' and CalcPIIndex divides the 120th by the 12th; each falls back to its DataStatus code when the
' status is not CompletedTest. PerformRTGTestLoopStuff and DoSomeStuff drive a repeating loop
' mode: one re-arms the instrument through an ordered chain of mcerun calls, and the other saves
' without a prompt and clears state for the next pass. Every close goes through SaveTest, and a
' False result from it cancels the close.
Imports System.Data.SqlClient
Imports System.IO.Ports
Imports System.Math
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports System.Threading
Imports ZenroLin
Imports ZenroLin.Simplified
Imports C1.Win.C1Chart
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class PITestForm : Inherits Form : Implements IFormStackable
    ''' <summary>
    ''' Shared references that UI, pdo and AssemblyLocation read on every access, so refs must be
    ''' assigned before any of those properties is used.
    ''' </summary>
    Private refs As ReferenceObjects
    ''' <summary>
    ''' Set once by the constructor from the testSetup argument.
    ''' </summary>
    Private Property CurrentTestSetup As ZenroLin.Mce.Test.PITestSetup
    Private ReadOnly Property UI As Object
        Get
            Return refs.UI
        End Get
    End Property
    Private ReadOnly Property pdo As Object
        Get
            Return refs.Pdo
        End Get
    End Property
    Private ReadOnly Property AssemblyLocation As String
        Get
            Return refs.Location
        End Get
    End Property
    ''' <summary>
    ''' Late-bound, as is charting, so calls on it are resolved only at run time.
    ''' </summary>
    Private AssetManager As Object
    Private charting As Object
    Private AssetSiteId As String
    Private AssetUUID As String
    Private m_SeverityName As String
    Private m_SeverityColor As Integer
    Private _HealthLevelID As Integer
    Private BelmemexAssetSectionName As String
    ''' <summary>
    ''' Index of the chart group that SetChartYAxisMax and charting.ClearGraphForNextTestLoop work
    ''' on. At 0 it is the same group that PIGraphData reaches as Group0.
    ''' </summary>
    Private ChGroup_Prm As Byte = 0
    Private BelmemexTechClassName As String
    Private AgentName As String
    Private AssetLocation As String
    ''' <summary>
    ''' Row 0 holds raw readings and row 1 holds the averaged value, both indexed by TestsCompleted.
    ''' CalcDARatio reads columns 5 and 11 and CalcPIIndex reads columns 11 and 119, so a 600 second
    ''' test needs at least 120 columns.
    ''' </summary>
    Private TestResults(,) As Single
    ''' <summary>
    ''' Reading count at which EndTest reports a completed test; FormHeading also divides by it to
    ''' get the percentage.
    ''' </summary>
    Private MaxTests As Integer
    ''' <summary>
    ''' Number of 5 second readings taken so far. Messages multiply it by 5 to show seconds, so 24
    ''' readings show as 120 seconds.
    ''' </summary>
    Private TestsCompleted As Integer
    Private mcerun As IMCERun
    Private TestVoltage As Integer
    Private TestTime As Integer
    ''' <summary>
    ''' Terms in the current weighted average, capped at 15 by PiDaAveraging and reset to 0 by
    ''' DoSomeStuff between loop passes.
    ''' </summary>
    Private AvgCount As Integer
    ''' <summary>
    ''' Becomes True once a raw reading reaches 20000 and False again after a reading of 100 or
    ''' less. Until it is True, row 1 receives the raw value unchanged.
    ''' </summary>
    Private AvgStarted As Boolean
    ''' <summary>
    ''' The next two flags, with LowLimitError and ToleranceFail, decide in EndTest which end
    ''' message is shown.
    ''' </summary>
    Private InReadResistance As Boolean
    Private UserStopTest As Boolean
    Private MCENotRespond As Boolean

    ''' <summary>
    ''' Only CompletedTest lets CalcPIIndex divide readings. Any other value is copied into
    ''' _rawPiIndex and _averagePiIndex as a number.
    ''' </summary>
    Private _PIDataStatus As DataStatus
    Private Property PIDataStatus As DataStatus
        Get
            Return _PIDataStatus
        End Get
        Set(value As DataStatus)
            _PIDataStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Same rule as PIDataStatus, applied by CalcDARatio to the DA ratio.
    ''' </summary>
    Private _DADataStatus As DataStatus
    Private Property DADataStatus As DataStatus
        Get
            Return _DADataStatus
        End Get
        Set(value As DataStatus)
            _DADataStatus = value
        End Set
    End Property
    Private _PILCStatus As DataLCStatus
    Private _DALCStatus As DataLCStatus
    Private Property DALCStatus As DataLCStatus
        Get
            Return _DALCStatus
        End Get
        Set(value As DataLCStatus)
            _DALCStatus = value
        End Set
    End Property
    Private Property PILCStatus As DataLCStatus
        Get
            Return _PILCStatus
        End Get
        Set(value As DataLCStatus)
            _PILCStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Set by DoSomeStuff for each loop pass. It is handed to mcerun.FinishTest on close and copied
    ''' into actualLogFileTime by TestStartError.
    ''' </summary>
    Private GMTDateTime As String
    Private IsBaseline As Boolean
    Private BaselineExists As Boolean
    Private TestData As DataSet
    Private NewRow As DataRow
    Private AA As Object
    Private CalcAATemplateDataSet As DataSet
    Private AAsettingsByAsset As DataSet
    Private AAsettingsGlobal As DataSet
    Private TestTypeId As Integer
    Private BelmemexAssetSectionId As Integer
    Private ExceptionDataSet As DataSet
    Private OverRangeDataSet As DataSet
    Private BaselineDateTime As String
    Private TestDataTemplate As DataSet
    Private belmemex_mloc_ovr_id As Integer
    Private belmemex_mloc_type_id As Integer
    Private OverRangeVal As Single
    Private OverRangePlotValue As Single
    Private FinalPolarIndex As String
    Private FinalDARatio As String
    ''' <summary>
    ''' Cleared by both EndTest and TestStartError once a test stops.
    ''' </summary>
    Private CloseOnExit As Boolean
    Private belmemex_mloc_type_idDA As Integer
    Private belmemex_mloc_type_idPI As Integer
    Private ml_type_codeRes As Integer
    Private belmemex_mloc_type_idVolt As Integer
    Private belmemex_mloc_type_idDur As Integer
    Private IsIndexTrans As Boolean = True
    Private IndexDisplayColor As Integer
    Private IsRatioTrans As Boolean = True
    Private RatioDisplayColor As Integer

    Private m_dsChart As DataSet
    Private m_as_db_site As String
    Private m_as_db_id As String
    Private m_as_type_code As String
    Private LowLimitEnabled As Boolean
    Private DefLowLimResis As Single
    ''' <summary>
    ''' When set, EndTest shows LowLimitErrorMessage instead of a message box.
    ''' </summary>
    Private LowLimitError As Boolean
    Private TestLocID As Integer
    ''' <summary>
    ''' When set, SaveTest neither prompts nor saves.
    ''' </summary>
    Private ToleranceFail As Boolean
    Private AssetName As String
    Private TestName As String
    Private DisplayDateTime As String
    Private gridNamePlate As FarPoint.Win.Spread.FpSpread
    ''' <summary>
    ''' Once True, SaveTest returns True at once. Only an interactive save that succeeds sets it;
    ''' loop-mode saves leave it False.
    ''' </summary>
    Private IsSaved As Boolean
    ''' <summary>
    ''' SaveTest prompts only while this is True and ButtonTest is disabled. DoSomeStuff sets it
    ''' around its own save for that reason.
    ''' </summary>
    Private TestEnded As Boolean
    ''' <summary>
    ''' Starts True and is cleared by TestStartError. It reaches mcerun.FinishTest when the form
    ''' closes.
    ''' </summary>
    Private _logTestCompleted As Boolean = True
    ''' <summary>
    ''' These four hold either a computed ratio or a DataStatus code cast to Single. They are set
    ''' only by CalcDARatio and CalcPIIndex.
    ''' </summary>
    Private _rawDaRatio As Single = 0.0F
    Private _averageDaRatio As Single = 0.0F
    Private _rawPiIndex As Single = 0.0F
    Private _averagePiIndex As Single = 0.0F

    ' Make counter buffered lookback
    Private ReadOnly _limitChecker As MceBufferedLowLimitChecker = New MceBufferedLowLimitChecker()

    ''' <summary>
    ''' Read-only views of the form's test state; the status properties below expose their enums as
    ''' plain integers.
    ''' </summary>
    Public ReadOnly Property PIDAAssetSiteId As String
        Get
            Return AssetSiteId
        End Get
    End Property
    Public ReadOnly Property PIDAAssetUUID As String
        Get
            Return AssetUUID
        End Get
    End Property
    Public ReadOnly Property PIDAGMTDateTime As String
        Get
            Return GMTDateTime
        End Get
    End Property
    Public ReadOnly Property PIDABelmemexAssetSectionID As Integer
        Get
            Return BelmemexAssetSectionId
        End Get
    End Property
    Public ReadOnly Property PIDABelmemexTechClassName As String
        Get
            Return BelmemexTechClassName
        End Get
    End Property
    ''' <summary>
    ''' Always 1, whatever BelmemexTechClassName holds.
    ''' </summary>
    Public ReadOnly Property PIDABelmemexTechClassID As Integer
        Get
            Return 1
        End Get
    End Property
    Public ReadOnly Property PIDATestTypeID As Integer
        Get
            Return TestTypeId
        End Get
    End Property
    ''' <summary>
    ''' Returns a fixed string whatever the form holds.
    ''' </summary>
    Public ReadOnly Property PIDAUnitID As String
        Get
            Return "123"
        End Get
    End Property
    Public ReadOnly Property PIDAIsBaseline As Boolean
        Get
            Return IsBaseline
        End Get
    End Property
    Public ReadOnly Property PIDAAgentName As String
        Get
            Return AgentName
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
            Return TestVoltage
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
    Public ReadOnly Property GetTestLocID As Integer
        Get
            Return TestLocID
        End Get
    End Property
    ''' <summary>
    ''' refs and CurrentTestSetup are assigned before InitializeComponent. The UI, pdo and
    ''' AssemblyLocation properties therefore already resolve during component setup.
    ''' </summary>
    Public Sub New(ByVal referenceObject As ReferenceObjects, ByVal testSetup As ZenroLin.Mce.Test.PITestSetup)
        MyBase.New()

        Me.CurrentTestSetup = testSetup
        refs = referenceObject
        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub
    Private _simplifiedTestButton As Button
    Private _displayingGraphData As Boolean = False
    ''' <summary>
    ''' Marks this form as selected in UI.openFormData, keyed by GetHashCode. OnClosing and
    ''' AddButtonToSimplePanel use the same key.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        UI.openFormData.selectedForm(Me.GetHashCode) = True
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub
    ''' <summary>
    ''' A False result from SaveTest cancels the close; this happens on Cancel, on a failed
    ''' interactive save or on an exception. Only a True result unregisters the form, and the
    ''' cancelled state carries into PITest_FormClosing.
    ''' </summary>
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        If Not SaveTest() Then
            e.Cancel = True
        Else
            UI.openFormData.removeForm(Me.GetHashCode)
            UI.TestFormUnloading()
        End If
    End Sub
    ''' <summary>
    ''' Flips the Checked state of the given menu item.
    ''' </summary>
    Private Sub changeMenuButtonCheck(ByVal menuitem As ToolStripMenuItem)
        With menuitem
            If .Checked = True Then
                .Checked = False
            Else
                .Checked = True
            End If
        End With
    End Sub
    ''' <summary>
    ''' Needs m_dsChart to hold a GraphInfo table with at least one row; otherwise indexing Rows(0)
    ''' throws.
    ''' </summary>
    Private Sub UpdateGraphInfo()
        'Add/Update legend, scale, thickness info

        Dim dtGI As DataTable
        dtGI = m_dsChart.Tables("GraphInfo")

        Dim blnRawData As Boolean
        blnRawData = True

        dtGI.Rows(0).Item("Scale") = ""

    End Sub
    Private Sub ButtonTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonTest.Click
        RunTest()
    End Sub
    ''' <summary>
    ''' A Static local lives for this form instance, so PIGraphData runs only on the first tick the
    ''' form ever gets, not once per test or loop pass. ReadResistance runs on every tick.
    ''' </summary>
    Private Sub tmrTestTime_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrTestTime.Tick
        Static PIGraphFlag As Boolean = True
        If PIGraphFlag Then
            PIGraphFlag = False
            PIGraphData()
        End If
        ReadResistance()
    End Sub
    ''' <summary>
    ''' A 60 second test has only 12 readings, too few for the 120-reading PI, so the PI labels are
    ''' disabled. Other lengths leave the labels as they are, and the grid is then resized to match.
    ''' </summary>
    Private Sub cboTestLength_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboTestLength.SelectedIndexChanged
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
    ''' <summary>
    ''' Cancelling the double-click keeps the result cells from entering edit mode.
    ''' </summary>
    Private Sub DataGrid_CellDoubleClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles DataGrid.CellDoubleClick
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' In M-series mode both series check boxes are shown with averaged data checked. Otherwise the
    ''' check boxes are hidden and the averaged labels take the raw labels' positions. Changing
    ''' Checked raises the CheckedChanged handlers, which redraw the chart and rescale its Y axis.
    ''' </summary>
    Private Sub FlipMSeriesControls()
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
    ''' <summary>
    ''' Fills cbVoltage from the ts_list_id 15 rows. Without the 5 kV module only values of 1000 or
    ''' less are listed. It then picks the starting voltage: the station setting in simplified mode
    ''' when UseStationSettings is set, otherwise the last value saved for this section and test
    ''' type. Any exception, for example from an empty match, is caught and displayed, and the
    ''' remaining steps are skipped.
    ''' </summary>
    Private Sub SetVoltageSelections(ByVal testSetup As DataSet)
        Try

            ' The filter compares the column with the text '15', as the later by-asset filter does
            ' for its ids.
            Dim voltageSelectionArray() As DataRow = testSetup.Tables("q_belmemex_ts_list_values").Select("ts_list_id = '15'")
            Dim moduleEnabledFor5kv As Boolean = MceInterface.GetInstance.ModuleEnabledFor5kv
            Dim vItem As Integer = 0
            ' Build voltage selection box
            For Each row As DataRow In voltageSelectionArray
                vItem = row.Item("ts_list_value")
                If moduleEnabledFor5kv Then
                    cbVoltage.Items.Add(vItem)
                Else
                    If vItem <= 1000 Then
                        cbVoltage.Items.Add(vItem)
                    End If
                End If
            Next

            Dim sectionMatchStrategy As Boolean = False

            If UI.runningInSimplified Then
                'Get Preferred Tester Voltage if in Simplified Mode.
                If refs.UI.simplifiedmodedata.UseStationSettings Then
                    TestVoltage = CInt(refs.UI.simplifiedmodedata.StationTesterVoltage)
                Else
                    sectionMatchStrategy = True
                End If
            Else
                sectionMatchStrategy = True
            End If

            If sectionMatchStrategy Then

                'Get most recently used voltage
                Dim voltageSettingArray() As DataRow = testSetup.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & CStr(BelmemexAssetSectionId) & "' and test_type_id = '" & CStr(TestTypeId) & "' and ts_nc_id = '15'")
                ' Throws IndexOutOfRange when no row matches, which goes to the Catch.
                TestVoltage = CInt(voltageSettingArray(0).Item("data_value"))

            End If

            'Select Correct Test Voltage for current voltage selections.
            If moduleEnabledFor5kv Then
                cbVoltage.Text = CStr(TestVoltage)
            Else
                If TestVoltage <= 1000 Then
                    cbVoltage.Text = CStr(TestVoltage)
                Else
                    ' A saved voltage above 1000 without the 5 kV module falls back to the first
                    ' listed value. With a saved 2500 and items 500 and 1000, the box shows 500.
                    ' This throws if the list is empty.
                    cbVoltage.Text = CStr(cbVoltage.Items(0))
                End If
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' In simplified mode a substitute button is added to the simple panel under this form's hash
    ''' code and ButtonTest is hidden. The substitute is wired to the same click handler. Outside
    ''' that mode _simplifiedTestButton stays Nothing, so every use of it is guarded by
    ''' UI.runningInSimplified.
    ''' </summary>
    Private Sub AddInitialSimplifiedControls()

        Dim runningInSimplified As Boolean = UI.RunningInSimplified

        If runningInSimplified Then
            _simplifiedTestButton = New Button
            _simplifiedTestButton.Width = 120
            _simplifiedTestButton.Text = MultiLang.Translate("Begin Test")
            _simplifiedTestButton.Tag =
                New SimplifiedButtonTag("Begin Test", SimplifiedIconSelection.Begin_Test, Nothing)
            AddHandler _simplifiedTestButton.Click, AddressOf ButtonTest_Click
            UI.AddButtonToSimplePanel(_simplifiedTestButton, Me.GetHashCode())
            ButtonTest.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Ends one loop-mode pass when PITestLoopSave is set and then prepares the next pass. It
    ''' computes the ratio, saves without a prompt, and resets readings, averaging state, chart,
    ''' progress and timestamp before restarting the timer. The ByRef arguments return the new start
    ''' time and midnight state to the caller.
    ''' </summary>
    Private Sub DoSomeStuff(ByRef PITestLoopSave As Boolean, ByRef TimeToTest As Double, ByRef BeyondMidnight As Boolean, ByRef TimeAfterMid As Double)
        If PITestLoopSave Then
            '*** PI Rtg Test Loop session ends. ***
            DADataStatus = DataStatus.CompletedTest
            PIDataStatus = DataStatus.CompletedTest

            ' Exactly 12 readings means a 60 second pass, so only DA is computed; any other count
            ' computes PI.
            If TestsCompleted = 12 Then
                CalcDARatio()
            Else
                CalcPIIndex()
            End If
            ' SaveTest writes only when TestEnded is True and ButtonTest is disabled, so both are
            ' set just for this call and restored afterwards.
            TestEnded = True
            ButtonTest.Enabled = False
            SaveTest(True)
            TestEnded = False
            PITestLoopSave = False
            Me.Cursor = Cursors.Default
            lblTestProgress.Text = "Starting Test"
            TestsCompleted = 0
            ' Both statuses go back to UserCancelledTest, so a later pass that stops early reports
            ' a status code instead of dividing stale or zero readings.
            PIDataStatus = DataStatus.UserCancelledTest
            DADataStatus = DataStatus.UserCancelledTest
            PILCStatus = DataLCStatus.Incomplete
            DALCStatus = DataLCStatus.Incomplete
            ' ReDim without Preserve keeps both upper bounds but zeroes every reading.
            ReDim TestResults(UBound(TestResults, 1), UBound(TestResults, 2))
            AvgCount = 0
            AvgStarted = False
            charting.ClearGraphForNextTestLoop(Chart, ChGroup_Prm)
            ProgressBar1.Value = 0
            GMTDateTime = Global.belmemex.util.General.convertTestDateTime(CStr(Now.ToUniversalTime()), TestTypeId)
            ' Timer counts seconds since midnight and wraps to 0 at midnight. A pass started
            ' within 5 seconds of midnight therefore records BeyondMidnight and an adjusted time
            ' from ClsUtil.AfterMidnight.
            TimeToTest = Microsoft.VisualBasic.Timer
            ' Handle a test that crosses midnight.
            If TimeOfDay >= #11:59:55 PM# Then
                BeyondMidnight = True
                TimeAfterMid = ClsUtil.AfterMidnight(5, TimeToTest)
            End If
            tmrTestTime.Start()
            ButtonTest.Enabled = True
            ClsUtil.DisableX(Me)
        End If

    End Sub
    ''' <summary>
    ''' Acts only when a full test has been read: 12 readings for 60 seconds or 120 for 600. And
    ''' binds tighter than Or, so the two pairs are tested separately. An executionStatus of 2
    ''' returns before anything is re-armed.
    ''' </summary>
    Private Sub PerformRTGTestLoopStuff(ByRef executionStatus As Integer, ByRef dataQuality As Integer, ByRef PITestLoopSave As Boolean)
        If TestTime = 60 And TestsCompleted = 12 Or TestTime = 600 And TestsCompleted = 120 Then
            'Test is over...perform cleanup
            If executionStatus = 2 Then
                Exit Sub
            End If
            '*** PI Rtg Test Loop session starts. ***
            PITestLoopSave = mcerun.PITestLoopSaveOn
            lblTestProgress.Text = "Starting Test"
            ' Each instrument step below must return 1 or the start is abandoned. Voltage is set
            ' to 0 before the supply is switched on and is ramped to TestVoltage only after that.
            executionStatus = mcerun.OpenHVCommport(1, AssemblyLocation, UI.ActiveSelection.isPractice)

            If executionStatus = 1 And mcerun.PrePITestDischarge Then
                Dim PassPre2Discharge As Short = 1
                ' This line runs only inside a PrePITestDischarge block, so PassPre2Discharge is 0
                ' exactly when UseDeEnergizedVoltageCheckForPreTest is False.
                If mcerun.PrePITestDischarge And Not mcerun.UseDeEnergizedVoltageCheckForPreTest Then PassPre2Discharge = 0
                executionStatus = mcerun.DeEnergizedCheck(1, AssemblyLocation, 300, PassPre2Discharge, "Motor Discharge", UI.ActiveSelection.isPractice, False)
            End If
            ' With its default arguments, TestStartError builds its message from status 0 and runs
            ' the de-energized check.
            If Not executionStatus = 1 Then TestStartError() : Exit Sub
            lblTestProgress.Text = "Setting Test Mode"

            executionStatus = mcerun.SetFunction("02", AssemblyLocation, UI.ActiveSelection.isPractice)
            If Not executionStatus = 1 Then
                If executionStatus = 0 Then
                ElseIf executionStatus = 3 Then
                End If
                TestStartError() : Exit Sub
            End If

            lblTestProgress.Text = "Initializing Voltage"
            executionStatus = mcerun.SetUISOWithRamping(0, AssemblyLocation, UI.ActiveSelection.isPractice)
            If Not executionStatus = 1 Then TestStartError() : Exit Sub

            lblTestProgress.Text = "Turning On Power Supply"
            executionStatus = mcerun.SetHVPowerSupplyOn(AssemblyLocation, UI.ActiveSelection.isPractice)
            If Not executionStatus = 1 Then TestStartError() : Exit Sub

            lblTestProgress.Text = "Applying " & CStr(TestVoltage) & " Volts"

            executionStatus = mcerun.SetUISOWithRamping(TestVoltage, AssemblyLocation, UI.ActiveSelection.isPractice)
            If Not executionStatus = 1 Then TestStartError() : Exit Sub

            lblTestProgress.Text = "Testing Voltage For Tolerance"
            ' The tolerance result comes back through dataQuality. Any value other than 2 reports
            ' a start error.
            executionStatus = mcerun.HVPowerToleranceCheck(TestVoltage, dataQuality, AssemblyLocation, UI.ActiveSelection.isPractice)
            If dataQuality <> 2 Then TestStartError()
        End If
    End Sub
    ''' <summary>
    ''' Keeps ButtonTest and the simplified-mode button in step.
    ''' </summary>
    Private Sub SetTestButtonEnabledState(ByVal isEnabled As Boolean)
        ButtonTest.Enabled = isEnabled
        If UI.runningInSimplified Then
            _simplifiedTestButton.Enabled = isEnabled
        End If
    End Sub
    ''' <summary>
    ''' State 0 shows Start Test and state 1 shows Stop. Any other state leaves the caption empty
    ''' and the icon at the enum's default value.
    ''' </summary>
    Private Sub SetTestButtonText(ByVal state As Integer)
        Dim msgCap As String = ""
        Dim iconSelection As SimplifiedIconSelection

        Select Case state
            Case 0
                msgCap = MultiLang.Translate("Start Test")
                iconSelection = SimplifiedIconSelection.Start_Test
            Case 1
                msgCap = MultiLang.Translate("Stop")
                iconSelection = SimplifiedIconSelection.Stop_Test
            Case Else
        End Select

        ButtonTest.Text = msgCap
        If UI.runninginsimplified Then
            _simplifiedTestButton.Text = msgCap

            UI.SimplifiedMenuController.ChangeIcon(_simplifiedTestButton, iconSelection)

        End If
    End Sub
    ''' <summary>
    ''' Checks the end reasons in a fixed order: user stop, low limit, tolerance failure, all
    ''' MaxTests readings taken, unresponsive instrument, then a generic early stop. A user stop on
    ''' the last reading is therefore reported as a user stop. It then computes the ratios, runs the
    ''' de-energized check, raises the window and shows the message.
    ''' </summary>
    Private Sub EndTest()
        Try
            Dim executionStatus As Integer
            Dim msgTitle As String = ""
            Dim msgText As String = ""
            Dim msgIcon As MessageBoxIcon = MessageBoxIcon.Information

            Dim newAATemplateDataRow As DataRow = CalcAATemplateDataSet.Tables(0).NewRow

            SetTestButtonEnabledState(False)
            ' Moves the active row to index TestsCompleted and sets its background back to white.
            DataGrid.ActiveSheet.ActiveRowIndex = TestsCompleted
            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White

            ' Clearing the buffer keeps the next test's low-limit lookback from seeing this test's
            ' readings.
            _limitChecker.ClearBuffer()

            If UserStopTest Then
                ' Seconds are readings times 5; 30 readings show as 150 seconds.
                lblTestProgress.Text = MultiLang.TranslateFormat("User Stopped at {0} seconds", TestsCompleted * 5)

                msgTitle = MultiLang.Translate("User Stopped")

                msgText = MultiLang.TranslateFormat("User stopped test at {0} seconds", TestsCompleted * 5)

                msgIcon = MessageBoxIcon.Warning

            ElseIf LowLimitError Then
                ' No message text is set here because the LowLimitErrorMessage dialog is shown
                ' later in its place.
                lblTestProgress.Text = MultiLang.TranslateFormat("Low Limit Error at {0} seconds", TestsCompleted * 5)

            ElseIf ToleranceFail Then

                msgTitle = MultiLang.Translate("Voltage Tolerance Error")

                msgText = MultiLang.Translate("Selected voltage is unavailable. Retest. If problem persists contact BelmeMex.") & Chr(13) & Chr(10) & MultiLang.TranslateFormat("Test stopped at  {0} seconds. Test will not be saved.", TestsCompleted * 5)

                msgIcon = MessageBoxIcon.Error

            ElseIf TestsCompleted >= MaxTests Then
                lblTestProgress.Text = MultiLang.Translate("Test Completed")

                msgTitle = MultiLang.Translate("Test Completed")

                msgText = MultiLang.Translate("Test Completed")

                msgIcon = MessageBoxIcon.Information

            ElseIf MCENotRespond Then

                msgTitle = MultiLang.Translate("Test Stopped")

                msgText = MultiLang.Translate("MCE Stopped Responding.")

                lblTestProgress.Text = MultiLang.TranslateFormat("MCE Respond Error at {0} seconds", TestsCompleted * 5)

                msgIcon = MessageBoxIcon.Error

            Else

                msgTitle = MultiLang.Translate("Test Stopped")

                msgText = MultiLang.TranslateFormat("Test stopped early at {0} seconds", TestsCompleted * 5)

                msgIcon = MessageBoxIcon.Warning

            End If

            ' CalcDARatio divides only for CompletedTest. In these cases it stores the status code
            ' and still raises the DA alert. A test stopped at 40 seconds, with 8 readings,
            ' therefore gets status codes for both DA and PI.
            If DADataStatus = DataStatus.UserCancelledTest Or TestsCompleted < 12 Then
                CalcDARatio()
            End If
            CalcPIIndex()
            ' The last argument is True only outside rating loop mode. A return of 2 means the
            ' user stopped the discharge check.
            executionStatus = mcerun.DeEnergizedCheck(1, AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, Not mcerun.RtgTestLoopOn)

            If executionStatus = 2 Then
                MessageBox.Show(MultiLang.Translate("User stopped test."), MultiLang.Translate("Test Stopped"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            CloseOnExit = False

            ' Bring up form when test ends
            Me.TopMost = True
            If Me.WindowState = FormWindowState.Minimized Then
                Me.WindowState = FormWindowState.Normal
            Else
                Me.WindowState = Me.WindowState
            End If
            Me.BringToFront()
            Me.TopMost = False
            If LowLimitError Then
                LowLimitErrorMessage.Display(TestVoltage, TestsCompleted * 5)
            Else
                MessageBox.Show(msgText, msgTitle, MessageBoxButtons.OK, msgIcon)
            End If
            ' Scrolls so that the last filled row sits at the bottom of the view.
            DataGrid.ShowCell(0, 0, TestsCompleted + 1, 0, VerticalPosition.Bottom, HorizontalPosition.Left)
            ProgressBar1.Visible = False
            ButtonTest.Visible = False
            UI.TestEnded()

            AddChartInfo()

            EnableMenuBar()
            TestEnded = True


        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Shows the message for executionStatus and, by default, discharges through a de-energized
    ''' check. It then returns the controls to their pre-test state. Clearing _logTestCompleted
    ''' makes FinishTest receive False when the form closes, and the log viewer's file name is
    ''' updated to GMTDateTime if that component exists.
    ''' </summary>
    Private Sub TestStartError(Optional ByVal isRequireDischarge As Boolean = True, Optional ByVal executionStatus As Integer = 0)
        Dim execStatusMessage As New ExecutionStatusMessageBuilder(executionStatus)

        MsgBox(execStatusMessage.getStatusMessage, vbExclamation, execStatusMessage.getMessgeCaption)

        If (isRequireDischarge) Then
            mcerun.DeEnergizedCheck(1, AssemblyLocation, 1, 0, "De-Energized Motor Check", UI.ActiveSelection.isPractice, True)
        End If

        CloseOnExit = False
        Me.Cursor = Cursors.Default
        cboTestLength.Visible = True
        cboTestLength.Enabled = True
        lblTestLength.Visible = False
        ButtonTest.ImageIndex = 1
        SetTestButtonEnabledState(True)
        DataGrid.VerticalScrollBarPolicy = ScrollBarPolicy.Always
        ClsUtil.EnableX(Me)
        EnableMenuBar()
        UI.TestEnded()
        _logTestCompleted = False
        Dim vcLog As Object = UI.getComponentRef("logviewer")

        'Updates the initial log file name.
        UI.activeSelection.actualLogFileTime = GMTDateTime

        If vcLog IsNot Nothing Then
            vcLog._fileManager.editLogFileName(UI.activeSelection.initialLogFileName, UI.activeSelection.actualLogFileTime, 1, UI)
        End If

    End Sub
    ''' <summary>
    ''' Looks only at the first row of the scalar table and returns True when belmemex_tech_type_id
    ''' is 7. An empty table throws here because there is no Try block.
    ''' </summary>
    Private Function DataIsMSeries() As Boolean
        Dim myRows() As DataRow
        Dim myStatusRow As DataRow
        'Locate tech class value in scalar data table
        myRows = TestData.Tables("q_belmemex_test_scalar_data").Select("")
        myStatusRow = myRows(0)
        If myStatusRow.Item("belmemex_tech_type_id") = 7 Then
            Return True
        Else
            Return False
        End If
    End Function
    Private Function GetCorrectDaRatio() As Single
        Return Me._averageDaRatio
    End Function
    Private Function GetCorrectPiIndex() As Single
        Return Me._averagePiIndex
    End Function
    ''' <summary>
    ''' DA is the 12th reading over the 6th, that is 60 seconds over 30 seconds at 5 seconds per
    ''' reading. Raw 4000 over 2500 gives 1.6, and row 1 gives the averaged ratio the same way.
    ''' Single division does not throw, so a zero 30 second reading gives Infinity or NaN.
    ''' AddDAAlertAlarm runs on both paths.
    ''' </summary>
    Private Sub CalcDARatio()
        If DADataStatus = DataStatus.CompletedTest Then
            _rawDaRatio = TestResults(0, 11) / TestResults(0, 5)
            _averageDaRatio = TestResults(1, 11) / TestResults(1, 5)

            Me.lblRawDataDA.Text = ResolutionFormatter.FormatValueForResolution(_rawDaRatio, 24, 3, -1, 3)
            Me.lblAveragedDataDA.Text = ResolutionFormatter.FormatValueForResolution(_averageDaRatio, 24, 3, -1, 3)

            mcerun.LogDA(_rawDaRatio, -1, _averageDaRatio, _rawDaRatio, AssemblyLocation, UI.ActiveSelection.isPractice)
        Else
            _rawDaRatio = DADataStatus
            _averageDaRatio = DADataStatus
        End If

        AddDAAlertAlarm()
    End Sub
    ''' <summary>
    ''' PI is the 120th reading over the 12th, that is 600 seconds over 60 seconds. Raw 6000 over
    ''' 4000 gives 1.5. An overranged DA marks PI as overranged unless PI tripped. That change comes
    ''' after the ratio is set, so it affects only the alarm and the exposed PI status.
    ''' </summary>
    Private Sub CalcPIIndex()
        Try
            If PIDataStatus = DataStatus.CompletedTest Then
                _rawPiIndex = TestResults(0, 119) / TestResults(0, 11)
                _averagePiIndex = TestResults(1, 119) / TestResults(1, 11)

                lblRawDataPI.Text = ResolutionFormatter.FormatValueForResolution(_rawPiIndex, 56, 3, -1, 3)
                lblAveragedDataPi.Text = ResolutionFormatter.FormatValueForResolution(_averagePiIndex, 56, 3, -1, 3)

                mcerun.LogPI(_rawPiIndex, -1, _averagePiIndex, _rawPiIndex, AssemblyLocation, UI.ActiveSelection.isPractice)
            Else
                _rawPiIndex = PIDataStatus
                _averagePiIndex = PIDataStatus
            End If

            If DADataStatus = DataStatus.Overranged And Not PIDataStatus = DataStatus.Tripped Then
                PIDataStatus = DataStatus.Overranged
            End If

            AddPIAlertAlarm()

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub
    ''' <summary>
    ''' AA is late-bound. Any failure in the lookup returns the translated word Error instead of
    ''' throwing.
    ''' </summary>
    Private Function LookupExceptionString(ByVal statusCode As Integer) As String
        Try
            Dim exceptionMessage As String = ""

            Return CStr(AA.lookupException(statusCode, exceptionMessage))
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return MultiLang.Translate("Error")
        End Try
    End Function
    ''' <summary>
    ''' Writes TestResults(1, TestsCompleted) from the newest raw reading. Before averaging starts
    ''' it writes the raw value itself. Once started, it averages the last AvgCount readings, newest
    ''' first. The five newest readings weigh 1.0 each, then weights fall 0.9, 0.8 … 0.1 and 0.05
    ''' for the fifteenth, so a full window has a weight sum of 9.55. Three readings of 30000, 32000
    ''' and 34000 all weigh 1 and average to 32000.
    ''' </summary>
    Private Sub PiDaAveraging_2()
        Try
            Dim NumTerms As Double = 15.0
            Dim Start As Double = 20000
            Dim ValueThreshold As Double = 100
            Dim Ave1 As Double = 0
            Dim Ave2 As Double
            Dim Sample1 As Double
            Dim Sample2 As String
            Dim StartIndex As Integer
            Dim CurrentIndex As Integer
            Dim SampleCnt As Integer
            Dim Cnt As Integer
            Dim WeightSum As Double

            Sample1 = TestResults(0, TestsCompleted)
            Sample2 = CStr(TestResults(0, TestsCompleted))

            If CDbl(Sample2) >= Start Then AvgStarted = True

            If AvgStarted Then
                ' A reading of 100 or less restarts the window. AvgCount then counts up to 1 on
                ' the next line, so this reading's averaged value equals its raw value.
                If Sample1 <= 100 Then AvgCount = 0 : AvgStarted = False
                If AvgCount < NumTerms Then AvgCount = AvgCount + 1
                WeightSum = 0
                ' The first reading of a test has nothing behind it to average, so the raw value
                ' is stored.
                If Not TestsCompleted = 0 Then
                    StartIndex = TestsCompleted - (AvgCount - 1)
                    CurrentIndex = TestsCompleted
                    SampleCnt = 0
                    For Cnt = 1 To AvgCount
                        Select Case SampleCnt
                            Case 5
                                Sample1 = 0.9# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.9
                            Case 6
                                Sample1 = 0.8# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.8
                            Case 7
                                Sample1 = 0.7# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.7
                            Case 8
                                Sample1 = 0.6# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.6
                            Case 9
                                Sample1 = 0.5# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.5
                            Case 10
                                Sample1 = 0.4# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.4
                            Case 11
                                Sample1 = 0.3# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.3
                            Case 12
                                Sample1 = 0.2# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.2
                            Case 13
                                Sample1 = 0.1# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.1
                            Case 14
                                Sample1 = 0.05# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.05
                            Case Else
                                Sample1 = 1.0# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 1.0
                        End Select
                        Ave1 = Ave1 + Sample1
                        CurrentIndex = CurrentIndex - 1
                        SampleCnt = SampleCnt + 1
                    Next Cnt
                    Ave1 = Ave1 / WeightSum

                    Sample1 = Ave1
                    Sample2 = CStr(Sample1)
                End If
            End If
            ' The value passes through the string Sample2, so the raw value and the average take
            ' the same path into row 1.
            TestResults(1, TestsCompleted) = CSng(Sample2)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Same weighted average as PiDaAveraging_2. On any runtime error it exits silently and leaves
    ''' TestResults(1, TestsCompleted) unchanged.
    ''' </summary>
    Private Sub PiDaAveraging()
        On Error GoTo L0

        'PiDa Averaging function
        Dim NumTerms As Double = 15
        Dim Start As Double = 20000
        Dim ValueThreshold As Double = 100
        Dim Ave1 As Double = 0
        Dim sample1 As Double
        Dim sample2 As String
        Dim startIndex As Integer
        Dim CurrentIndex As Integer
        Dim SampleCnt As Integer
        Dim cnt As Integer
        Dim WeightSum As Double


        sample1 = TestResults(0, TestsCompleted)
        sample2 = CStr(TestResults(0, TestsCompleted))

        If CDbl(sample2) >= Start Then AvgStarted = True

        If AvgStarted Then
            If sample1 <= 100 Then AvgCount = 0 : AvgStarted = False
            If AvgCount < NumTerms Then AvgCount = AvgCount + 1
            WeightSum = 0
            If Not TestsCompleted = 0 Then
                startIndex = TestsCompleted - (AvgCount - 1)
                CurrentIndex = TestsCompleted
                SampleCnt = 0
                For cnt = 1 To AvgCount
                    Select Case SampleCnt
                        Case 5
                            sample1 = 0.9# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.9
                        Case 6
                            sample1 = 0.8# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.8
                        Case 7
                            sample1 = 0.7# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.7
                        Case 8
                            sample1 = 0.6# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.6
                        Case 9
                            sample1 = 0.5# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.5
                        Case 10
                            sample1 = 0.4# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.4
                        Case 11
                            sample1 = 0.3# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.3
                        Case 12
                            sample1 = 0.2# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.2
                        Case 13
                            sample1 = 0.1# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.1
                        Case 14
                            sample1 = 0.05# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 0.05
                        Case Else
                            sample1 = 1.0# * TestResults(0, CurrentIndex) : WeightSum = WeightSum + 1.0
                    End Select
                    Ave1 = Ave1 + sample1
                    CurrentIndex = CurrentIndex - 1
                    SampleCnt = SampleCnt + 1
                Next cnt
                Ave1 = Ave1 / WeightSum

                sample1 = Ave1
                sample2 = CStr(sample1)
            End If
        End If

        TestResults(1, TestsCompleted) = CSng(sample2)

        Exit Sub
L0:
        Dim ErrorNumber As Integer = Err.Number
        Exit Sub
        Resume

    End Sub
    ''' <summary>
    ''' Sizes the grid to one row per 5 seconds plus a top row, then labels rows 1 onward with 5,
    ''' 10, and so on. A 60 second length gives 13 rows labelled 5 to 60. The combo text is
    ''' converted implicitly, so non-numeric text throws.
    ''' </summary>
    Private Sub FillOutDataGrid()
        Dim temp As Integer
        Dim countDownValue As Integer
        Dim sheet1 As SheetView
        Dim sheetRows As Integer
        ' each row is 5 seconds
        temp = cboTestLength.Text
        ' The / operator returns a Double that is rounded into the Integer, which is exact for
        ' multiples of 5.
        countDownValue = temp / 5
        sheet1 = DataGrid.ActiveSheet
        sheetRows = sheet1.RowCount
        If sheetRows > countDownValue + 1 Then
            Do While DataGrid.ActiveSheet.RowCount > countDownValue + 1
                sheetRows = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.RemoveRows(sheetRows - 1, 1)
            Loop
        ElseIf sheetRows < countDownValue + 1 Then
            Do While DataGrid.ActiveSheet.RowCount < countDownValue + 1
                sheetRows = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.AddRows(sheetRows, 1)
            Loop
        End If
        For temp = 0 To countDownValue - 1
            DataGrid.ActiveSheet.Cells(temp + 1, 0).Text = CStr(5 + temp * 5)
        Next temp
        DataGrid.ShowCell(0, 0, 0, 0, VerticalPosition.Top, HorizontalPosition.Left)
    End Sub
    Private Sub DissableMenuBar()
    End Sub
    Private Sub EnableMenuBar()
    End Sub
    ''' <summary>
    ''' Returns True at once when already saved, and also when the state holds nothing to save: the
    ''' test has not ended, tolerance failed, or ButtonTest is still enabled. Loop mode answers Yes
    ''' without a prompt and reports only on the progress label. Cancel, a failed interactive save
    ''' or an exception return False, which blocks a close.
    ''' </summary>
    Private Function SaveTest(Optional ByVal PiTestLoopSave As Boolean = False) As Boolean
        Try
            Dim UserAnswer As DialogResult
            Dim saveData As ClsSaveMCEData
            Dim RefreshLog As Boolean

            If IsSaved Then Return True

            If Not ButtonTest.Enabled And Not ToleranceFail And TestEnded Then

                If PiTestLoopSave Then
                    UserAnswer = DialogResult.Yes
                Else
                    UserAnswer = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                End If

                If UserAnswer = DialogResult.Cancel Then Return False

                If UserAnswer = DialogResult.Yes Then
                    saveData = New ClsSaveMCEData(refs)
                    Me.Cursor = Cursors.WaitCursor
                    saveData.setParentForm = Me
                    ClsUtil.DisableX(Me)
                    RefreshLog = saveData.SavePIDATest(TestResults, TestsCompleted, Nothing)
                    Me.Cursor = Cursors.Default

                    ' Handle save during PIRtg DA/PI test loop
                    If PiTestLoopSave Then
                        If RefreshLog = True Then
                            lblTestProgress.Text = MultiLang.Translate("Save Completed")
                        Else
                            lblTestProgress.Text = MultiLang.Translate("Test Save Failed")
                        End If
                    Else
                        If RefreshLog = True Then
                            MessageBox.Show(MultiLang.Translate("Save Completed"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)

                            saveData.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, Me.BelmemexAssetSectionId, Me.TestTypeId, AssetName)

                            IsSaved = True
                        Else
                            MessageBox.Show(MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)

                            ClsUtil.EnableX(Me)
                            Return False
                        End If
                    End If
                End If
            End If

            ClsUtil.EnableX(Me)

            Return True
        Catch ex As Exception
            ClsUtil.EnableX(Me)
            Debug.DisplayError(ex, "PITestForm.SaveTest()")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The title shows TestsCompleted over MaxTests as a percentage, so 60 of 120 shows 50. The
    ''' division is done in Double, so MaxTests of 0 gives Infinity or NaN instead of an exception.
    ''' </summary>
    Private Sub FormHeading()
        Dim Percent_Completed As Single
        Percent_Completed = (CDbl(TestsCompleted) / MaxTests) * 100
        Me.Text = MultiLang.TranslateFormat("PI Test: {0}% - ({1} - {2})", ResolutionFormatter.DecimalFormat(Percent_Completed, 2), AssetName, DisplayDateTime)
    End Sub
    ''' <summary>
    ''' Leaves at once when any of the five asset identifiers differs from this form's stored
    ''' values.
    ''' </summary>
    Public Sub updateAssetInfo(ByVal asset_UUID As String, ByVal asset_org_site As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal dsAsset As DataSet)

        If asset_UUID <> AssetUUID Or asset_org_site <> AssetSiteId Or as_db_id <> m_as_db_id Or as_db_site <> m_as_db_site Or as_type_code <> m_as_type_code Then
            Exit Sub
        End If

    End Sub
    Private Sub cbVoltage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbVoltage.SelectedIndexChanged
        ' Integer.Parse throws on text that is not a whole number. The listed items are integers
        ' taken from the setup data.
        TestVoltage = Integer.Parse(cbVoltage.Text)
    End Sub
    Private Sub PITest_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Skips FinishTest when the close has been cancelled, such as by OnClosing after SaveTest
        ' returns False.
        If e.Cancel Then Exit Sub
        mcerun.FinishTest(GMTDateTime, _logTestCompleted)
    End Sub
    Private Sub PIGraphData()

        ' Setting RawData.Checked below raises RawData_CheckedChanged, which calls this method
        ' again. The flag makes that nested call return, and Finally clears it even after an
        ' error.
        If _displayingGraphData Then
            Return
        End If

        Try
            _displayingGraphData = True

            ' At least one series is always left visible; raw data is chosen when both boxes are
            ' cleared.
            If Not RawData.Checked And Not AveragedData.Checked Then
                RawData.Checked = True
            End If

            ' Series 0 is the raw data and series 1 the averaged data. The Count checks skip a
            ' series the chart does not have yet.
            If (Chart.ChartGroups.Group0.ChartData.SeriesList.Count > 0) Then
                If RawData.Checked = True Then
                    Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = Global.C1.Win.C1Chart.SeriesDisplayEnum.Show
                Else
                    Chart.ChartGroups.Group0.ChartData.SeriesList(0).Display = Global.C1.Win.C1Chart.SeriesDisplayEnum.Hide
                End If
            End If

            lblRawDataDA.Visible = RawData.Checked
            lblRawDataPI.Visible = RawData.Checked

            If (Chart.ChartGroups.Group0.ChartData.SeriesList.Count > 1) Then
                If AveragedData.Checked = True Then
                    Chart.ChartGroups.Group0.ChartData.SeriesList(1).Display = Global.C1.Win.C1Chart.SeriesDisplayEnum.Show
                Else
                    Chart.ChartGroups.Group0.ChartData.SeriesList(1).Display = Global.C1.Win.C1Chart.SeriesDisplayEnum.Hide
                End If
            End If

            lblAveragedDataDA.Visible = AveragedData.Checked
            lblAveragedDataPi.Visible = AveragedData.Checked

        Catch ex As Exception
            Debug.DisplayError(ex, "Error in PITest.PIGraphData()")
        Finally
            _displayingGraphData = False
        End Try

    End Sub
    ''' <summary>
    ''' Close goes through OnClosing, so the save prompt still applies.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
    End Sub
    Private Sub RawData_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RawData.CheckedChanged
        PIGraphData()
        SetChartYAxisMax(Chart)
    End Sub
    Private Sub AveragedData_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles AveragedData.CheckedChanged
        PIGraphData()
        SetChartYAxisMax(Chart)
    End Sub
    ''' <summary>
    ''' Sets the Y axis top to 5 percent above the largest value in the visible series, using the
    ''' averaged series when raw data is unchecked. A maximum of 40000 gives 42000. Any exception,
    ''' such as a missing series, leaves the axis unchanged.
    ''' </summary>
    Private Sub SetChartYAxisMax(ByRef targetChart As C1.Win.C1Chart.C1Chart)
        Try
            Dim ymax As Double
            If Not RawData.Checked Then
                ymax = (targetChart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(1).MaxY) + ((targetChart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(1).MaxY) * 0.05)
            Else
                ymax = (targetChart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0).MaxY) + ((targetChart.ChartGroups(ChGroup_Prm).ChartData.SeriesList(0).MaxY) * 0.05)
            End If
            targetChart.ChartArea.AxisY.Max = ymax

        Catch
            Debug.Info("PiRawDataCheckChanged")
        End Try
    End Sub

    ''' <summary>
    ''' Closing through the stack interface runs the same OnClosing save check.
    ''' </summary>
    Public Sub CloseFormStackable() Implements IFormStackable.CloseFormStackable
        Me.Close()
    End Sub

    ''' <summary>
    ''' Overloads replaces Form.Show so that the interface member can be implemented; it only shows
    ''' the form through the base class.
    ''' </summary>
    Public Overloads Sub Show() Implements IFormStackable.Show
        MyBase.Show()
    End Sub
End Class
End Namespace
