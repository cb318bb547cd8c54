' Runs a bar-to-bar resistance test on a form. Setup reads the asset and its span, builds a grid
' with one row per bar pair and starts the tester. The Test button then starts a background worker
' that waits for both leads to connect, takes a reading, pauses, and repeats. The worker passes
' results back through fields and progress codes. The ProgressChanged handler, on the UI thread,
' writes each reading into the active grid row and the chart and moves to the next row, appending
' a row once every row is filled. FormInitialize must run before any button is used, and closing
' offers to save the readings.
Imports System.ComponentModel
Imports System.Threading
Imports System.Math
Imports belmemex.util
Imports belmemex.util.Spreads
Imports System.Windows.Forms.LinkLabel
Imports C1.Win.C1Chart
Imports Util
Imports FarPoint.Win.Spread.CellType

Namespace belmemex.mce
    Partial Public Class BarToBarTestForm
        Implements ZenroLin.Simplified.IFormStackable

        ''' <summary>
        ''' Declared without a type, so these are Object fields; calls made through _charting are
        ''' late-bound and resolved at run time.
        ''' </summary>
        Private TestSelection
        Private _assetManager
        Private _charting
        Private _openFormData As OpenFormData
        Private _assetSiteId As String
        Private _assetUUID As String
        Private _assetName As String
        Private _severityName As String
        Private _HealthLevelID As Integer
        Private _belmemexAssetSectionName As String
        Private _belmemexTechClassName As String
        Private _agentName As String
        Private _assetLocation As String
        Private _baselineDateTime As String
        Private _testDataTemplate As DataSet
        ''' <summary>
        ''' UTC start time of this test, formatted by General.convertTestDateTime for the test type
        ''' and exposed through BarGMTDateTime.
        ''' </summary>
        Private _gmtDateTime As String
        Private _displayDateTime As String
        Private _isBaseline As Boolean
        Private _belmemexAssetSectionId As Integer
        Private _testTypeId As Integer

#Region "    Test Methode "

        ''' <summary>
        ''' Obtained in FormInitialize from the "MCERunNet" component; every tester call in this
        ''' form goes through it, so FormInitialize has to run first.
        ''' </summary>
        Private MCERun As ZenroLin.IMCERun

        Dim ExecutionStatus As Integer
        ''' <summary>
        ''' Passed to CaptureBarToBarResPhToPh in GetResistance12 on the worker thread. The
        ''' ReadingResistance and UpdatingResistance branches of ProgressChanged read it on the UI
        ''' thread, so it carries each reading from the worker to the grid.
        ''' </summary>
        Dim ResisPH12 As Single
        ''' <summary>
        ''' Shared by the resistance capture and GetLeadCheck; GetLeadCheck reads it right after
        ''' ContinuityCheck to decide whether a lead counts as connected.
        ''' </summary>
        Dim DataQuality As Short
        Dim MessageText As String = ""
        Private DoubleSpeak As Integer = 0

        Private _isPaused As Boolean
        Private _autoTest As Boolean
        ''' <summary>
        ''' Filled by ClsUtil.GetCalValues only when UI.isMSeries is False.
        ''' </summary>
        Private _calValue() As Single
        ''' <summary>
        ''' _testValues and _tested are parallel arrays indexed by grid row minus one, because row 0
        ''' is the heading. FillOutDataGrid sizes both to _barCount, AddRowToDataGrid grows both by
        ''' one, and SaveBARTest receives both.
        ''' </summary>
        Private _testValues() As Single
        Private _tested() As Boolean
        ''' <summary>
        ''' Recounted from _tested after every reading. While it is zero, ButtonTest_Click and
        ''' RunTest perform their first-start steps; once it is above zero, closing offers a save.
        ''' </summary>
        Private _testsCompleted As Integer
        Private _testSelected As Integer
        Private _inTest As Boolean
        ''' <summary>
        ''' Set to 0.01 in FormInitialize and passed to every resistance capture.
        ''' </summary>
        Private _scaleFactor As Single
        Private _actualScale As String
        Private _initialScale As String
        Private _unitID As Integer
        ''' <summary>
        ''' Grid row of the bar under test. Row 0 is the heading, so bar n sits in row n.
        ''' _previousRow is only used by HighLightRow to clear the old highlight.
        ''' </summary>
        Private _testRow As Integer
        Private _previousRow As Integer
        ''' <summary>
        ''' Index of the last data row, which equals the current bar count; row movement and storing
        ''' never go past it.
        ''' </summary>
        Private _maxRow As Integer
        ''' <summary>
        ''' Offset between the two bars of each pair; row n is labelled "n to n + span". The
        ''' span-entry handlers clamp it to 0..2500.
        ''' </summary>
        Private _spanValue As Integer
        ''' <summary>
        ''' Number of bar rows, starting at 1000 and growing by one each time AddRowToDataGrid runs.
        ''' _inputBar keeps the starting count so ContinueTest can tell the first extension from
        ''' later ones.
        ''' </summary>
        Private _barCount As Integer
        Private _inputBar As Integer
        ''' <summary>
        ''' Set by ButtonExit_Click and CloseFormStackable. ButtonTest_Click closes the form when it
        ''' sees it, and TestStartError returns early once it is set.
        ''' </summary>
        Private _testEnded As Boolean
        Private _leadUp As Boolean
        ''' <summary>
        ''' Chart group indices; only the primary group receives test points here.
        ''' </summary>
        Private _chGroup_Prm As Byte = 0
        Private _chGroup_Sec As Byte = 1
        Private _m_as_db_site As String
        Private _m_as_db_id As String
        Private _m_as_type_code As String
        Private _cLine As C1.Win.C1Chart.ChartDataSeries
        Private _cLineVerticle_Ind As C1.Win.C1Chart.ChartDataSeries
        Private _testLocID As Integer
        Private _testName As String
        Private SeverityColor As Integer
        Private _m_dsChart As DataSet
        Private _testAndContinue As Boolean
        ''' <summary>
        ''' Shown in the lead-check status label by ProgressChanged. GetLeadCheck declares a local
        ''' constant with the same name, which hides this field inside that function.
        ''' </summary>
        Public LeadCheckImpedance As Single
        ''' <summary>
        ''' Set by the worker just before a ReportProgress call. Progress reports are delivered
        ''' later on the UI thread, so the handler shows whatever text the field holds at that
        ''' moment.
        ''' </summary>
        Public ProgressMessage As String = ""
        Private _gridNamePlate As FarPoint.Win.Spread.FpSpread
        Public RecognizedCommand As eRecognizedCommand
        Public RecognizedCommandText As String = ""
        ''' <summary>
        ''' Cleared by TestStartError when the tester could not be started.
        ''' </summary>
        Private _logTestCompleted As Boolean = True

        ''' <summary>
        ''' Supplies UI, Pdo and Location through the accessors below; set once by the constructor.
        ''' </summary>
        Private references As ReferenceObjects
        Private testSetup As ZenroLin.Mce.Test.BarToBarTestSetup

#End Region

#Region "  Accessors "

        ''' <summary>
        ''' Untyped, so every member used through UI is resolved late at run time.
        ''' </summary>
        Private ReadOnly Property UI()
            Get
                Return references.UI
            End Get
        End Property

        Private ReadOnly Property AssemblyLocation() As String
            Get
                Return references.Location
            End Get
        End Property

        Private ReadOnly Property pdo()
            Get
                Return references.Pdo
            End Get
        End Property

#End Region

#Region "  Enumerators "

        Public Enum eLeadCheckProcedure
            SingleLead
            DoubleLeads
            WalkingLeads
            SpeechRecognition
            LeadThreeCheck
        End Enum

        Public Enum eCaptureStatus
            NoResponse
            Complete
            TerminatedByUser
            TerminatedByApplication
        End Enum

        ''' <summary>
        ''' Payload sent as UserState with CheckingLeadConnections. In ProgressChanged, LeadNumber 1
        ''' updates lblLead1 and any other number updates lblLead2.
        ''' </summary>
        Private Class LeadCheckStatus
            Public LeadNumber As Integer
            Public ForeColor As Color
            Public Text As String

            Public Sub New(leadNumber As Integer, color As Color, text As String)
                Me.LeadNumber = leadNumber
                Me.ForeColor = color
                Me.Text = text
            End Sub
        End Class
        ''' <summary>
        ''' Values are sent as the ProgressPercentage argument of ReportProgress and are not
        ''' percentages; ProgressChanged branches on them to choose the UI update.
        ''' </summary>
        Public Enum eReportProgress
            MoveToPreviousLine
            MoveToNextLine
            LeadCheckDisconnect
            LeadCheckImpedance
            ReadingResistance
            UpdatingResistance
            CheckingLeadConnections
        End Enum

        ''' <summary>
        ''' Capture mode passed to CaptureBarToBarResPhToPh; this form only ever passes
        ''' FirstBarToBarResistance.
        ''' </summary>
        Public Enum eResistanceMode
            MceResistance
            FirstBarToBarResistance
            BarToBarResistance
        End Enum

        ''' <summary>
        ''' Numbering starts at 1. GetLeadCheck treats only Good (2) as a connected lead.
        ''' </summary>
        Public Enum eDataQuality
            Undetermined = 1
            Good = 2
            UnderReview = 3
            Bad = 4
        End Enum

        Public Enum eRecognizedCommand
            NoCommmand 'Not used
            ReadFirstResistance 'Always start off with this
            ReadResistance 'Read the resistance with V3
            MoveToPreviousLine 'Use to go to previous test
            MoveToNextLine 'Use to go to next test
        End Enum

#End Region

#Region "   Public Properties "
        Public ReadOnly Property BarAssetSiteId As String
            Get
                Return _assetSiteId
            End Get
        End Property

        Public ReadOnly Property BarAssetUUID As String
            Get
                Return _assetUUID
            End Get
        End Property

        Public ReadOnly Property BarGMTDateTime As String
            Get
                Return _gmtDateTime
            End Get
        End Property

        Public ReadOnly Property BarBelmemexAssetSectionId As Integer
            Get
                Return _belmemexAssetSectionId
            End Get
        End Property

        Public ReadOnly Property BarBelmemexTechClassName As String
            Get
                Return _belmemexTechClassName
            End Get
        End Property
        ''' <summary>
        ''' Returns the constant 1 whatever asset or test is selected.
        ''' </summary>
        Public ReadOnly Property BarBelmemexTechClassId As Integer
            Get
                Return 1
            End Get
        End Property

        Public ReadOnly Property BarTestTypeId As Integer
            Get
                Return _testTypeId
            End Get
        End Property

        Public ReadOnly Property BarUnitID As Integer
            Get
                Return _unitID
            End Get
        End Property

        Public ReadOnly Property BarIsBaseline As Boolean
            Get
                Return _isBaseline
            End Get
        End Property

        Public ReadOnly Property BarAgentName As String
            Get
                Return _agentName
            End Get
        End Property

        Public ReadOnly Property BarSpanValue As Integer
            Get
                Return _spanValue
            End Get
        End Property

        ''' <summary>
        ''' Taken from the first matching row of q_belmemex_ts_test_locations_by_asset_id in
        ''' FormInitialize.
        ''' </summary>
        Public ReadOnly Property GetTestLocID As Integer
            Get
                Return _testLocID
            End Get
        End Property

#End Region

#Region "   Test Initialization "


        '   Form initialization and test
        Public Sub New(ByRef referenceObject As ReferenceObjects, testSetup As ZenroLin.Mce.Test.BarToBarTestSetup)

            ' Only the references are stored here. The grid, tester, span and asset fields are
            ' filled by FormInitialize, which the caller must invoke before the form is used.
            references = referenceObject
            Me.testSetup = testSetup
            'This call is required by the Windows Form Designer.
            InitializeComponent()
            'Add any initialization after the InitializeComponent() call.

        End Sub

        ''' <summary>
        ''' Runs on every way the form closes, including ButtonTest_Click, ButtonExit_Click and
        ''' CloseFormStackable, so FinishTest always ends the tester session.
        ''' </summary>
        Private Sub BarToBarTest_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

            MCERun.FinishTest()
        End Sub

        Private Sub ButtonPractice_Click(sender As Object, e As EventArgs) Handles ButtonPractice.Click

            ' The caption always names the opposite action. When leads are up the button reads
            ' "Lower Leads", and when they are down it reads "Raise Leads".
            If _leadUp Then
                _leadUp = False
                ButtonPractice.Text = MultiLang.Translate("Raise Leads")
            Else
                _leadUp = True
                ButtonPractice.Text = MultiLang.Translate("Lower Leads")
            End If

        End Sub

        Private Sub ButtonTest_Click(sender As Object, e As EventArgs) Handles ButtonTest.Click


            Try
                ' Pause becomes available again once RunTest has powered up the tester, and Test
                ' becomes available again through TestStartError. The span button is locked
                ' because the row labels depend on the span.
                ButtonTest.Enabled = False
                ButtonPause.Enabled = False
                ButtonNewSpan.Enabled = False

                ' Only on the first press: show the practice notice, swap the editable span box
                ' for its read-only label, and start the charts.
                If _testsCompleted = 0 Then

                    If UI.ActiveSelection.isPractice Then
                        Dim msg As String = MultiLang.Translate("Simulated data will be captured in practice mode.")
                        Dim title As String = MultiLang.Translate("Practice Mode")
                        MsgBox(msg, , title)
                    End If
                    txtValSpan.Enabled = False
                    lblValSpan.Visible = True
                    txtValSpan.Visible = False
                    StartUpCharts()

                End If
                ' RunTest returns as soon as the worker is started. _testEnded is True here only
                ' if an exit path already ran, in which case the form is closed and disposed.
                RunTest()
                If _testEnded Then
                    Me.Close()
                    Me.Dispose()
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Error caught inside ButtonTest_Click of bar to bar test for MSeries")
            End Try

        End Sub

        Private Sub ButtonPause_Click(sender As Object, e As EventArgs) Handles ButtonPause.Click
            Dim executionType As Short

            ' The button caption is the only pause state, so the comparisons depend on
            ' MultiLang.Translate returning the same text each time.
            If ButtonPause.Text = MultiLang.Translate("Pause") Then
                ButtonPause.Text = MultiLang.Translate("Run")
                ' CancelAsync only raises a flag that the worker polls. Pumping messages until
                ' IsBusy clears lets the queued ProgressChanged and RunWorkerCompleted handlers
                ' run, and the latter powers the tester down.
                BackgroundWorker1.CancelAsync()
                While BackgroundWorker1.IsBusy
                    Application.DoEvents()
                End While

            ElseIf ButtonPause.Text = MultiLang.Translate("Run") Then

                ' The worker restarts only when power-on reports Complete; any other status leaves
                ' the button on "Run" and asks the user to check the connection.
                If MCERun.MCEPowerOn(ClsSerial.eConnectionStatus.Commit, executionType, AssemblyLocation, UI.ActiveSelection.isPractice) = ClsSerial.eReturnStatus.Complete Then
                    ButtonPause.Text = MultiLang.Translate("Pause")

                    BackgroundWorker1.RunWorkerAsync()
                Else
                    InformUser.CheckTesterConnection(MessageBoxButtons.OK)
                End If

            End If

        End Sub

        Private Sub ButtonNewSpan_Click(sender As Object, e As EventArgs) Handles ButtonNewSpan.Click

            Dim newSpan As Single
            Try
                ' A non-numeric entry makes the conversion throw; the box is then reset to the
                ' current span and nothing changes.
                newSpan = CType(txtValSpan.Text, Single)
            Catch ex As Exception
                Dim msg As String = MultiLang.Translate("Please enter a valid number.")
                MsgBox(msg, , MultiLang.Translate("RIC Test"))
                txtValSpan.Text = _spanValue
                Return
            End Try

            'validate
            If newSpan < 0.0F Then
                newSpan = 0.0F
            ElseIf newSpan > 2500.0F Then
                newSpan = 2500.0F
            End If

            'see if something changed
            If _spanValue = newSpan Then
                Return
            End If
            'we have a new span set it up
            _spanValue = newSpan
            FillOutDataGrid()
            lblValSpan.Text = _spanValue

        End Sub

        Private Sub ButtonExit_Click(sender As Object, e As EventArgs)
            ' The worker is stopped first, so no reading can arrive while the save prompt is open.
            BackgroundWorker1.CancelAsync()
            While BackgroundWorker1.IsBusy
                Application.DoEvents()
            End While

            If _testsCompleted > 0 Then
                Dim saveMceData As ClsSaveMCEData
                Dim result As DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                ' Cancel returns with the form still open and the worker stopped; No skips the
                ' save but still closes the port and the form.
                If result = Windows.Forms.DialogResult.Cancel Then
                    Return
                ElseIf result = Windows.Forms.DialogResult.Yes Then
                    saveMceData = New ClsSaveMCEData(references)
                    Me.Cursor = Cursors.WaitCursor
                    saveMceData.setParentForm = Me
                    ' Passes the whole arrays together with the count of tested rows.
                    Dim testsaved As Boolean = saveMceData.SaveBARTest(_testValues, _tested, _testsCompleted)
                    Me.Cursor = Cursors.Default
                    If testsaved = True Then
                        MessageBox.Show(Me, MultiLang.Translate("Save Completed"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        saveMceData.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                    Else
                        MsgBox("Test Save Failed", MsgBoxStyle.OkOnly, "Save Test Data")
                        MessageBox.Show(Me, MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
                ' The port is closed only when readings exist.
                MCERun.CloseCommport(UI.ActiveSelection.isPractice)
            End If

            _testEnded = True
            Me.Close()
        End Sub

        ''' <summary>
        ''' Does the same as ButtonNewSpan_Click when Enter is released in the span box; every other
        ''' key returns at once.
        ''' </summary>
        Private Sub txtValSpan_ReturnIndexChanged(sender As Object, e As KeyEventArgs) Handles txtValSpan.KeyUp
            If e.KeyCode <> Keys.Enter Then
                Return
            End If
            Dim newSpan As Single
            Try
                newSpan = CType(txtValSpan.Text, Single)
            Catch ex As Exception
                Dim msg As String = MultiLang.Translate("Please enter a valid number.")
                MsgBox(msg, , MultiLang.Translate("RIC Test"))
                txtValSpan.Text = _spanValue
                Return
            End Try

            'validate
            If newSpan < 0.0F Then
                newSpan = 0.0F
            ElseIf newSpan > 2500.0F Then
                newSpan = 2500.0F
            End If
            'see if something changed
            If _spanValue = newSpan Then
                Return
            End If
            'we have a new span set it up
            _spanValue = newSpan
            FillOutDataGrid()
            lblValSpan.Text = _spanValue
        End Sub

#End Region

#Region "   Test Initialization Methods "

        ''' <summary>
        ''' Must run after construction and before any button is used. Any exception, such as a
        ''' missing setup row or a failed power-up, leaves the form open with Test disabled.
        ''' </summary>
        Public Sub FormInitialize()

            Try

                'M Series
                Dim mceObject = UI.getcomponentref("MCERunNet")
                ' Both the local variable and MCERun receive the same component; MCERun is the one
                ' used from here on.
                MCERun = UI.getcomponentref("MCERunNet")

                ' The grid is read-only; cells are filled only by code.
                Spreads.defaultGridSetup(DataGrid, FarPoint.Win.Spread.OperationMode.[ReadOnly])

                '  Get references to external instances...
                _assetManager = UI.getComponentRef("AssetManager")

                Me.CenterToParent()

                ' Initialize Variables
                _testsCompleted = 0

                _previousRow = 0
                _testRow = 0
                _isPaused = False
                _autoTest = True
                _testEnded = False


                ' Open query for asset info

                _assetSiteId = UI.activeSelection.asset.asset_org_site
                _assetUUID = UI.activeSelection.asset.asset_UUID
                _agentName = UI.activeSelection.agent.agent_name
                _assetLocation = UI.activeSelection.asset.asset_location
                _belmemexAssetSectionName = UI.activeSelection.test.belmemex_as_sect_name
                _belmemexTechClassName = UI.activeSelection.test.belmemex_class_name
                _belmemexAssetSectionId = UI.activeSelection.test.belmemex_as_sect_id
                _testTypeId = UI.activeSelection.test.test_type_id
                _severityName = UI.activeSelection.asset.belmemex_health_name
                _HealthLevelID = UI.activeSelection.asset.lc_health_level_id
                Me.SeverityColor = General.convertRGBStringToInteger(UI.activeSelection.asset.lc_color_code)
                _testName = UI.activeSelection.test.test_name
                _assetName = UI.activeSelection.asset.name

                ' The span is the data_value of the first setup row with this section, this test
                ' type and ts_nc_id '20'. If no such row exists, the (0) index throws and the
                ' catch below disables Test.
                _spanValue = CType(testSetup.TestSetupDS.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id = '20'")(0).Item("data_value"), Integer)
                lblValSpan.Text = _spanValue
                txtValSpan.Text = _spanValue

                _m_as_db_id = UI.activeSelection.asset.as_db_id
                _m_as_db_site = UI.activeSelection.asset.as_db_site
                _m_as_type_code = UI.activeSelection.asset.as_type_code

                ' Local time is converted to UTC once, and both the title time and the stored test
                ' time come from that single value.
                Dim dtLocal As Date = Now
                Dim dtGMT As Date = dtLocal.ToUniversalTime
                _displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(dtGMT)
                _gmtDateTime = General.convertTestDateTime(dtGMT, _testTypeId)
                Me.Text = MultiLang.TranslateFormat("Bar To Bar Test ({0} - {1})", _assetName, _displayDateTime)


                lblValMotSect.Text = _belmemexAssetSectionName

                ' Populate Nameplate (asset info)
                Dim dsNamePlate As DataSet = pdo.getBelmeMexAssetSummaryList(_assetSiteId, _assetUUID)
                Dim pnl As Panel = CreateNamePlatePanel(UI, dsNamePlate, True, False, True, Nothing, True, Nothing)
                ' Assumes the first control on the nameplate panel is the spread grid.
                _gridNamePlate = pnl.Controls(0)
                PanelNamePlate.Controls.Add(pnl)
                pnl.Dock = DockStyle.Fill

                _charting = UI.getComponentRef("Charting")

                _charting.GraphBarToBar_InitTest(Chart, _chGroup_Prm)

                'The simulator doesn't have a 12 position
                'get cal values, test gateway if asset is on tester
                If (Not UI.isMSeries) Then
                    ClsUtil.GetCalValues(AssemblyLocation, _calValue, UI.ActiveSelection.hardWare.ZNumber)
                End If

                _scaleFactor = 0.01

                ' The grid starts with 1000 bar rows. _inputBar keeps this count so ContinueTest
                ' can recognise the first extension.
                _barCount = 1000
                _inputBar = _barCount
                _testAndContinue = False

                If UI.ActiveSelection.isPractice Then
                    ButtonPractice.Enabled = True
                    ButtonPractice.Visible = True
                    chkTestAndContinue.Enabled = True
                    chkTestAndContinue.Visible = True
                    _leadUp = True
                End If

                ' The rows must exist before HighLightRow runs. With _previousRow and _testRow
                ' both 0, it clears row 1 and then highlights row 1.
                FillOutDataGrid()
                HighLightRow()

                Dim dRows() As DataRow
                dRows = testSetup.TestSetupDS.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & _testTypeId & "' and belmemex_as_sect_id = '" & _belmemexAssetSectionId & "'")
                ' Throws if no test location matches, which the catch turns into a disabled Test
                ' button.
                _testLocID = dRows(0)("test_loc_item_id")

                ' This is a shared setting, so it turns off the cross-thread check for every
                ' control in the process, not just this form.
                Control.CheckForIllegalCrossThreadCalls = False

                ' A failed power-up is turned into an exception so it takes the same error path as
                ' other setup failures.
                Dim failed As Boolean = MCERun.MCEPowerUp("", UI.activeselection.IsPractice) <> ClsSerial.eReturnStatus.Complete
                If failed Then
                    Throw New Exception("MCE Power Up Failed.")
                End If

            Catch ex As Exception

                ' Test stays disabled, so no test can start on a form that failed setup.
                ButtonTest.Enabled = False

                MessageBox.Show(MultiLang.Translate("Error initializing form"), MultiLang.Translate("Bar To Bar Test"), MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try

        End Sub

        ''' <summary>
        ''' All tester work happens only while _testsCompleted is 0. Later calls just disable the
        ''' close box and the Test button, and resuming is done with Pause/Run.
        ''' </summary>
        Public Sub RunTest()

            Dim powerUpStatus As Integer
            ClsUtil.DisableX(Me)
            ButtonTest.Enabled = False
            _inTest = True

            Try
                If _testsCompleted = 0 Then
                    MCERun.setUiRef(UI)
                    ' The test session is opened before the serial port is powered up.
                    MCERun.StartTest(AssemblyLocation, _assetUUID, UI.ActiveSelection.test.test_name, _assetName, "", "", "")
                    'Connect to Serial Port
                    powerUpStatus = MCERun.MCEPowerUp(AssemblyLocation, UI.ActiveSelection.isPractice)
                    ' Abort means the user cancelled power-up; any other non-Complete status is
                    ' treated as a connection problem. Both paths go to TestStartError, which
                    ' powers down while no readings exist.
                    If powerUpStatus = ClsSerial.eReturnStatus.Abort Then
                        TestStartError(MultiLang.Translate("'MCE Power On' cancelled by User."))
                        Return
                    ElseIf powerUpStatus <> ClsSerial.eReturnStatus.Complete Then
                        InformUser.CheckTesterConnection(MessageBoxButtons.OK)
                        TestStartError()
                        Return
                    End If

                    ButtonTest.Enabled = False
                    ButtonPause.Enabled = True
                    lblTestProgress.Text = "Checking Leads"

                    ' Only the field is reset. The UpdatingResistance branch stores readings by
                    ' the grid's active row index, not by _testRow.
                    _testRow = 0
                    BackgroundWorker1.RunWorkerAsync()  'Run the background worker, this calls the BackgroundWorker1_DoWork routine for the continuity!
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "Error in RunTest()")
                Throw ex
            End Try

        End Sub

        ''' <summary>
        ''' Grid rows are offset by one for the heading. The previous row is painted white before
        ''' the current row is highlighted; for example, moving from bar 3 to bar 4 whitens row 4
        ''' and then highlights row 5.
        ''' </summary>
        Private Sub HighLightRow()
            Dim spread As FarPoint.Win.Spread.SheetView = DataGrid.ActiveSheet
            spread.ActiveRowIndex = _previousRow + 1
            spread.ActiveRow.BackColor = Color.White
            spread.ActiveRowIndex = _testRow + 1
            spread.ActiveRow.BackColor = Color.LightSteelBlue
            _previousRow = _testRow

        End Sub

        Private Sub TestStartError(Optional message As String = Nothing)
            ' Once the test has ended, the form is closing and no message is shown.
            If _testEnded = True Then
                Return
            End If
            ' The integer is used as a condition, so power-down happens only when no reading has
            ' been completed (value 0).
            If _testsCompleted Then
            Else
                Dim nRetcode As Integer
                nRetcode = MCERun.MCEPowerDown(AssemblyLocation, UI.ActiveSelection.isPractice)
            End If

            ' In Visual Basic, comparing a string with Nothing treats Nothing as empty, so an
            ' empty message also takes the Else branch.
            If message <> Nothing Then
                lblTestProgress.Text = message
                MessageBox.Show(message, MultiLang.Translate(message), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                lblTestProgress.Text = MultiLang.Translate("Could not communicate with tester")
            End If
            InformUser.CheckTesterConnection(MessageBoxButtons.OK)
            ' Restores the buttons so the user can try Test again.
            ButtonPause.Enabled = False
            ButtonTest.Enabled = True
            _logTestCompleted = False
        End Sub

        ' Sub to fill out the datagrid
        Private Sub FillOutDataGrid()

            ' Resizes the sheet to _barCount data rows plus the heading row, removing or adding
            ' one row at a time. For example, 1000 bars give 1001 rows.
            Dim num2 As Integer = _barCount
            Dim spRowCt As Integer = DataGrid.ActiveSheet.RowCount         ' Datagrid rowcount
            Dim ctr As Integer = num2         ' Total number of bars to test

            If spRowCt > ctr + 1 Then ' Need to delete row(s) that exceed number of bars to test (+1 for heading row)
                While DataGrid.ActiveSheet.RowCount > ctr + 1
                    spRowCt = DataGrid.ActiveSheet.RowCount
                    DataGrid.ActiveSheet.RemoveRows(spRowCt - 1, 1)
                End While
            ElseIf spRowCt < ctr + 1 Then ' Need to add row(s) that exceed number of bars to test (+1 for heading row)
                While DataGrid.ActiveSheet.RowCount < ctr + 1
                    spRowCt = DataGrid.ActiveSheet.RowCount
                    DataGrid.ActiveSheet.AddRows(spRowCt, 1)
                End While
            End If

            ' ReDim without Preserve discards any earlier flags and readings, so a span change
            ' starts the capture over.
            ReDim _tested(ctr - 1)

            Dim ctr1, ctr2, ctr3 As Integer
            Dim rowData As String
            For ctr1 = 0 To ctr - 1

                ctr2 = ctr1 + 1                     ' Row counter to account for heading row
                ' Labels pair each bar with the bar one span further on. With span 5, row 1 reads
                ' "1 to 6" and row 1000 reads "1000 to 1005".
                ctr3 = ctr1 + 1 + _spanValue             ' Bar Number + Span

                rowData = MultiLang.TranslateFormat("{0} to {1}", ctr2.ToString, ctr3.ToString)
                DataGrid.ActiveSheet.Cells(ctr1 + 1, 0).Text = rowData
                _tested(ctr1) = False
            Next
            DataGrid.ShowCell(0, 0, 0, 0, FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)

            ReDim _testValues(ctr - 1)  ' Set size of test value array
            ' The last data row index equals the bar count because row 0 is the heading.
            _maxRow = ctr               ' Set test end row

        End Sub

        Private Sub cboScale_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboScale.SelectedIndexChanged

            _charting.ChartZoom(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroup_Prm), cboScale.SelectedIndex, GraphSlider)

        End Sub

        Private Sub GraphSlider_ValueChanged(sender As Object, e As EventArgs) Handles GraphSlider.ValueChanged

            _charting.SliderScroll(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroup_Prm), GraphSlider)

        End Sub

        Private Sub txtValSpan_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtValSpan.KeyPress
            ' Setting Handled to True drops the key, so only characters that
            ' TextBox_ComboBox_NumbersOnly accepts reach the span box.
            e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, 0)
        End Sub

        Private Sub chkTestAndContinue_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkTestAndContinue.CheckedChanged
            ' While test-and-continue is on, the practice lead toggle is locked.
            If chkTestAndContinue.Checked Then
                ButtonPractice.Enabled = False
                _testAndContinue = True
            Else
                ButtonPractice.Enabled = True
                _testAndContinue = False
            End If
        End Sub

        Private Sub lblTestProgress_TextChanged(sender As System.Object, e As System.EventArgs) Handles lblTestProgress.TextChanged
            ' Repaints and pumps messages on every status change, so new text shows even while the
            ' UI thread is busy in a loop.
            Me.Update()
            Application.DoEvents()
        End Sub

#End Region

#Region "   Testing Routines "


        ' Background worker to perform test functions and call database
        Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork

            ' Runs on a thread-pool thread. Each pass blocks in LeadCheck12 until both leads
            ' connect, takes one reading, reports it, and waits one second. The loop ends when
            ' LeadCheck12 returns False on cancellation or error, or when cancellation is seen
            ' after a reading.
            Try
                Dim i As Long = 0
                MCERun.ComboBoxGreenOn(UI.ActiveSelection.isPractice)
                MCERun.ComboBoxRedOff(UI.ActiveSelection.isPractice)

                ' If the leads stay connected, LeadCheck12 returns True at once, so readings
                ' follow about one second apart and each one fills the next row.
                While LeadCheck12()
                    GetResistance12()
                    BackgroundWorker1.ReportProgress(eReportProgress.LeadCheckDisconnect)
                    MCERun.ComboBoxGreenOn(True)
                    MCERun.ComboBoxRedOff(False)
                    If BackgroundWorker1.CancellationPending Then
                        Exit While
                    Else
                        Thread.Sleep(1000)
                    End If
                    i += 1
                    If BackgroundWorker1.CancellationPending Then
                        Exit While
                    End If
                End While
                ' After the loop ends, both lead labels are reset to "-" in black.
                BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(1, Color.Black, MultiLang.Translate("-")))
                BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(2, Color.Black, MultiLang.Translate("-")))

            Catch ex As Exception
                Debug.DisplayError(ex, "")
                MsgBox(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Takes one reading into ResisPH12 and posts UpdatingResistance so the UI thread stores
        ''' it. The indicator is switched to red during the capture and back to green afterwards.
        ''' </summary>
        Private Function GetResistance12() As Boolean

            Try
                'Bypass the problems between the M touch screens and the other touch screens
                MCERun.ComboBoxGreenOff(False)
                MCERun.ComboBoxRedOn(False)

                ProgressMessage = MultiLang.Translate("Reading Bar To Bar Resistance")
                ' Posted before the capture starts, so the value shown with this status is
                ' whatever ResisPH12 holds when the UI thread handles the report.
                BackgroundWorker1.ReportProgress(eReportProgress.ReadingResistance)
                MCERun.CaptureBarToBarResPhToPh(eResistanceMode.FirstBarToBarResistance, 12, _scaleFactor, _initialScale, _actualScale, ResisPH12, DataQuality, AssemblyLocation, MessageText, UI.ActiveSelection.isPractice)

                ' Because progress is delivered asynchronously, the worker may already be checking
                ' leads again before the UI thread writes this reading to the grid.
                BackgroundWorker1.ReportProgress(eReportProgress.UpdatingResistance)
                MCERun.ComboBoxRedOff(UI.ActiveSelection.isPractice)
                MCERun.ComboBoxGreenOn(UI.ActiveSelection.isPractice)

            Catch ex As Exception
                Me.Cursor = Cursors.Default
                Debug.DisplayError(ex, "")
            End Try
            ' Always returns False; DoWork ignores the result.
            Return False
        End Function

        ''' <summary>
        ''' Polls both leads with no delay between passes. It returns True only when both leads read
        ''' connected in the same pass, and False on cancellation or any exception.
        ''' </summary>
        Private Function LeadCheck12() As Boolean
            Dim Connection1 As Boolean
            Dim Connection2 As Boolean
            Try
                While True
                    MCERun.MagneticDischargeOn = True
                    ' Cancellation is checked before and after the two continuity checks, so a
                    ' pause takes effect within one pass.
                    If BackgroundWorker1.CancellationPending Then
                        Return False
                    End If

                    ProgressMessage = MultiLang.Translate("Move leads now - Checking for leads 1 and 2 connection")

                    BackgroundWorker1.ReportProgress(eReportProgress.LeadCheckImpedance)
                    Connection1 = GetLeadCheck(1, 1)
                    If Connection1 Then
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(1, Color.Green, MultiLang.Translate("Lead 1 Connected")))
                    Else
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(1, Color.Red, MultiLang.Translate("Lead 1 Disconnected")))
                    End If
                    Application.DoEvents()
                    Connection2 = GetLeadCheck(2, 2)
                    If Connection2 Then
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(2, Color.Green, MultiLang.Translate("Lead 2 Connected")))
                    Else
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(2, Color.Red, MultiLang.Translate("Lead 2 Disconnected")))
                    End If
                    Application.DoEvents()
                    If BackgroundWorker1.CancellationPending Then
                        Return False
                    End If

                    ' If one lead is connected and the other is not, the loop checks both leads
                    ' again.
                    If Connection1 And Connection2 Then
                        Return True
                    End If
                End While


            Catch ex As Exception
                Me.Cursor = Cursors.Default
                Debug.DisplayError(ex, "")

            End Try
            Return False
        End Function

        ''' <summary>
        ''' Same polling as LeadCheck12, reversed: it returns True only when both leads read
        ''' disconnected in the same pass, and False on cancellation or error.
        ''' </summary>
        Private Function LeadsAreDisconnected() As Boolean
            Dim Connection1 As Boolean
            Dim Connection2 As Boolean
            Try
                While True
                    MCERun.MagneticDischargeOn = True
                    If BackgroundWorker1.CancellationPending Then
                        Return False
                    End If
                    ProgressMessage = MultiLang.Translate("Waiting for Lead 1 & 2 Disconnect")
                    BackgroundWorker1.ReportProgress(eReportProgress.LeadCheckImpedance)
                    Connection1 = GetLeadCheck(1, 1)
                    If Connection1 Then
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(1, Color.Green, MultiLang.Translate("Lead 1 Connected")))
                    Else
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(1, Color.Red, MultiLang.Translate("Lead 1 Disconnected")))
                    End If
                    Application.DoEvents()
                    Connection2 = GetLeadCheck(2, 2)
                    If Connection2 Then
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(2, Color.Green, MultiLang.Translate("Lead 2 Connected")))
                    Else
                        BackgroundWorker1.ReportProgress(eReportProgress.CheckingLeadConnections, New LeadCheckStatus(2, Color.Red, MultiLang.Translate("Lead 2 Disconnected")))
                    End If

                    Application.DoEvents()
                    If BackgroundWorker1.CancellationPending Then
                        Return False
                    End If

                    'Continue if no leads plugged in
                    If (Not Connection1 And Not Connection2) Then
                        Return True
                    End If
                End While
            Catch ex As Exception
                Me.Cursor = Cursors.Default
                Debug.DisplayError(ex, "")
            End Try
            Return False
        End Function

        ''' <summary>
        ''' A lead counts as connected only when ContinuityCheck returns Run and the shared
        ''' DataQuality field then holds Good. Any other status, or any exception, gives False.
        ''' </summary>
        Private Function GetLeadCheck(LeadCheckMode As Short, LeadNumber As Short) As Boolean

            ' This local constant is the value passed to ContinuityCheck; it is not the public
            ' field with the same name.
            Const LeadCheckImpedance As Single = 2
            Dim Impedance As Single
            Dim status As Integer

            Try
                status = MCERun.ContinuityCheck(LeadNumber, LeadCheckImpedance, Impedance, DataQuality, "", MessageText, False)

                If status = ClsSerial.eExecutionStatus.Run Then
                    If DataQuality = eDataQuality.Good Then
                        Return True
                    End If
                End If
            Catch ex As Exception
                Return False
            End Try
            Return False

        End Function

        ' Display status message and run process
        Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

            ' BackgroundWorker raises this event on the UI thread that started the worker, so
            ' grid, chart and label updates happen here. The ProgressPercentage value is an
            ' eReportProgress code.
            Try
                If e.ProgressPercentage = eReportProgress.MoveToPreviousLine Then
                    ' Stops at row 1 so the heading row never becomes the row under test; for
                    ' example, active row 5 moves to 4.
                    If DataGrid.ActiveSheet.ActiveRowIndex > 1 Then
                        _testRow = DataGrid.ActiveSheet.ActiveRowIndex    ' Get current row and bar number
                        DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White     ' Change row back to white
                        _testRow -= 1           ' Decrement down to show next row being tested
                        DataGrid.ActiveSheet.ActiveRowIndex = _testRow
                        DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
                    End If

                ElseIf e.ProgressPercentage = eReportProgress.MoveToNextLine Then
                    ' Stops at _maxRow, so moving forward on the last row does nothing.
                    If DataGrid.ActiveSheet.ActiveRowIndex < _maxRow Then
                        _testRow = DataGrid.ActiveSheet.ActiveRowIndex    ' Get current row and bar number
                        DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White     ' Change row back to white
                        _testRow += 1           ' Increment up to show next row being tested
                        DataGrid.ActiveSheet.ActiveRowIndex = _testRow
                        DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
                    End If
                ElseIf e.ProgressPercentage = eReportProgress.LeadCheckDisconnect Then
                    ' Green and gray distinguish the disconnect status from the lead-check status;
                    ' both show the LeadCheckImpedance field.
                    lblTestProgress.BackColor = Color.LimeGreen
                    lblTestProgress.Text = ProgressMessage
                    LeadCheckResistance.Text = LeadCheckImpedance.ToString
                ElseIf e.ProgressPercentage = eReportProgress.LeadCheckImpedance Then
                    lblTestProgress.BackColor = Color.Gray
                    lblTestProgress.Text = ProgressMessage
                    LeadCheckResistance.Text = LeadCheckImpedance.ToString
                ElseIf e.ProgressPercentage = eReportProgress.ReadingResistance Then
                    lblTestProgress.BackColor = Color.Yellow
                    lblTestProgress.Text = ProgressMessage
                    LeadCheckResistance.Text = ResisPH12
                ElseIf e.ProgressPercentage = eReportProgress.CheckingLeadConnections Then

                    Dim leadCheckStatus As LeadCheckStatus = CType(e.UserState, LeadCheckStatus)
                    If leadCheckStatus.LeadNumber = 1 Then
                        lblLead1.ForeColor = leadCheckStatus.ForeColor
                        lblLead1.Text = leadCheckStatus.Text
                    Else
                        lblLead2.ForeColor = leadCheckStatus.ForeColor
                        lblLead2.Text = leadCheckStatus.Text
                    End If
                ElseIf e.ProgressPercentage = eReportProgress.UpdatingResistance Then

                    ' Save the resistance
                    If DataGrid.ActiveSheet.ActiveRowIndex <= _maxRow Then

                        _testRow = DataGrid.ActiveSheet.ActiveRowIndex    ' Get current row and bar number
                        DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White     ' Change row back to white

                        _tested(_testRow - 1) = True
                        _testValues(_testRow - 1) = ResisPH12      ' Capture test value
                        DataGrid.ActiveSheet.Cells(_testRow, 1).Text = ClsUtil.ExponentToDecimal(_testValues(_testRow - 1))    ' Set test value

                        ' Calculate % increase if not the first bar
                        Dim pctIncrease As Double ' Percent increase value
                        ' Compares each bar with the one above it, for example 0.12 after 0.10
                        ' gives 20. The first row and a zero previous reading are skipped, which
                        ' also avoids dividing by zero.
                        If (_testRow > 1) Then

                            If _testValues(_testRow - 2) <> 0.0 Then
                                pctIncrease = ((_testValues(_testRow - 1) - _testValues(_testRow - 2)) / _testValues(_testRow - 2)) * 100
                            End If
                        End If

                        ' The chart x value is the zero-based bar index, and y is parsed back from
                        ' the grid text, so the chart shows the formatted value rather than the
                        ' raw Single.
                        _charting.GraphBarToBar_AddTestPoint(Chart, _chGroup_Prm, _testRow - 1, Val(DataGrid.ActiveSheet.Cells(_testRow, 1).Text))
                        MoveVerticleLine()

                        ' Moves to the next row but never past the last one, so on the last row
                        ' the next reading overwrites the same row.
                        DataGrid.ActiveSheet.ActiveRowIndex = Math.Min(_testRow + 1, _maxRow) ' Change to next row

                        If (_testRow + 1) <= _maxRow Then
                            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue ' Highlight row under test
                        End If

                        ' Go through array of tested bars to get count of bars tested so far
                        _testsCompleted = 0
                        For ctr = 0 To _barCount - 1
                            If _tested(ctr) = True Then
                                _testsCompleted = _testsCompleted + 1
                            End If
                        Next
                        ' Scrolls so the next row stays in view.
                        DataGrid.ShowCell(0, 0, _testRow + 1, 0, FarPoint.Win.Spread.VerticalPosition.Bottom, FarPoint.Win.Spread.HorizontalPosition.Left)

                    End If

                    ' Check if test is completed, add extra row if needed
                    If ((_testRow = _barCount) And (_testsCompleted = _barCount)) Then
                        lblTestProgress.Text = ProgressMessage
                        If ContinueTest() = False Then
                            Exit Sub
                        End If
                    End If
                End If
                Application.DoEvents()
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                MsgBox(ex.Message)
            End Try


        End Sub

        ' Display status message and run process
        Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

            ' Runs after DoWork returns, whether it stopped for a pause, a cancellation or an
            ' error. The tester is powered down each time, and Run powers it on again.
            Try
                Me.ExecutionStatus = MCERun.MCEPowerDown(AssemblyLocation, UI.ActiveSelection.isPractice)

                lblTestProgress.Text = MultiLang.Translate("Test Paused")
                lblTestProgress.BackColor = Color.White
            Catch ex As Exception
                Debug.DisplayError(ex, "")
                MsgBox(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' The end-of-recommended-test notice appears only on the first extension, while _barCount
        ''' still equals the starting count. The function always returns True, so the caller always
        ''' continues.
        ''' </summary>
        Private Function ContinueTest() As Boolean
            If _barCount = _inputBar Then
                lblTestProgress.Text = MultiLang.Translate("End of recommended test.")
            End If
            AddRowToDataGrid()
            Return True
        End Function


        Private Sub AddRowToDataGrid()
            Try
                'Correct the arrays
                ReDim Preserve _testValues(_barCount)
                ReDim Preserve _tested(_barCount)

                ' Label and index use the new count; for example, 1000 becomes 1001 and, with span
                ' 5, the new row reads "1001 to 1006".
                _barCount = _barCount + 1
                DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White
                DataGrid.ActiveSheet.AddRows(DataGrid.ActiveSheet.RowCount, 1)
                DataGrid.ActiveSheet.Cells(_barCount, 0).Text = MultiLang.TranslateFormat("{0} to {1}", _barCount.ToString, (_barCount + _spanValue).ToString)
                _tested(_barCount - 1) = False
                ' _maxRow is set to the new last row so movement and storing can reach it; the
                ' chart series also grows by one point to match.
                _maxRow = DataGrid.ActiveSheet.RowCount - 1
                DataGrid.ActiveSheet.ActiveRowIndex = _maxRow
                DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
                _charting.GraphBarToBar_IncreaseSeriesSizeBy(Chart, _chGroup_Prm, 1)

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End Sub

        Private Sub DataGrid_EnterCell(sender As Object, e As FarPoint.Win.Spread.EnterCellEventArgs) Handles DataGrid.EnterCell
            ' Moves the active row off the heading row so row 0 is never used as a bar.
            If DataGrid.ActiveSheet.ActiveCell.Row.Index < 1 Then
                DataGrid.ActiveSheet.ActiveRowIndex = 1
                DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
            End If
        End Sub

        Private Sub DataGrid_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles DataGrid.LeaveCell
            ' Each cell exit clears the highlight; EnterCell and the progress handler repaint the
            ' row under test.
            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White
        End Sub

#End Region
        ''' <summary>
        ''' Follows the same steps as ButtonExit_Click: stop the worker, offer a save if readings
        ''' exist, and close. Choosing Cancel at the save prompt leaves the form open with the
        ''' worker stopped.
        ''' </summary>
        Public Sub CloseFormStackable() Implements ZenroLin.Simplified.IFormStackable.CloseFormStackable
            BackgroundWorker1.CancelAsync()

            While BackgroundWorker1.IsBusy
                Application.DoEvents()
            End While

            If _testsCompleted > 0 Then
                Dim saveMceData As ClsSaveMCEData
                Dim result As DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                If result = Windows.Forms.DialogResult.Cancel Then
                    Return
                ElseIf result = Windows.Forms.DialogResult.Yes Then
                    saveMceData = New ClsSaveMCEData(references)
                    Me.Cursor = Cursors.WaitCursor
                    saveMceData.setParentForm = Me
                    Dim testsaved As Boolean = saveMceData.SaveBARTest(_testValues, _tested, _testsCompleted)
                    Me.Cursor = Cursors.Default
                    If testsaved = True Then
                        MessageBox.Show(Me, MultiLang.Translate("Save Completed"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        saveMceData.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                    Else
                        MessageBox.Show(Me, MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
                MCERun.CloseCommport(UI.ActiveSelection.isPractice)
            End If

            _testEnded = True
            Me.Close()
        End Sub

        ''' <summary>
        ''' Shadows the base Show so the stacking interface can map its Show member to it; it only
        ''' calls the base method.
        ''' </summary>
        Public Shadows Sub Show() Implements ZenroLin.Simplified.IFormStackable.Show
            MyBase.Show()
        End Sub

    End Class

End Namespace
