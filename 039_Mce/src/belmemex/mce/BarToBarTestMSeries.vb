' Runs an interactive bar-to-bar resistance test on a tester reached through the MCERun component.
' FormInitialize must run first: it reads the active asset and test selection, takes the span from
' the setup data, and builds the menu, nameplate, chart and a grid of _barCount rows. It then
' powers up the tester. ButtonTest_Click calls RunTest, which starts BackgroundWorker1. The worker
' repeatedly waits for both leads to connect and then captures a resistance reading. It reports
' numbered progress codes that BackgroundWorker1_ProgressChanged turns into grid, chart and label
' updates on the UI thread. Grid row 0 is a header, so bar index n lives in grid row n + 1, and
' _testRow, _maxRow, _tested and _testValues all follow that offset.
Imports belmemex.util

Namespace belmemex.mce
Partial Public Class BarToBarTestMSeries
    Inherits Global.belmemex.util.BelmemexForm
    Private _gmtDateTime As String
    Private _charting As Object
    ''' <summary>
    ''' Chart group index passed to every charting call in this file: init, zoom, slider, adding
    ''' points and growing the series.
    ''' </summary>
    Private _chGroup_Prm As Byte = 0
    Private _chGroup_Sec As Byte = 1
    Private _m_id As String
    Private _m_unit As String
    Private _assetManager As Object
    Private _m_as_db_id As String
    Private _m_as_db_site As String
    Private _m_as_type_code As String
    Private _reBar As New ToolStripMenuItem
    Private _m_dsChart As DataSet
    Private _menuBar As New MenuStrip
    ''' <summary>
    ''' Built at field initialization, so it exists before initMenu adds it to the File menu. Ctrl+X
    ''' reaches exitMenu_Click through it, and the test code hides it while a run is active.
    ''' </summary>
    Private _exitMenu As New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, AddressOf exitMenu_Click, Keys.Control Or Keys.X)
    Private _fileMenu As ToolStripMenuItem
    Private _viewMenu As ToolStripMenuItem
    Private _gridNamePlate As FarPoint.Win.Spread.FpSpread
    Public MessageText As String = ""
    Private _CalValue() As Single
    ''' <summary>
    ''' Supplied through setOpenFormData; OnGotFocus dereferences it, so it must be set before the
    ''' form can receive focus.
    ''' </summary>
    Private _openFormData As OpenFormData
    Private DoubleSpeak As Integer = 0

#Region "Properties"
    Public ReadOnly Property BarAssetSiteId() As String
        Get
            Return _assetOrgSite
        End Get
    End Property

    Public ReadOnly Property BarAssetUUID() As String
        Get
            Return _assetUUID
        End Get
    End Property

    Public ReadOnly Property BarGMTDateTime() As String
        Get
            Return _gmtDateTime
        End Get
    End Property

    Public ReadOnly Property BarBelmemexAssetSectionId() As Integer
        Get
            Return _belmemexAssetSectionId
        End Get
    End Property

    Public ReadOnly Property BarBelmemexTechClassName() As String
        Get
            Return _belmemexTechClassName
        End Get
    End Property

    ''' <summary>
    ''' Returns the constant 1 whatever test or asset is selected.
    ''' </summary>
    Public ReadOnly Property BarBelmemexTechClassId() As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property BarTestTypeId() As Integer
        Get
            Return _testTypeId
        End Get
    End Property

    Public ReadOnly Property BarUnitID() As Integer
        Get
            Return _unitID
        End Get
    End Property

    Public ReadOnly Property BarIsBaseline() As Boolean
        Get
            Return _isBaseline
        End Get
    End Property

    Public ReadOnly Property BarAgentName() As String
        Get
            Return _agentName
        End Get
    End Property

    Public ReadOnly Property BarSpanValue() As Integer
        Get
            Return _spanValue
        End Get
    End Property

    ''' <summary>
    ''' Filled in FormInitialize from the first matching row of the test-location setup table.
    ''' </summary>
    Public ReadOnly Property GetTestLocID() As Integer
        Get
            Return _testLocID
        End Get
    End Property

    Public WriteOnly Property setTestSelectionRef() As Object
        Set(ByVal value As Object)
            TestSelection = value
        End Set
    End Property

    Public WriteOnly Property setLocation() As String
        Set(ByVal value As String)
            AssemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Only the reference is kept; FormInitialize and most handlers call through UI, so this must
    ''' be set before the form is initialized.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Object)
        Me.UI = UI
    End Sub

    ''' <summary>
    ''' PdO is used by FormInitialize to load the nameplate summary, so it must be set first as
    ''' well.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo As Object)
        Me.PdO = pdo
    End Sub

    Public WriteOnly Property setReportRef() As Object
        Set(ByVal value As Object)
            Report = value
        End Set
    End Property

    Public Sub setOpenFormData(ByRef openFormData As OpenFormData)
        _openFormData = openFormData
    End Sub

#End Region

    Protected Overrides Sub OnGotFocus(e As EventArgs)
        ' Marks this form as the selected one by its hash code and makes its selection group
        ' active; _openFormData must already be set or this throws.
        _openFormData.selectedForm = Me.GetHashCode
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub

    ''' <summary>
    ''' Of the items built here, only Exit goes under File and only Compose Message under the second
    ''' menu. DisableMenuBar and EnableMenuBar toggle both top-level menus together.
    ''' </summary>
    Private Sub initMenu()
        _fileMenu = _menuBar.Items.Add("&" + MultiLang.Translate("File"))
        Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf showInClipBoardMenu_Click)
        Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf printPreviewMenu_Click)
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf printMenu_Click)
        Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf saveAsExcelMenu_Click)

        _fileMenu.DropDownItems.Add(_exitMenu)

        ' The field is named view menu but is shown as Edit; exitMenu_Click and NotesMenu_Click
        ' check the Enabled state of these two menus to block their actions during a run.
        _viewMenu = _menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim NotesMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf NotesMenu_Click, Keys.Control Or Keys.M)
        _viewMenu.DropDownItems.Add(NotesMenu)
        Controls.Add(_menuBar)
        MainMenuStrip = _menuBar
    End Sub

    Private Function FullPathLocation(ByVal fileName As String) As String
        Return System.IO.Path.Combine(AssemblyLocation, "Icons", fileName)
    End Function

    Private Sub showInClipBoardMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub saveBitmapMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub printMenu_Click(sender As Object, e As EventArgs)
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(sender As Object, e As EventArgs)
        print(True)
    End Sub

    Private Sub saveAsExcelMenu_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub exitMenu_Click(sender As Object, e As EventArgs)
        ' While a run has the menus disabled, the Ctrl+X shortcut does nothing, so the test cannot
        ' be left through the keyboard.
        If _fileMenu.Enabled = True Then
            ButtonExit_Click(sender, e)
        Else
        End If
    End Sub

    Private Sub NotesMenu_Click(sender As Object, e As EventArgs)
        If _viewMenu.Enabled = True Then
            Dim composeNotes As Object
            Dim composeMsg As New Global.belmemex.util.methodInterfaceObjects.composeDiagnosticMsg

            Try
                ' Hands the current asset, section and test type to the Messaging component as a
                ' diagnostic message of type 1. Any failure, such as the component not resolving,
                ' is only reported through Debug.DisplayError.
                composeNotes = UI.getComponentRef("Messaging")
                composeMsg.AssetOrgSite = _assetOrgSite
                composeMsg.MsgTypeId = 1

                composeMsg.BelmemexAssetSectionId = _belmemexAssetSectionId
                composeMsg.TestTypeID = _testTypeId
                composeMsg.AssetName = _assetName
                composeMsg.AssetUUID = _assetUUID

                composeNotes.methodInterface("composeDiagnosticMsg", composeMsg)
            Catch ex As Exception
                Debug.DisplayError(ex, "Error caught inside NotesMenu_Click of bar to bar test for MSeries")
            End Try
        Else
        End If
    End Sub

    Public Sub New(ByRef referenceObject As ReferenceObjects)
        MyBase.New(referenceObject, True)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Every close path, including ButtonExit_Click and ButtonTest_Click, ends the MCERun test
    ''' session here.
    ''' </summary>
    Private Sub BarToBarTest_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        MCERun.FinishTest()
    End Sub

    Private Sub ButtonPractice_Click(sender As Object, e As EventArgs) Handles ButtonPractice.Click
        ' Practice-mode toggle only: it flips _leadUp and relabels the button to the opposite
        ' action.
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
            ' Locks out every other action first so nothing can start a second run or exit while
            ' the tester is being powered up.
            ButtonTest.Enabled = False
            ButtonExit.Enabled = False
            _exitMenu.Visible = False
            ButtonPause.Enabled = False
            ButtonNewSpan.Enabled = False
            DisableMenuBar()
            ' First start only: after any bar has been recorded, the span box stays hidden, so the
            ' span can no longer change once data exists.
            If _testsCompleted = 0 Then
                If UI.ActiveSelection.isPractice Then
                    Dim msg As String = MultiLang.Translate("Simulated data will be captured in practice mode.")
                    Dim cap As String = MultiLang.Translate("Practice Mode")
                    MsgBox(msg, MsgBoxStyle.OkOnly, cap)
                End If
                txtValSpan.Enabled = False
                lblValSpan.Visible = True
                txtValSpan.Visible = False
                StartUpCharts()
            End If
            RunTest()
            ' _testEnded is set by ButtonExit_Click, so the form closes here only if an exit
            ' happened during RunTest.
            If _testEnded Then
                Me.Close()
                Me.Dispose()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Error caught inside ButtonTest_Click of bar to bar test for MSeries")
        End Try
    End Sub

    Private Sub ButtonPause_Click(sender As Object, e As EventArgs) Handles ButtonPause.Click
        Dim zoneNumber As Short
        ' The state is read from the button caption, so Pause and Run must translate to the same
        ' strings used when the caption is set.
        If ButtonPause.Text = MultiLang.Translate("Pause") Then
            EnableMenuBar()
            ButtonPause.Text = MultiLang.Translate("Run")
            ' Stops the worker and pumps messages until it has finished. Its RunWorkerCompleted
            ' handler powers the tester down.
            BackgroundWorker1.CancelAsync()
            Do While BackgroundWorker1.IsBusy
                Application.DoEvents()
            Loop
        ElseIf ButtonPause.Text = MultiLang.Translate("Run") Then
            DisableMenuBar()
            Try
                ' MCEPowerOn returns 1 on success. Only then is the worker restarted; otherwise
                ' the user is asked to check the tester connection.
                If MCERun.MCEPowerOn(0, zoneNumber, AssemblyLocation, UI.ActiveSelection.isPractice) = 1 Then
                    ButtonPause.Text = MultiLang.Translate("Pause")
                    BackgroundWorker1.RunWorkerAsync()
                Else
                    InformUser.CheckTesterConnection(MessageBoxButtons.OK)
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End If
    End Sub

    Private Sub ButtonNewSpan_Click(sender As Object, e As EventArgs) Handles ButtonNewSpan.Click
        Dim newSpan As Single
        Try
            ' Non-numeric text restores the last accepted span. Numbers are clamped to 0..2500, so
            ' 3000 becomes 2500 and -5 becomes 0. A changed value is rounded by CInt, so 12.6
            ' becomes 13, and the grid is rebuilt, which clears all recorded results.
            newSpan = CSng(txtValSpan.Text)
        Catch ex As Exception
            Dim msg As String = MultiLang.Translate("Please enter a valid number.")
            MsgBox(msg, MsgBoxStyle.OkOnly, MultiLang.Translate("RIC Test"))
            txtValSpan.Text = _spanValue
            Exit Sub
        End Try
        If newSpan < 0 Then
            newSpan = 0
        ElseIf newSpan > 2500 Then
            newSpan = 2500
        End If
        If _spanValue = newSpan Then Exit Sub
        _spanValue = CInt(newSpan)
        FillOutDataGrid()
        lblValSpan.Text = _spanValue
    End Sub

    Private Sub ButtonExit_Click(sender As Object, e As EventArgs) Handles ButtonExit.Click
        ' The worker must be fully stopped before saving, so the arrays it fills are no longer
        ' changing.
        BackgroundWorker1.CancelAsync()
        Do While BackgroundWorker1.IsBusy
            Application.DoEvents()
        Loop
        ' The save prompt and the port close happen only when at least one bar was recorded.
        ' Cancel aborts the exit entirely, Yes saves, and No skips the save but still closes the
        ' port.
        If _testsCompleted > 0 Then
            Dim retVal As Integer
            Dim answer As DialogResult = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If answer = DialogResult.Cancel Then Exit Sub
            Dim saved As Boolean
            Dim saveData As ClsSaveMCEData
            If answer = DialogResult.Yes Then
                ButtonExit.Enabled = False
                _exitMenu.Visible = False
                DisableMenuBar()
                saveData = New ClsSaveMCEData(References)
                Me.Cursor = Cursors.WaitCursor
                saveData.setParentForm = Me
                ' Saves the values, the tested flags and the count of tested bars. A successful
                ' save also creates a test message for the active asset.
                saved = saveData.SaveBARTest(_testValues, _tested, _testsCompleted)
                Me.Cursor = Cursors.Default
                If saved Then
                    MessageBox.Show(Me, MultiLang.Translate("Save Completed"), MultiLang.Translate("Save Completed"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    saveData.createTestMessage(UI.activeSelection.asset.asset_org_site, UI.activeSelection.asset.asset_UUID, _belmemexAssetSectionId, _testTypeId, _assetName)
                Else
                    MessageBox.Show(Me, MultiLang.Translate("Test Save Failed"), MultiLang.Translate("Save Test Data"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
            retVal = MCERun.CloseCommport(UI.ActiveSelection.isPractice)
        End If
        ' Marks the test as over so TestStartError does nothing and ButtonTest_Click knows the
        ' form has been closed.
        _testEnded = True
        Me.Close()
    End Sub

    Private Sub txtValSpan_ReturnIndexChanged(sender As Object, e As KeyEventArgs) Handles txtValSpan.KeyUp
        ' Same validation, clamping and rebuild as ButtonNewSpan_Click, applied when Enter is
        ' released in the span box.
        If e.KeyCode <> Keys.Return Then Exit Sub
        Dim newSpan As Single
        Try
            newSpan = CSng(txtValSpan.Text)
        Catch ex As Exception
            Dim msg As String = MultiLang.Translate("Please enter a valid number.")
            MsgBox(msg, MsgBoxStyle.OkOnly, MultiLang.Translate("RIC Test"))
            txtValSpan.Text = _spanValue
            Exit Sub
        End Try
        If newSpan < 0 Then
            newSpan = 0
        ElseIf newSpan > 2500 Then
            newSpan = 2500
        End If
        If _spanValue = newSpan Then Exit Sub
        _spanValue = CInt(newSpan)
        FillOutDataGrid()
        lblValSpan.Text = _spanValue
    End Sub

    ''' <summary>
    ''' Needs UI and PdO set beforehand. Any exception, including a failed tester power-up or a
    ''' missing setup row, disables the Test button and shows a generic error instead of
    ''' propagating.
    ''' </summary>
    Public Sub FormInitialize(ByVal Mode As Byte, ByVal test_setup As DataSet)
        Try
            Dim unknownType As Object = UI.getcomponentref("MCERunNet")
            MCERun = UI.getcomponentref("MCERunNet")
            Spreads.defaultGridSetup(DataGrid, FarPoint.Win.Spread.OperationMode.[ReadOnly])
            _assetManager = UI.getComponentRef("AssetManager")

            Dim i As Integer = 0
            Me.CenterToParent()
            ' Resets the run counters and flags so RunTest treats the next start as a first run.
            _testsCompleted = 0
            _previousRow = 0
            _testRow = 0
            _isPaused = False
            _autoTest = True
            _testEnded = False

            _assetOrgSite = UI.activeSelection.asset.asset_org_site
            _assetUUID = UI.activeSelection.asset.asset_UUID
            _agentName = UI.activeSelection.agent.agent_name
            _assetLocation = UI.activeSelection.asset.asset_location
            _belmemexAssetSectionName = UI.activeSelection.test.belmemex_as_sect_name
            _belmemexTechClassName = UI.activeSelection.test.belmemex_class_name
            _belmemexAssetSectionId = UI.activeSelection.test.belmemex_as_sect_id
            _testTypeId = UI.activeSelection.test.test_type_id

            _healthName = UI.activeSelection.asset.belmemex_health_name
            _HealthLevelID = UI.activeSelection.asset.lc_health_level_id
            _healthColor = General.convertRGBStringToInteger(UI.activeSelection.asset.lc_color_code)

            _testName = UI.activeSelection.test.test_name
            _assetName = UI.activeSelection.asset.name
            ' Takes the span from the first row matching this section, test type and numeric-data
            ' id. If no row matches, indexing (0) throws and the catch below disables testing.
            _spanValue = test_setup.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id = '20'")(0).Item("data_value")
            lblValSpan.Text = _spanValue
            txtValSpan.Text = _spanValue
            Dim tempSpanValue As Integer = test_setup.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id = '20'")(0).Item("data_value")
            _m_as_db_id = UI.activeSelection.asset.as_db_id
            _m_as_db_site = UI.activeSelection.asset.as_db_site
            _m_as_type_code = UI.activeSelection.asset.as_type_code
            'Initializes the Menu Bar
            initMenu()

            'For the final save convert the time to UTC
            Dim currentTime As Date
            ' The local time is converted to UTC once. One formatted value is used for display and
            ' the title, and the other, formatted per test type, is exposed through BarGMTDateTime
            ' for saving.
            currentTime = Now()
            Dim gmtDateTime As Date = currentTime.ToUniversalTime()
            _displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(gmtDateTime)
            _gmtDateTime = Global.belmemex.util.General.convertTestDateTime(gmtDateTime, _testTypeId)

            Me.Text = MultiLang.TranslateFormat("Bar To Bar Test ({0} - {1})", _assetName, _displayDateTime)
            lblValMotSect.Text = _belmemexAssetSectionName

            ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)
            Dim nameplateInfo As DataSet = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)
            Dim enableMenus As Boolean = True


            ' The nameplate panel's first child is kept as the grid; the panel fills
            ' PanelNamePlate.
            Dim namePlate As System.Windows.Forms.Panel = Spreads.CreateNamePlatePanel(UI, nameplateInfo, enableMenus, False, True, Nothing, True, Nothing)
            _gridNamePlate = namePlate.Controls(0)
            PanelNamePlate.Controls.Add(namePlate)
            namePlate.Dock = DockStyle.Fill
            _charting = UI.getComponentRef("Charting")
            _charting.GraphBarToBar_InitTest(Chart, _chGroup_Prm)
            ' Calibration values are loaded only for non-M-Series hardware.
            If Not UI.isMSeries Then ClsUtil.GetCalValues(AssemblyLocation, _calValue, UI.ActiveSelection.hardWare.ZNumber)
            _scaleFactor = 0.01
            _barCount = 1000 'This will give 1000 spaces of size spanValue
            ' _inputBar remembers the starting bar count so ContinueTest can tell when the test
            ' first runs past it.
            _inputBar = _barCount
            _testAndContinue = False

            ' Practice mode exposes the lead toggle and the test-and-continue option and starts
            ' with leads raised.
            If UI.ActiveSelection.isPractice Then
                ButtonPractice.Enabled = True
                ButtonPractice.Visible = True
                chkTestAndContinue.Enabled = True
                chkTestAndContinue.Visible = True
                _leadUp = True
            End If
            ' The grid must be sized before HighLightRow, which indexes rows 1 and _testRow + 1.
            FillOutDataGrid()

            'Sets the first row as the active data row, Formats that row, and sets _testRow index
            HighLightRow()
            ' The test location is taken from the first row matching the test type and section; an
            ' empty match throws into the catch below.
            Dim test_loc_items As DataRow() = test_setup.Tables("q_belmemex_ts_test_locations_by_asset_id").Select("test_type_id = '" & _TestTypeId & "' and belmemex_as_sect_id = '" & _belmemexAssetSectionId & "'")
            _testLocID = test_loc_items(0).Item("test_loc_item_id")
            Control.CheckForIllegalCrossThreadCalls = False

            Dim retVal As Boolean
            ' MCEPowerUp signals success with 1; any other value becomes an exception so the catch
            ' disables the Test button.
            retVal = (1 <> MCERun.MCEPowerUp("", UI.activeselection.IsPractice))
            If (retVal) Then
                Throw New Exception("MCE Power Up Failed.")
            End If
        Catch ex As Exception
            Dim msg As String = MultiLang.Translate("Error initializing form")
            Dim cap As String = MultiLang.Translate("Bar To Bar Test")
            ButtonTest.Enabled = False
            MessageBox.Show(msg, cap, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Only the first call (no bars recorded yet) starts the session, powers up and launches the
    ''' worker. Later calls just relock the controls. A power-up result other than 1 is handed to
    ''' TestStartError, and exceptions are reported and then rethrown to ButtonTest_Click.
    ''' </summary>
    Public Sub RunTest()
        Dim retVal As Integer
        Dim testMode As Integer = 2
        Dim prevMessageText As String = ""
        Dim savLeadValue As Single = 0.0
        Dim maxLeadValue As Integer = 12
        Dim leadValue As Single = 0.0
        ClsUtil.DisableX(Me)
        ButtonTest.Enabled = False
        _exitMenu.Visible = False
        Dim bTested As Boolean = False
        _inTest = True
        DisableMenuBar()

        'Start of test
        Try
            If _testsCompleted = 0 Then
                MCERun.setUiRef(UI)
                MCERun.StartTest(AssemblyLocation, _assetUUID, UI.ActiveSelection.test.test_name, _assetName, "", "", "")
                retVal = MCERun.MCEPowerUp(AssemblyLocation, UI.activeselection.IsPractice)
                If retVal <> 1 Then
                    TestStartError()
                    Return
                End If

                ButtonTest.Enabled = False
                ButtonPause.Enabled = True
                ButtonExit.Enabled = True
                lblTestProgress.Text = "Checking Leads"
                _testRow = 0
                ' _testRow is reset to 0 here, while the grid's active row keeps deciding which
                ' bar the next reading fills.
                BackgroundWorker1.RunWorkerAsync()
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "Error in RunTest()")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Converts zero-based bar indexes to grid rows by adding 1. It clears the previously
    ''' highlighted row, highlights the current one and then remembers it. With both indexes at 0,
    ''' grid row 1 ends up highlighted.
    ''' </summary>
    Private Sub HighLightRow()
        With DataGrid.ActiveSheet
            .ActiveRowIndex = _previousRow + 1
            .ActiveRow.BackColor = Color.White
            .ActiveRowIndex = _testRow + 1
            .ActiveRow.BackColor = Color.LightSteelBlue
            _previousRow = _testRow
        End With
    End Sub

    ''' <summary>
    ''' Does nothing once the form has been exited. Otherwise it powers down only if no bar was
    ''' recorded, reports the connection problem and unlocks the controls so the user can retry.
    ''' </summary>
    Private Sub TestStartError()
        If _testEnded Then
            Exit Sub
        Else
            Dim retVal As Integer
            If _testsCompleted = 0 Then
                retVal = MCERun.MCEPowerDown(AssemblyLocation, UI.ActiveSelection.IsPractice)
            End If
            lblTestProgress.Text = MultiLang.Translate("Could not communicate with tester")
            InformUser.CheckTesterConnection(MessageBoxButtons.OK)
            ButtonPause.Enabled = False
            ButtonExit.Enabled = True
            ButtonTest.Enabled = True
            _exitMenu.Visible = True
            EnableMenuBar()
            _logTestCompleted = False
        End If

    End Sub

    ''' <summary>
    ''' Resizes the sheet to _barCount data rows plus the header and relabels each row by its bar
    ''' range. With span 20, row 1 reads "1 to 21" and row 2 reads "2 to 22". Both result arrays are
    ''' recreated, so any earlier readings are discarded. _maxRow is set to the last data row, which
    ''' equals _barCount.
    ''' </summary>
    Private Sub FillOutDataGrid()
        Dim i As Integer = 0
        Dim barCount As Integer = _barCount
        Dim spanValue As Integer = _spanValue
        Dim actualRow As Integer = DataGrid.ActiveSheet.RowCount
        Dim numRows As Integer = barCount
        ' Rows are removed from or added at the bottom one at a time until the count is exactly
        ' _barCount + 1.
        If actualRow > numRows + 1 Then
            Do While DataGrid.ActiveSheet.RowCount > (numRows + 1)
                actualRow = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.RemoveRows(actualRow - 1, 1)
            Loop
        ElseIf actualRow < numRows + 1 Then
            Do While DataGrid.ActiveSheet.RowCount < (numRows + 1)
                actualRow = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.AddRows(actualRow, 1)
            Loop
        Else
        End If
        ReDim _tested(numRows - 1)
        Dim rowIndex As Integer
        Dim fromBar As Integer
        Dim toBar As Integer
        Dim rangeText As String
        For rowIndex = 0 To numRows - 1
            fromBar = rowIndex + 1
            toBar = rowIndex + 1 + _spanValue
            rangeText = MultiLang.TranslateFormat("{0} to {1}", fromBar.ToString, toBar.ToString)
            DataGrid.ActiveSheet.Cells(rowIndex + 1, 0).Text = rangeText
            _tested(rowIndex) = False
        Next
        DataGrid.ShowCell(0, 0, 0, 0, FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
        ReDim _testValues(numRows - 1)
        _maxRow = barCount
    End Sub

    Private Sub DisableMenuBar()
        _fileMenu.Enabled = False
        _viewMenu.Enabled = False
    End Sub

    Private Sub EnableMenuBar()
        _fileMenu.Enabled = True
        _viewMenu.Enabled = True
    End Sub

    ''' <summary>
    ''' Zoom and scrolling are delegated to the charting component, which works on the primary chart
    ''' group and the slider together.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboScale.SelectedIndexChanged
        _charting.ChartZoom(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroup_Prm), cboScale.SelectedIndex, GraphSlider)
    End Sub

    Private Sub GraphSlider_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphSlider.ValueChanged
        _charting.SliderScroll(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroup_Prm), GraphSlider)
    End Sub

    ''' <summary>
    ''' Appends header rows (title, test, reporter, dates, asset name and location) to the
    ''' ReportInfo table of _m_dsChart. Display labels come from row 0 of the DataAnalysis_Header
    ''' definitions, so _m_dsChart must already hold that table.
    ''' </summary>
    Private Sub AddReportInfo()
        Dim dt As DataTable = _m_dsChart.Tables("ReportInfo")
        Dim dr As DataRow
        Dim dsReportDefinitions As DataSet

        dsReportDefinitions = Report.getReportLabelDef()

        dr = dt.NewRow
        dr("Name") = "Title"
        dr("Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Header").Rows(0).Item("Title")
        dr("Value") = Me.Text
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "TestName"
        dr("Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
        dr("Value") = _testName
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "Reporter"
        dr("Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
        dr("Value") = _agentName
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "CreatedDate"
        dr("Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
        ' CreatedDate is the local date when the report rows are built; TestDate is the display
        ' time fixed in FormInitialize.
        dr("Value") = Format(Now, "MM/dd/yyyy")
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "TestDate"
        dr("Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
        dr("Value") = _displayDateTime
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "AssetName"
        dr("Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
        dr("Value") = _assetName
        dt.Rows.Add(dr)

        dr = dt.NewRow
        dr("Name") = "AssetLocation"
        dr("Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
        dr("Value") = _assetLocation
        dt.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Adds one row describing the bar-to-bar XY plot to the GraphInfo table. Its scale label comes
    ''' from row 0 of DataAnalysis_Report, and its scale value is left empty.
    ''' </summary>
    Private Sub AddGraphInfo()
        Dim dt As DataTable = _m_dsChart.Tables("GraphInfo")
        Dim dr As DataRow
        Dim dsReportDefinitions As DataSet

        dsReportDefinitions = Report.getReportLabelDef()

        dr = dt.NewRow
        dr("ShowGraph") = "True"
        dr("Name") = "Bar To Bar"
        dr("Type") = "XYPlot"
        dr("Displayed_Data") = "Bars"
        dr("Scale_Display_Name") = dsReportDefinitions.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
        dr("Scale") = ""
        dt.Rows.Add(dr)
    End Sub

    Private Sub txtValSpan_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValSpan.KeyPress
        ' The charting helper decides whether the key is allowed; a False result marks the key
        ' handled so it never reaches the box.
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, 0)
    End Sub

    Private Sub chkTestAndContinue_CheckedChanged(sender As Object, e As EventArgs) Handles chkTestAndContinue.CheckedChanged
        ' With test-and-continue on, the lead toggle is locked.
        If chkTestAndContinue.Checked Then
            ButtonPractice.Enabled = False 'if you turn on test and continue then you can't fake it with the lead's up button
            _testAndContinue = True
        Else
            ButtonPractice.Enabled = True
            _testAndContinue = False
        End If
    End Sub

    ''' <summary>
    ''' Forces a repaint and pumps messages so each new status text is visible right away.
    ''' </summary>
    Private Sub lblTestProgress_TextChanged(sender As Object, e As EventArgs) Handles lblTestProgress.TextChanged
        Update()
        Application.DoEvents()
    End Sub

#Region "Private Members"
    ''' <summary>
    ''' Payload for progress code 6: which lead label to update, its color and its text.
    ''' </summary>
    Private Class LeadCheckStatus
        Public Sub New(lead As Integer, color As Color, statusText As String)
            Me.LeadNumber = lead
            Me.ForeColor = color
            Me.Text = statusText
        End Sub
        Public LeadNumber As Integer
        Public ForeColor As Color
        Public Text As String
    End Class

    ''' <summary>
    ''' Runs on the worker thread. Each pass blocks in LeadCheck12 until both leads connect, then
    ''' captures one reading, which progress code 5 records. LeadCheck12 returns False on
    ''' cancellation and ends the loop. Cancellation is also checked before and after the one-second
    ''' pause, which gives the user time to move the leads.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            Dim errCode As Long = 0

            MCERun.ComboBoxGreenOn(UI.ActiveSelection.IsPractice)
            MCERun.ComboBoxRedOff(UI.ActiveSelection.IsPractice)
            While LeadCheck12()
                GetResistance12()
                BackgroundWorker1.ReportProgress(2)
                MCERun.ComboBoxGreenOn(True)
                MCERun.ComboBoxRedOff(False)

                If BackgroundWorker1.CancellationPending = True Then
                    Exit While
                End If
                Threading.Thread.Sleep(1000)
                errCode = errCode + 1
                If BackgroundWorker1.CancellationPending = True Then
                    Exit While
                End If
            End While
            ' On leaving, both lead labels are reset to a neutral "-".
            BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(1, Color.Black, MultiLang.Translate("-")))
            BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(2, Color.Black, MultiLang.Translate("-")))
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Captures one bar-to-bar reading between leads 1 and 2. Progress 4 shows the pending value in
    ''' yellow, and progress 5, reported after the capture, stores ResisPH12 into the current grid
    ''' row. Exceptions are only reported, and the function returns False in every case.
    ''' </summary>
    Private Function GetResistance12() As Boolean
        Try
            Dim retVal As Short
            MCERun.ComboBoxGreenOff(False)
            MCERun.ComboBoxRedOn(False)
            ProgressMessage = MultiLang.translate("Reading Bar To Bar Resistance")
            BackgroundWorker1.ReportProgress(4)
            retVal = MCERun.CaptureBarToBarResPhToPh(1, 12, _scaleFactor, _initialScale, _actualScale, ResisPH12, DataQuality, AssemblyLocation, MessageText, UI.ActiveSelection.IsPractice)
            BackgroundWorker1.ReportProgress(5)
            MCERun.ComboBoxRedOff(UI.ActiveSelection.IsPractice)
            MCERun.ComboBoxGreenOn(UI.ActiveSelection.IsPractice)
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Debug.DisplayError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Polls leads 1 and 2 in turn, reporting each one's state through progress 6. It returns True
    ''' as soon as both are connected in the same pass, and False on cancellation or an exception.
    ''' Magnetic discharge is switched on at the start of every pass.
    ''' </summary>
    Private Function LeadCheck12() As Boolean
        Try
            Do
                MCERun.MagneticDischargeOn = True
                If BackgroundWorker1.CancellationPending = True Then
                    Exit Do
                End If

                ProgressMessage = MultiLang.translate("Move leads now - Checking for leads 1 and 2 connection")
                BackgroundWorker1.ReportProgress(3)
                Dim bOk12 As Boolean = GetLeadCheck(1, 1)
                If bOk12 Then
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(1, Color.Green, MultiLang.Translate("Lead 1 Connected")))
                Else
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(1, Color.Red, MultiLang.Translate("Lead 1 Disconnected")))
                End If
                Dim bOk21 As Boolean = GetLeadCheck(2, 2)
                If bOk21 Then
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(2, Color.Green, MultiLang.Translate("Lead 2 Connected")))
                Else
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(2, Color.Red, MultiLang.Translate("Lead 2 Disconnected")))
                End If
                Application.DoEvents()
                'Exit check to stop application from hanging during a long bar to bar test
                If BackgroundWorker1.CancellationPending = True Then
                    Exit Do
                End If
                If bOk12 And bOk21 Then
                    Return True
                End If
            Loop
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Debug.DisplayError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Mirror of LeadCheck12: it keeps polling until neither lead is connected, then returns True.
    ''' Cancellation or an exception gives False.
    ''' </summary>
    Private Function LeadsAreDisconnected() As Boolean
        Try
            Do
                MCERun.MagneticDischargeOn = True
                If BackgroundWorker1.CancellationPending = True Then
                    Exit Do
                End If

                ProgressMessage = MultiLang.translate("Waiting for Lead 1 & 2 Disconnect")
                BackgroundWorker1.ReportProgress(3)
                Dim bOk12 As Boolean = GetLeadCheck(1, 1)
                If bOk12 Then
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(1, Color.Green, MultiLang.Translate("Lead 1 Connected")))
                Else
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(1, Color.Red, MultiLang.Translate("Lead 1 Disconnected")))
                End If
                Dim bOk21 As Boolean = GetLeadCheck(2, 2)
                If bOk21 Then
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(2, Color.Green, MultiLang.Translate("Lead 2 Connected")))
                Else
                    BackgroundWorker1.ReportProgress(6, New LeadCheckStatus(2, Color.Red, MultiLang.Translate("Lead 2 Disconnected")))
                End If
                Application.DoEvents()
                'Exit check to stop application from hanging during a long bar to bar test
                If BackgroundWorker1.CancellationPending = True Then
                    Exit Do
                End If
                If Not (bOk12 Or bOk21) Then
                    Return True
                End If
            Loop
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Debug.DisplayError(ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' A lead counts as connected only when ContinuityCheck returns 1 and DataQuality is 2
    ''' afterwards. Any other combination, or an exception, gives False.
    ''' </summary>
    Private Function GetLeadCheck(ByVal LeadCheckMode As Short, ByVal LeadNumber As Short) As Boolean

        Dim leadValue As Single
        Dim retVal As Short
        Dim tempVal As Single = 2.0
        Try
            retVal = MCERun.ContinuityCheck(LeadNumber, tempVal, leadValue, DataQuality, "", MessageText, False)
            If retVal = 1 Then
                If DataQuality = 2 Then
                    Return True
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Runs on the UI thread and turns the worker's codes into UI changes: 0 moves up a row, 1
    ''' moves down a row, 2, 3 and 4 show the status in green, gray or yellow, 5 records a reading,
    ''' and 6 updates a lead label.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Try
            If e.ProgressPercentage = 0 Then
                'ScrollUp
                If DataGrid.ActiveSheet.ActiveRowIndex > 1 Then
                    _testRow = DataGrid.ActiveSheet.ActiveRowIndex
                    DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White
                    _testRow = _testRow - 1
                    DataGrid.ActiveSheet.ActiveRowIndex = _testRow
                    DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
                End If
            ElseIf e.ProgressPercentage = 1 Then
                'ScrollDown
                If DataGrid.ActiveSheet.ActiveRowIndex < _maxRow Then
                    _testRow = DataGrid.ActiveSheet.ActiveRowIndex
                    DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White
                    _testRow = _testRow + 1
                    DataGrid.ActiveSheet.ActiveRowIndex = _testRow
                    DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
                End If
            ElseIf e.ProgressPercentage = 2 Then
                lblTestProgress.BackColor = Color.LimeGreen
                lblTestProgress.Text = ProgressMessage
                LeadCheckResistance.Text = LeadCheckImpedance.ToString
            ElseIf e.ProgressPercentage = 3 Then
                lblTestProgress.BackColor = Color.Gray
                lblTestProgress.Text = ProgressMessage
                LeadCheckResistance.Text = LeadCheckImpedance.ToString
            ElseIf e.ProgressPercentage = 4 Then
                lblTestProgress.BackColor = Color.Yellow
                lblTestProgress.Text = ProgressMessage
                LeadCheckResistance.Text = ResisPH12
            ElseIf e.ProgressPercentage = 6 Then
                Dim status As LeadCheckStatus = e.UserState
                If status.LeadNumber = 1 Then
                    lblLead1.ForeColor = status.ForeColor
                    lblLead1.Text = status.Text
                Else
                    lblLead2.ForeColor = status.ForeColor
                    lblLead2.Text = status.Text
                End If
            ElseIf e.ProgressPercentage = 5 Then
                If DataGrid.ActiveSheet.ActiveRowIndex <= _maxRow Then
                    ' Grid row r holds bar r - 1. If the active row is 1, the reading goes into
                    ' _tested(0) and _testValues(0), is plotted as point 0, and the highlight
                    ' moves to row 2.
                    _testRow = DataGrid.ActiveSheet.ActiveRowIndex
                    DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White
                    _tested(_testRow - 1) = True
                    _testValues(_testRow - 1) = ResisPH12
                    DataGrid.ActiveSheet.Cells(_testRow, 1).Text = ClsUtil.ExponentToDecimal(_testValues(_testRow - 1))
                    If _testRow > 1 Then
                        If _testValues(_testRow - 2) <> 0.0 Then
                            Dim percentageChange As Double = ((_testValues(_testRow - 1) - _testValues(_testRow - 2)) / _testValues(_testRow - 2)) * 100.0
                        End If
                    End If

                    _charting.GraphBarToBar_AddTestPoint(Chart, _chGroup_Prm, _testRow - 1, Val(DataGrid.ActiveSheet.Cells(_testRow, 1).Text))
                    MoveVerticleLine()
                    ' On the last row Math.Min keeps the active row in place and leaves it
                    ' unhighlighted, which shows that the end was reached.
                    DataGrid.ActiveSheet.ActiveRowIndex = Math.Min(_testRow + 1, _maxRow)
                    If _testRow + 1 <= _maxRow Then 'makes sure that the user can see that the test has ended
                        DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
                    End If
                    ' The count is rebuilt from the tested flags, so measuring the same row again
                    ' does not count it twice.
                    _testsCompleted = 0
                    For i As Integer = 0 To _barCount - 1
                        If _tested(i) = True Then _testsCompleted = _testsCompleted + 1
                    Next
                    DataGrid.ShowCell(0, 0, _testRow + 1, 0, FarPoint.Win.Spread.VerticalPosition.Bottom, FarPoint.Win.Spread.HorizontalPosition.Left)
                End If
                ' Once the last row is recorded and every bar has a value, a new row is appended,
                ' so the run can keep going past the planned count.
                If _testRow = _barCount And _testsCompleted = _barCount Then
                    lblTestProgress.Text = ProgressMessage
                    If Not ContinueTest() Then Exit Sub
                End If
            End If
            Application.DoEvents()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after each cancellation, from Pause or Exit. It powers the tester down and shows the
    ''' paused state.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            ExecutionStatus = MCERun.MCEPowerDown(AssemblyLocation, UI.ActiveSelection.IsPractice)
            lblTestProgress.Text = MultiLang.Translate("Test Paused")
            lblTestProgress.BackColor = Color.White
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The end-of-test notice appears only when the count still equals the starting count. A row is
    ''' appended every time and True is always returned.
    ''' </summary>
    Private Function ContinueTest() As Boolean

        If _barCount = _inputBar Then
            lblTestProgress.Text = MultiLang.Translate("End of recommended test.")
        End If ' else keep on going
        AddRowToDataGrid()
        Return True
    End Function

    ''' <summary>
    ''' ReDim Preserve to the old count adds one slot because the upper bound is inclusive. From
    ''' 1000 bars, the arrays grow to indexes 0..1000 and _barCount becomes 1001. The new sheet row
    ''' 1001 reads "1001 to 1001+span" and becomes the active row, and _maxRow becomes 1001. The
    ''' chart series grows by one point to match.
    ''' </summary>
    Private Sub AddRowToDataGrid()
        Try
            ReDim Preserve _testValues(_barCount)
            ReDim Preserve _tested(_barCount)
            _barCount = _barCount + 1
            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White
            DataGrid.ActiveSheet.AddRows(DataGrid.ActiveSheet.RowCount, 1) 'This function adds rows at the bottom of the sheet
            DataGrid.ActiveSheet.Cells(_barCount, 0).Text = MultiLang.TranslateFormat("{0} to {1}", _barCount.ToString, (_barCount + _spanValue).ToString)
            _tested(_barCount - 1) = False
            _maxRow = DataGrid.ActiveSheet.RowCount - 1
            DataGrid.ActiveSheet.ActiveRowIndex = _maxRow
            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
            _charting.GraphBarToBar_IncreaseSeriesSizeBy(Chart, _chGroup_Prm, 1)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    'Keep the header row from becoming the active row; TestRow index starts at 1, row index starts at 0
    Private Sub DataGrid_EnterCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.EnterCellEventArgs) Handles DataGrid.EnterCell
        If DataGrid.ActiveSheet.ActiveCell.Row.Index < 1 Then
            DataGrid.ActiveSheet.ActiveRowIndex = 1
            DataGrid.ActiveSheet.ActiveRow.BackColor = Color.LightSteelBlue
        End If
    End Sub

    Private Sub DataGrid_LeaveCell(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles DataGrid.LeaveCell
        ' Clears the highlight whenever the active cell leaves, so only the row being entered
        ' shows as current.
        DataGrid.ActiveSheet.ActiveRow.BackColor = Color.White

    End Sub

    ''' <summary>
    ''' Axis unit values captured when the form is maximized from normal size and written back when
    ''' it returns to normal.
    ''' </summary>
    Private prevXMajor, prevXMinor, prevYMajor, prevYMinor, prevY2Major, prevY2Minor As Double
    ' Track last known window state
    Private LastWindowState As FormWindowState = FormWindowState.Minimized

    ''' <summary>
    ''' LastWindowState starts as Minimized, so the first resize only records the state. Changes
    ''' involving Minimized never save or restore anything.
    ''' </summary>
    Private Sub BarToBarTestMSeries_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Only act when the window state has changed
        If Me.WindowState <> LastWindowState Then

            ' When changing to Maximized State from Normal View
            If Me.WindowState = FormWindowState.Maximized AndAlso
               LastWindowState = FormWindowState.Normal AndAlso Chart IsNot Nothing Then
                ' Store prior values
                prevXMajor = Chart.ChartArea.AxisX.UnitMajor
                prevXMinor = Chart.ChartArea.AxisX.UnitMinor
                prevYMajor = Chart.ChartArea.AxisY.UnitMajor
                prevYMinor = Chart.ChartArea.AxisY.UnitMinor
                prevY2Major = Chart.ChartArea.AxisY2.UnitMajor
                prevY2Minor = Chart.ChartArea.AxisY2.UnitMinor
            End If

            ' When changing to Normal View
            If Me.WindowState = FormWindowState.Normal AndAlso
               LastWindowState = FormWindowState.Maximized AndAlso Chart IsNot Nothing Then
                ' Restore previous values
                Chart.ChartArea.AxisX.UnitMajor = prevXMajor
                Chart.ChartArea.AxisX.UnitMinor = prevXMinor
                Chart.ChartArea.AxisY.UnitMajor = prevYMajor
                Chart.ChartArea.AxisY.UnitMinor = prevYMinor
                Chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                Chart.ChartArea.AxisY2.UnitMinor = prevY2Minor

                ' After the saved units are written back, automatic major, minor and origin
                ' settings are switched on again for all three axes.
                Chart.ChartArea.AxisX.AutoMajor = True
                Chart.ChartArea.AxisX.AutoMinor = True
                Chart.ChartArea.AxisX.AutoOrigin = True
                Chart.ChartArea.AxisY.AutoMajor = True
                Chart.ChartArea.AxisY.AutoMinor = True
                Chart.ChartArea.AxisY.AutoOrigin = True
                Chart.ChartArea.AxisY2.AutoMajor = True
                Chart.ChartArea.AxisY2.AutoMinor = True
                Chart.ChartArea.AxisY2.AutoOrigin = True

                Update()
                Me.Refresh()
            End If

            ' Store last known state change
            LastWindowState = Me.WindowState
        End If
    End Sub

End Class
End Namespace
