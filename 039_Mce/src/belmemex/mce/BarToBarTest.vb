' Runs a bar-to-bar test on the selected asset section in a Windows Forms dialog. It shows a grid
' of bar ranges, a chart and an asset name plate, and offers to save the results when the form
' closes. FormInitialize must run after the constructor; it reads the active selection and setup
' data and builds the grid through FillOutDataGrid. ButtonTest_Click then starts tests, and
' EndTest grows the grid past the recommended bar count. The parallel arrays _tested and
' _testValues hold one slot per grid data row, and grid row n holds bar index n-1. On close,
' CloseBarToBarTest closes the comm port and hands those arrays to ClsSaveMCEData, and FormClosed
' reports the end to the run component.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Math

Imports belmemex.util
Imports belmemex.util.Spreads

Namespace belmemex.mce
Partial Public Class BarToBarTest
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Write-only hook that stores whatever object the caller passes into TestSelection; nothing in
    ''' this form reads it back.
    ''' </summary>
    Public WriteOnly Property setTestSelectionRef As Object
        Set(ByVal value As Object)
            TestSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Sets up the form from UI.activeSelection and test_setup_dataset and must be called once
    ''' after New. Any failure in here, such as a missing setup row, is caught at the end and leaves
    ''' ButtonTest disabled, so a half-initialized form cannot start a test.
    ''' </summary>
    Public Sub FormInitialize(ByVal mode_value As Byte, _
                ByVal test_setup_dataset As DataSet)

        Try
            ' Late-bound run component; FinishTest and CloseCommport are called on it later, so it
            ' must be resolved before the form can close.
            _mceRunRef = UI.getcomponentref("MCERunNet")

            spreads.defaultGridSetup(DataGrid, FarPoint.Win.Spread.OperationMode.ReadOnly)

            _assetManager = UI.getComponentRef("AssetManager")

            Me.CenterToParent()

            ' Resets the test counters and flags so a reused form starts with no completed tests
            ' and row 0 as the current test row.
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
            _belmemexAssetSectionName = UI.activeSelection.test.belmemex_as_sect_name 'name of component
            _belmemexTechClassName = UI.activeSelection.test.belmemex_class_name
            _belmemexAssetSectionId = UI.activeSelection.test.belmemex_as_sect_id
            _testTypeId = UI.activeSelection.test.test_type_id
            _healthLevelName = UI.activeSelection.asset.belmemex_health_name
            _healthLevelID = UI.activeSelection.asset.lc_health_level_id
            ' The stored colour code is a string, so it is turned into an integer colour here.
            _healthLevelColor = General.convertRGBStringToInteger(UI.activeSelection.asset.lc_color_code)
            _testName = UI.activeSelection.test.test_name
            _assetName = UI.activeSelection.asset.name

            ' Takes the first setup row that matches this section, this test type and ts_nc_id
            ' '20'. If no row matches, indexing (0) throws and the Catch below disables testing.
            ' The value is assigned into an Integer field by implicit conversion.
            _spanValue = test_setup_dataset.Tables("q_belmemex_ts_num_data_by_asset").Select("belmemex_as_sect_id = '" & _belmemexAssetSectionId & "' and test_type_id = '" & _testTypeId & "' and ts_nc_id = '20'")(0).Item("data_value")
            lblValSpan.Text = _spanValue
            txtValSpan.Text = _spanValue

            _asDBId = UI.activeSelection.asset.as_db_id 'database id
            _asDBSite = UI.activeSelection.asset.as_db_site 'database site
            _asTypeCode = UI.activeSelection.asset.as_type_code 'asset type

            ' Builds the File and Edit menus before anything can set _fileMenu or _viewMenu
            ' enabled state.
            initMenu()

            Dim displaydatetime As DateTime

            displaydatetime = Now
            ' Local time is converted to UTC first, and both the display string and the stored
            ' _gmtDateTime are derived from that UTC value.
            displaydatetime = displaydatetime.ToUniversalTime()

            _displayDateTime = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(displaydatetime)
            _gmtDateTime = General.convertTestDateTime(CType(displaydatetime, String), _testTypeId)

            Me.Text = MultiLang.TranslateFormat("Bar To Bar Test ({0} - {1}", _assetName, _displayDateTime)

            lblValMotSect.Text = _belmemexAssetSectionName

            ConditionCodeControl1.Initialize(References, References.ActiveAsset, Nothing)

            Dim getBelmeMexAssetSummaryListDataSet As DataSet = PdO.getBelmeMexAssetSummaryList(_assetOrgSite, _assetUUID)

            ' Aquí se agrega el panel con los datos básicos del activo.
            Dim namePlate As Panel

            ' The returned panel's first child is taken as the FarPoint spread for the name plate,
            ' so CreateNamePlatePanel must put the grid at Controls(0).
            namePlate = CreateNamePlatePanel(UI, getBelmeMexAssetSummaryListDataSet,
                                             True, False, True, Nothing, True,
                                             Nothing)

            _gridNamePlate = CType(namePlate.Controls(0), FarPoint.Win.Spread.FpSpread)
            PanelNamePlate.Controls.Add(namePlate)
            namePlate.Dock = DockStyle.Fill

            _charting = UI.getComponentRef("Charting")
            ' Prepares the chart on chart group _chGroup_Prm (0), the same group later used for
            ' zoom and slider scrolling.
            _charting.GraphBarToBar_InitTest(Chart, _chGroup_Prm)

            ' Fills _calValue for the current location and the hardware's ZNumber.
            ClsUtil.GetCalValues(References.Location, _calValue, UI.ActiveSelection.hardWare.ZNumber)

            ' _barCount starts at 1000 and _inputBar keeps that number as the recommended count.
            ' EndTest compares the two to ask only once before going past it.
            _scaleFactor = 0.01
            _barCount = 1000
            _inputBar = _barCount
            _testAndContinue = False

            Dim isPractice As Boolean

            isPractice = UI.ActiveSelection.isPractice

            ' Practice sessions expose the practice lead button and the test-and-continue option,
            ' and start with _leadUp True.
            If isPractice Then
                ButtonPractice.Enabled = True
                ButtonPractice.Visible = True
                chkTestAndContinue.Enabled = True
                chkTestAndContinue.Visible = True
                _leadUp = True
            End If

            ' The grid must be sized before HighLightRow, because HighLightRow indexes rows
            ' _previousRow+1 and _testRow+1, which exist only after FillOutDataGrid adds
            ' _barCount+1 rows.
            FillOutDataGrid()

            HighLightRow()

            Dim rows As DataRow()
            rows = test_setup_dataset.Tables("q_belmemex_ts_test_locations_by_asset_id").Select(
                  "test_type_id = '" & _testTypeId & "' and belmemex_as_sect_id = '" & _belmemexAssetSectionId & "'")

            ' As with the span lookup, an empty match throws here and falls into the Catch.
            _testLocID = CInt(rows(0).Item("test_loc_item_id"))

            Dim runningInSimplified As Boolean
            runningInSimplified = UI.runningInSimplified

            ' In simplified mode the shared control panel buttons are set for this test and the
            ' form's own Exit button is hidden, so the panel's GoBack is the visible exit.
            If runningInSimplified = True Then
                Dim enableState As New SimpleControlPanelButtonsState(True)

                With enableState
                    .ComposeNote.SetValues(True, False)
                    .GoBack.SetValues(True, True)
                    .TestSelection.SetValues(False, False)
                    .FaultZone.SetValues(False, False)
                    .TestHistory.SetValues(False, False)
                    .MessageCenter.SetValues(True, False)
                End With
                UI.simplifiedmenucontroller.SetButtonEnabledState(enableState)
                ButtonExit.Visible = False
            End If
        Catch ex As Exception
            ' The error is reported and ButtonTest is turned off. The form stays open so the user
            ' can still exit.
            Debug.DisplayError(ex, "")
            ButtonTest.Enabled = False
            MessageBox.Show(MultiLang.Translate("Error initializing form"),
                            MultiLang.Translate("Bar To Bar Test"), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Each time the form gets focus it records itself as the selected open form, using its hash
    ''' code, and marks the Mce selection group active.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        UI.OpenFormData.GetInstance().selectedForm = Me.GetHashCode()
        UI.activeFormSelectionGroup = Mce.name
        MyBase.OnGotFocus(e)
    End Sub

    ''' <summary>
    ''' Only _exitMenu is added under File, and only Compose Message (Ctrl+M) under Edit. _fileMenu
    ''' and _viewMenu keep references, because DissableMenuBar and EnableMenuBar toggle them and the
    ''' click handlers check their Enabled flags.
    ''' </summary>
    Private Sub initMenu()
        _fileMenu = _menuBar.Items.Add(String.Concat("&", MultiLang.Translate("File")))
        Dim showInClipBoardMenu As New ToolStripMenuItem(MultiLang.Translate("Show In Clipboard"), Nothing, AddressOf Me.showInClipBoardMenu_Click)
        Dim printPreviewMenu As New ToolStripMenuItem(MultiLang.Translate("Print Preview"), Nothing, AddressOf Me.printPreviewMenu_Click)
        Dim printMenu As New ToolStripMenuItem(MultiLang.Translate("Print..."), Nothing, AddressOf Me.printMenu_Click)
        Dim saveAsExcelMenu As New ToolStripMenuItem(MultiLang.Translate("Save Graph Data as Excel..."), Nothing, AddressOf Me.saveAsExcelMenu_Click)
        _fileMenu.DropDownItems.Add(_exitMenu)

        _viewMenu = _menuBar.Items.Add(MultiLang.Translate("Edit"))
        Dim notesMenu As New ToolStripMenuItem(MultiLang.Translate("Compose Message"), Nothing, AddressOf Me.NotesMenu_Click, Keys.Control Or Keys.M)
        _viewMenu.DropDownItems.Add(notesMenu)

        Controls.Add(_menuBar)
        ' Setting MainMenuStrip makes this strip the form's menu, which lets its shortcut keys
        ' reach the form.
        MainMenuStrip = _menuBar
    End Sub

    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub saveBitmapMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub printMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes False, the direct-print path; printPreviewMenu_Click passes True for preview.
        print(False)
    End Sub

    Private Sub printPreviewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        print(True)
    End Sub

    Private Sub saveAsExcelMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>
    ''' The Enabled check keeps the Ctrl+X shortcut from closing the form while DissableMenuBar has
    ''' the File menu turned off during a test.
    ''' </summary>
    Private Sub exitMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _fileMenu.Enabled = True Then
            ButtonExit_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Composes a diagnostic message for this asset section and test type through the late-bound
    ''' Messaging component. It is ignored while the Edit menu is disabled, and errors are only
    ''' shown, never rethrown.
    ''' </summary>
    Private Sub NotesMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        If _viewMenu.Enabled = True Then
            Dim messagingdialog As Object
            Dim dialogdata As New methodInterfaceObjects.composeDiagnosticMsg
            Try
                messagingdialog = UI.getComponentRef("Messaging")
                dialogdata.AssetOrgSite = _assetOrgSite
                ' Message type 1 is sent as a string, as are the numeric ids, because the dialog
                ' data carries string fields.
                dialogdata.MsgTypeId = CStr(1)
                dialogdata.BelmemexAssetSectionId = CStr(_belmemexAssetSectionId)
                dialogdata.TestTypeID = CStr(_testTypeId)
                dialogdata.AssetName = _assetName
                dialogdata.AssetUUID = _assetUUID
                messagingdialog.methodInterface("composeDiagnosticMsg", dialogdata)
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' InitializeComponent creates the controls, so it must run before FormInitialize touches any
    ''' of them.
    ''' </summary>
    Public Sub New(ByRef reference_object As ReferenceObjects)
        MyBase.New(reference_object, True)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub


    Private _measurement As Double
    Private _debugMessage As String
    ''' <summary>
    ''' Calibration values filled by ClsUtil.GetCalValues during FormInitialize.
    ''' </summary>
    Private _calValue() As Single
    Private _assetName As String
    Private _testName As String
    Private _assetEquipment As String
    Private _assetOrgSite As String
    Private _assetUUID As String
    ''' <summary>
    ''' Span in bars shown as the second number of each grid label. Span edits keep it within 0 to
    ''' 2500, and changing it rebuilds the grid.
    ''' </summary>
    Private _spanValue As Integer
    Private _agentName As String
    Private _assetLocation As String
    Private _belmemexTechClassName As String
    Private _belmemexAssetSectionId As Integer
    Private _belmemexAssetSectionName As String

    Private _healthLevelName As String

    Private _healthLevelID As Integer
    Private _healthLevelColor As Integer

    'asset location ID
    Private _assetLocationID As Integer

    'isbaseline 
    Private _isBaseline As Boolean

    'test type ID
    Private _testTypeId As Integer

    ''' <summary>
    ''' Starts as a plain Object and is replaced in FormInitialize by the run component, on which
    ''' FinishTest and CloseCommport are late-bound.
    ''' </summary>
    Private _mceRunRef As Object = New Object

    'possible an enum
    Private _chGroup_Prm As Byte = 0
    Private _chGroup_Sec As UInt16 = 1

    Private _unitID As Integer
    Private _asDBId As String
    Private _asDBSite As String
    Private _asTypeCode As String
    Private _maxRow As Integer
    ''' <summary>
    ''' Bar index last painted by HighLightRow; it is cleared back to white on the next highlight.
    ''' </summary>
    Private _previousRow As Integer
    ''' <summary>
    ''' Zero-based bar index of the current test, so its grid row is _testRow + 1.
    ''' </summary>
    Private _testRow As Integer
    Private _testsCompleted As Integer
    ''' <summary>
    ''' Number of bar rows in the grid and slots in _tested and _testValues. It grows by one for
    ''' each EndTest extension.
    ''' </summary>
    Private _barCount As Integer
    Private _scaleFactor As Single
    ''' <summary>
    ''' Measured value per bar index; FillOutDataGrid reallocates it, which zeroes every entry.
    ''' </summary>
    Private _testValues As Single()
    Private _inputBar As Integer
    ''' <summary>
    ''' Per-bar flag marking which bars have a result; it is reset to all False whenever the grid is
    ''' rebuilt.
    ''' </summary>
    Private _tested As Boolean()
    Private _isPaused As Boolean
    Private _autoTest As Boolean
    ''' <summary>
    ''' Set by CloseBarToBarTest once closing is allowed. FinishTest receives it, and TestStartError
    ''' does nothing after it is set.
    ''' </summary>
    Private _testEnded As Boolean
    Private _gmtDateTime As String
    Private _displayDateTime As String
    Private _inPracticeMode As Boolean
    Private _inTest As Boolean
    Private _testLocID As Integer
    ''' <summary>
    ''' Practice lead state toggled by ButtonPractice_Click.
    ''' </summary>
    Private _leadUp As Boolean
    Private _reBar As New ToolStripMenuItem
    Private _menuBar As New MenuStrip
    ''' <summary>
    ''' Field initializer builds the Exit item with the Ctrl+X shortcut. It is hidden, not just
    ''' disabled, during tests and while saving.
    ''' </summary>
    Private _exitMenu As New ToolStripMenuItem(MultiLang.Translate("Exit"), Nothing, AddressOf Me.exitMenu_Click, Keys.Control Or Keys.X)
    ''' <summary>
    ''' Starts as Minimized so the first Resize only records the real state, since neither
    ''' Normal/Maximized branch matches.
    ''' </summary>
    Private LastWindowState As FormWindowState = FormWindowState.Minimized
    Private _testAndContinue As Boolean

    ''' <summary>
    ''' Read-only accessors return the fields directly. Values that change after FormInitialize,
    ''' such as _spanValue, are seen as they are at the moment of the call.
    ''' </summary>
    Public ReadOnly Property BarAssetSiteId() As String
        Get
            BarAssetSiteId = _assetOrgSite
        End Get
    End Property

    Public ReadOnly Property BarAssetUUID() As String
        Get
            BarAssetUUID = _assetUUID
        End Get
    End Property

    Public ReadOnly Property BarGMTDateTime() As String
        Get
            BarGMTDateTime = _gmtDateTime
        End Get
    End Property

    Public ReadOnly Property BarBelmemexAssetSectionId() As Integer
        Get
            BarBelmemexAssetSectionId = _belmemexAssetSectionId
        End Get
    End Property


    Public ReadOnly Property BarBelmemexTechClassName() As String
        Get
            BarBelmemexTechClassName = _belmemexTechClassName
        End Get
    End Property

    ''' <summary>
    ''' Always returns 1 rather than a stored field.
    ''' </summary>
    Public ReadOnly Property BarBelmemexTechClassId() As Integer
        Get
            BarBelmemexTechClassId = 1
        End Get
    End Property

    Public ReadOnly Property BarTestTypeId() As Integer
        Get
            BarTestTypeId = _testTypeId
        End Get
    End Property

    Public ReadOnly Property BarUnitID() As Integer
        Get
            BarUnitID = _unitID
        End Get
    End Property

    Public ReadOnly Property BarIsBaseline() As Boolean
        Get
            BarIsBaseline = _isBaseline
        End Get
    End Property

    Public ReadOnly Property BarAgentName() As String
        Get
            BarAgentName = _agentName
        End Get
    End Property

    Public ReadOnly Property BarSpanValue() As Integer
        Get
            BarSpanValue = _spanValue
        End Get
    End Property

    Public ReadOnly Property GetTestLocID() As Integer
        Get
            GetTestLocID = _testLocID
        End Get
    End Property

    ''' <summary>
    ''' FormClosed follows FormClosing, so by here CloseBarToBarTest has already set _testEnded to
    ''' True.
    ''' </summary>
    Private Sub BarToBarTest_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _mceRunRef.FinishTest(Now, _testEnded)
    End Sub

    ''' <summary>
    ''' A False result, which comes only from choosing Cancel at the save prompt, cancels the close.
    ''' </summary>
    Private Sub BarToBarTest_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = Not CloseBarToBarTest()
    End Sub

    ''' <summary>
    ''' Acts only on real window state changes. Entering Maximized from Normal saves the chart axis
    ''' units, and returning to Normal from Maximized restores them. Changes involving Minimized are
    ''' only recorded.
    ''' </summary>
    Private Sub BarToBarTest_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        If Me.WindowState <> LastWindowState Then

            If Me.WindowState = FormWindowState.Maximized AndAlso LastWindowState = FormWindowState.Normal Then

                If Chart IsNot Nothing Then

                    prevXMajor = Chart.ChartArea.AxisX.UnitMajor
                    prevXMinor = Chart.ChartArea.AxisX.UnitMinor
                    prevYMajor = Chart.ChartArea.AxisY.UnitMajor
                    prevYMinor = Chart.ChartArea.AxisY.UnitMinor
                    prevY2Major = Chart.ChartArea.AxisY2.UnitMajor
                    prevY2Minor = Chart.ChartArea.AxisY2.UnitMinor

                End If

            End If

            If Me.WindowState = FormWindowState.Normal AndAlso LastWindowState = FormWindowState.Maximized Then

                If Chart IsNot Nothing Then

                    Chart.ChartArea.AxisX.UnitMajor = prevXMajor
                    Chart.ChartArea.AxisX.UnitMinor = prevXMinor
                    Chart.ChartArea.AxisY.UnitMajor = prevYMajor
                    Chart.ChartArea.AxisY.UnitMinor = prevYMinor
                    Chart.ChartArea.AxisY2.UnitMajor = prevY2Major
                    Chart.ChartArea.AxisY2.UnitMinor = prevY2Minor
                    ' After the saved units are restored, the axes are set back to automatic units
                    ' and origin, and the form is redrawn.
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

            End If

            LastWindowState = Me.WindowState

        End If

    End Sub

    ''' <summary>
    ''' Toggles the lead state and sets the button text to the next action. When leads become down
    ''' (False) the button offers Raise Leads, and the reverse.
    ''' </summary>
    Private Sub ButtonPractice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonPractice.Click

        If _leadUp Then
            _leadUp = False
            ButtonPractice.Text = MultiLang.Translate("Raise Leads")
        Else
            _leadUp = True
            ButtonPractice.Text = MultiLang.Translate("Lower Leads")
        End If

    End Sub

    ''' <summary>
    ''' Locks the controls that could change state mid-test, including Exit, Pause, New Span and
    ''' both menus. Of the shown code, only TestStartError turns them back on.
    ''' </summary>
    Private Sub ButtonTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
        ButtonTest.Enabled = False
        ButtonExit.Enabled = False
        _exitMenu.Visible = False
        ButtonPause.Enabled = False
        ButtonNewSpan.Enabled = False
        DissableMenuBar()

        ' One-time setup on the first test only: practice notice, span lock and chart start-up.
        If (_testsCompleted = 0) Then
            If UI.ActiveSelection.isPractice Then
                MsgBox(MultiLang.Translate("Simulated data will be captured in practice mode."),
                       MsgBoxStyle.OkOnly, MultiLang.Translate("Practice Mode"))

            End If
            ' The span is frozen once testing begins, because changing it calls FillOutDataGrid,
            ' which reallocates _tested and _testValues and would discard results.
            txtValSpan.Enabled = False
            lblValSpan.Visible = True
            txtValSpan.Visible = False
            StartUpCharts()
        End If

        RunTest()
    End Sub

    ''' <summary>
    ''' Applies the span typed in txtValSpan. Unparsable text restores the current span. Values are
    ''' clamped to 0..2500, so 3000 becomes 2500 and -5 becomes 0, and then CInt rounds, so 12.6
    ''' becomes 13.
    ''' </summary>
    Private Sub ButtonNewSpan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNewSpan.Click
        Dim s As Single
        Try
            s = CType(txtValSpan.Text, Single)
        Catch ex As Exception
            MsgBox(MultiLang.Translate("Please enter a valid number."), MsgBoxStyle.OkOnly, MultiLang.Translate("RIC Test"))
            txtValSpan.Text = _spanValue
            Return
        End Try

        If s < 0 Then
            s = 0
        ElseIf (s > 2500) Then
            s = 2500
        End If

        ' The grid is rebuilt only when the value differs. Rebuilding resets every bar's tested
        ' flag and value.
        If _spanValue <> s Then
            _spanValue = CInt(s)
            FillOutDataGrid()
            lblValSpan.Text = _spanValue
        End If
    End Sub

    ''' <summary>
    ''' Returns whether the form may close. The comm port is closed first in every case, then a save
    ''' is offered if any test completed. Only Cancel at that prompt returns False; both No and a
    ''' failed save still allow the close.
    ''' </summary>
    Private Function CloseBarToBarTest() As Boolean
        'shutdown pdaq after test
        Dim shutdownStatus As Integer

        Try
            ' A status of 1 counts as a clean shutdown. Any other status is reported, but closing
            ' goes on.
            shutdownStatus = CType(_mceRunRef.CloseCommport(UI.ActiveSelection.isPractice), Integer)

            If shutdownStatus <> 1 Then
                Debug.WriteLine(String.Format("Closing commport: ExecutionStatus: {0}", shutdownStatus))
                MessageBox.Show(MultiLang.Translate("An error occurred while attempting to close the comm port."), _
                               MultiLang.Translate("Communication Error"), _
                               MessageBoxButtons.OK, _
                               MessageBoxIcon.Error)

            End If

        Catch ex As Exception
            ' In development mode the stack trace is also shown before the translated error.
            If UI.DevelopmentMode Then
                MessageBox.Show("DEV: " & ex.StackTrace)
            End If

            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to close the comm port: ") _
                            & ex.Message, _
                            MultiLang.Translate("Communication Error"), _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        End Try

        'Ask if user wants to save test data
        If _testsCompleted > 0 Then

            ' Yes, No and Cancel map to save, discard and stay open; the first button, Yes, is the
            ' default.
            Dim response As DialogResult
            response = MessageBox.Show(MultiLang.Translate("Do you want to save test data?"), _
                                       MultiLang.Translate("Save Test Data"), _
                                       MessageBoxButtons.YesNoCancel, _
                                       MessageBoxIcon.Question, _
                                       MessageBoxDefaultButton.Button1)

            If response = System.Windows.Forms.DialogResult.Cancel Then
                Return False
            ElseIf response = System.Windows.Forms.DialogResult.Yes Then
                'Save test data
                ButtonExit.Enabled = False
                _exitMenu.Visible = False
                DissableMenuBar()

                Dim saveMCEData As ClsSaveMCEData
                Dim ok As Boolean

                saveMCEData = New ClsSaveMCEData(References)
                ' Cursor.Current = Cursors.WaitCursor saca el Cursor de Espera y pone el Cursor default
                Cursor = Cursors.WaitCursor
                saveMCEData.setParentForm = Me

                ' Passes both parallel arrays and _maxRow, the current bar count, so the save sees
                ' the grid as last sized. The wait cursor covers only this call.
                ok = saveMCEData.SaveBARTest(_testValues, _tested, _maxRow)
                Cursor = Cursors.Default

                If ok Then
                    ' After a successful save, a test message is also created for this asset,
                    ' section and test type.
                    MessageBox.Show(MultiLang.Translate("Save Completed"),
                                    MultiLang.Translate("Save Completed"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)

                    'just need asset id and section id
                    saveMCEData.createTestMessage(UI.activeSelection.asset.asset_org_site,
                                                  UI.activeSelection.asset.asset_UUID,
                                                  _belmemexAssetSectionId,
                                                  _testTypeId,
                                                  _assetName)
                Else
                    MessageBox.Show(MultiLang.Translate("Test Save Failed"),
                                    MultiLang.Translate("Save Test Data"),
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error)
                End If
            End If
        End If

        ' Reached for both Yes and No, and also when nothing was tested, so FinishTest always
        ' receives True once the close goes ahead.
        _testEnded = True
        Return True

    End Function

    Private Sub ButtonExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Same validation and clamping as ButtonNewSpan_Click, triggered by releasing Enter in the
    ''' span box.
    ''' </summary>
    Private Sub txtValSpan_ReturnIndexChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtValSpan.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim s As Single
            Try
                s = CType(txtValSpan.Text, Single)
            Catch ex As Exception
                MsgBox(MultiLang.Translate("Please enter a valid number."), MsgBoxStyle.OkOnly, MultiLang.Translate("RIC Test"))
                txtValSpan.Text = _spanValue
                Return
            End Try

            If s < 0 Then
                s = 0
            ElseIf (s > 2500) Then
                s = 2500
            End If

            If _spanValue <> s Then
                _spanValue = CInt(s)
                FillOutDataGrid()
                lblValSpan.Text = _spanValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick the current bar by clicking a grid row; clicks are ignored while a test
    ''' runs.
    ''' </summary>
    Private Sub DataGrid_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGrid.MouseUp
        If _inTest Then
            Return
        End If

        Dim index As Integer

        ' Grid row minus one gives the bar index, so clicking row 5 selects bar 4. Row 0 gives -1
        ' and is ignored.
        index = DataGrid.ActiveSheet.ActiveCell.Row.Index - 1
        If index < 0 Then
            Return
        End If

        _testRow = index
        MoveVerticleLine()
        HighLightRow()
    End Sub

    ''' <summary>
    ''' Adds one more bar to the test. FillOutDataGrid reallocates both arrays, so existing results
    ''' are copied out, the grid is regrown, and the results are copied back into indices
    ''' 0..lastBar. The new last slot is left untested with value 0.
    ''' </summary>
    Private Sub EndTest()
        Dim extraTest(_barCount - 1) As Boolean
        Dim extraValue(_barCount - 1) As Single
        Dim i As Integer
        Dim lastBar As Integer = _barCount - 1

        ' The user is asked only on the first extension, while _barCount still equals _inputBar.
        ' For example, with 1000 bars and Yes the count becomes 1001, and later calls extend
        ' without asking. No leaves everything unchanged.
        If _barCount = _inputBar Then
            If MessageBox.Show(MultiLang.TranslateFormat("End of recommended test.{0}{1}Do you want to continue?", Microsoft.VisualBasic.ControlChars.Cr, Microsoft.VisualBasic.ControlChars.Lf), MultiLang.Translate("Bar To Bar Test"), MessageBoxButtons.YesNo) = DialogResult.Yes Then
                For i = 0 To lastBar
                    extraTest(i) = _tested(i)
                    extraValue(i) = _testValues(i)
                Next

                ' The current test row moves to the new bar, so the next test measures the added
                ' row.
                _barCount += 1

                FillOutDataGrid()

                _testRow += 1
                HighLightRow()

                For i = 0 To lastBar
                    _tested(i) = extraTest(i)
                    _testValues(i) = extraValue(i)
                Next
            End If
        Else
            For i = 0 To lastBar
                extraTest(i) = _tested(i)
                extraValue(i) = _testValues(i)
            Next

            _barCount += 1

            FillOutDataGrid()

            _testRow += 1
            HighLightRow()

            For i = 0 To lastBar
                _tested(i) = extraTest(i)
                _testValues(i) = extraValue(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Repaints the previous test row white and the current one light steel blue, using the +1 row
    ''' offset. The current row is painted last, so it stays highlighted when the two are the same,
    ''' and the sheet's active row ends on the current test.
    ''' </summary>
    Private Sub HighLightRow()
        Dim sheet As FarPoint.Win.Spread.SheetView

        sheet = DataGrid.ActiveSheet

        sheet.ActiveRowIndex = _previousRow + 1
        sheet.ActiveRow.BackColor = Color.White

        sheet.ActiveRowIndex = _testRow + 1
        sheet.ActiveRow.BackColor = Color.LightSteelBlue
        _previousRow = _testRow
    End Sub

    ''' <summary>
    ''' Reports a failure to start or run a test and restores the controls that ButtonTest_Click
    ''' locked. It does nothing once the form has ended the test.
    ''' </summary>
    Private Sub TestStartError(ByVal message_value As String)
        If _testEnded Then
            Return
        End If

        Dim returnStatus As Integer

        ' The comm port is closed here only when no test has completed yet.
        If _testsCompleted = 0 Then
            returnStatus = CType(_mceRunRef.CloseCommport(UI.ActiveSelection.isPractice), Integer)
        End If

        ' A supplied message is shown in the progress label and in a warning box, using the
        ' translated message as the title. Without one, a generic communication failure text goes
        ' into the label only.
        If message_value <> Nothing Then
            lblTestProgress.Text = message_value

            MessageBox.Show(message_value, MultiLang.Translate(message_value), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            lblTestProgress.Text = MultiLang.Translate("Could not communicate with tester")
        End If

        ButtonPause.Enabled = False
        ButtonExit.Enabled = True
        ButtonTest.Enabled = True
        _exitMenu.Visible = True
        EnableMenuBar()
    End Sub

    ''' <summary>
    ''' Sizes the grid to _barCount data rows plus row 0 and labels each data row with its bar
    ''' range. Row i+1 reads "i+1 - i+1+span", so with a span of 10 the rows run "1 - 11" up to
    ''' "1000 - 1010". It also reallocates _tested and _testValues to _barCount slots and sets
    ''' _maxRow.
    ''' </summary>
    Private Sub FillOutDataGrid()
        Dim topBar As Integer
        Dim bottomBar As Integer = 0
        Dim startBar As Integer
        Dim endBar As Integer
        Dim i As Integer
        Dim currentRowCount As Integer
        Dim newRowCount As Integer
        Dim span As Integer
        Dim text As String

        topBar = _barCount
        span = _spanValue
        currentRowCount = DataGrid.ActiveSheet.RowCount
        newRowCount = topBar

        ' Rows are removed from, or added at, the end one at a time until the count is exactly
        ' _barCount + 1, which keeps existing row positions.
        If currentRowCount > newRowCount + 1 Then
            While DataGrid.ActiveSheet.RowCount > newRowCount + 1
                currentRowCount = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.RemoveRows(currentRowCount - 1, 1)
            End While
        ElseIf currentRowCount < newRowCount + 1 Then
            While DataGrid.ActiveSheet.RowCount < newRowCount + 1
                currentRowCount = DataGrid.ActiveSheet.RowCount
                DataGrid.ActiveSheet.AddRows(currentRowCount, 1)
            End While
        End If

        ' Reallocation without Preserve drops every earlier result, which is why EndTest saves and
        ' restores the arrays around this call.
        ReDim _tested(newRowCount - 1)
        For i = 0 To newRowCount - 1
            startBar = i + 1
            endBar = i + 1 + _spanValue

            text = startBar.ToString + " - " + endBar.ToString

            DataGrid.ActiveSheet.Cells(i + 1, 0).Text = text
            _tested(i) = False
        Next i

        ' Scrolls the grid back to the top-left cell after relabelling.
        DataGrid.ShowCell(0, 0, 0, 0, FarPoint.Win.Spread.VerticalPosition.Top, FarPoint.Win.Spread.HorizontalPosition.Left)
        ReDim _testValues(newRowCount - 1)

        _maxRow = topBar
    End Sub

    ''' <summary>
    ''' Pairs with EnableMenuBar. It disables both menus, which the click handlers check, and tells
    ''' the UI a test is in progress.
    ''' </summary>
    Private Sub DissableMenuBar()
        _fileMenu.Enabled = False
        _viewMenu.Enabled = False
        UI.testinprogress()
    End Sub

    Private Sub EnableMenuBar()
        _fileMenu.Enabled = True
        _viewMenu.Enabled = True
        UI.testEnded()
    End Sub

    ''' <summary>
    ''' Zooms the chart's X axis on the primary group to the chosen scale index and syncs the
    ''' slider.
    ''' </summary>
    Private Sub cboScale_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScale.SelectedIndexChanged
        _charting.ChartZoom(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroup_Prm), cboScale.SelectedIndex, GraphSlider)
    End Sub

    ''' <summary>
    ''' Scrolls the X axis of the primary group to the slider position.
    ''' </summary>
    Private Sub GraphSlider_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GraphSlider.ValueChanged
        _charting.SliderScroll(Chart.ChartArea.AxisX, Chart.ChartGroups(_chGroup_Prm), GraphSlider)
    End Sub

    ''' <summary>
    ''' Appends report header rows to _chartDS's ReportInfo table. Display names come from row 0 of
    ''' the DataAnalysis_Header label definitions. CreatedDate is today's date as MM/dd/yyyy, and
    ''' TestDate is the display time captured in FormInitialize.
    ''' </summary>
    Private Sub AddReportInfo()
        Dim table As System.Data.DataTable = _chartDS.Tables("ReportInfo")
        Dim row As DataRow
        Dim reportDs As DataSet

        reportDs = Report.getReportLabelDef()

        row = table.NewRow
        row.Item("Name") = "Title"
        row.Item("Display_Name") = reportDs.Tables("DataAnalysis_Header").Rows(0).Item("Title")
        row.Item("Value") = Me.Text
        table.Rows.Add(row)

        row = table.NewRow
        row.Item("Name") = "TestName"
        row.Item("Display_Name") = reportDs.Tables("DataAnalysis_Header").Rows(0).Item("TestName")
        row.Item("Value") = _testName
        table.Rows.Add(row)

        row = table.NewRow
        row.Item("Name") = "Reporter"
        row.Item("Display_Name") = reportDs.Tables("DataAnalysis_Header").Rows(0).Item("Reporter")
        row.Item("Value") = _agentName
        table.Rows.Add(row)

        row = table.NewRow
        row.Item("Name") = "CreatedDate"
        row.Item("Display_Name") = reportDs.Tables("DataAnalysis_Header").Rows(0).Item("CreatedDate")
        row.Item("Value") = Format(Now, "MM/dd/yyyy")
        table.Rows.Add(row)

        row = table.NewRow
        row.Item("Name") = "TestDate"
        row.Item("Display_Name") = reportDs.Tables("DataAnalysis_Header").Rows(0).Item("TestDate")
        row.Item("Value") = _displayDateTime
        table.Rows.Add(row)

        row = table.NewRow
        row.Item("Name") = "AssetName"
        row.Item("Display_Name") = reportDs.Tables("DataAnalysis_Header").Rows(0).Item("AssetName")
        row.Item("Value") = _assetName
        table.Rows.Add(row)

        row = table.NewRow
        row.Item("Name") = "AssetLocation"
        row.Item("Display_Name") = reportDs.Tables("DataAnalysis_Header").Rows(0).Item("AssetLocation")
        row.Item("Value") = _assetLocation
        table.Rows.Add(row)

    End Sub

    ''' <summary>
    ''' Adds a single GraphInfo row describing the bar chart as an XY plot of bars, with a
    ''' translated scale label and an empty scale value.
    ''' </summary>
    Private Sub AddGraphInfo()
        Dim table As System.Data.DataTable = _chartDS.Tables("GraphInfo")
        Dim row As DataRow
        Dim reportDs As DataSet

        reportDs = Report.getReportLabelDef()

        row = table.NewRow
        row.Item("ShowGraph") = "True"
        row.Item("Name") = "Bar To Bar"
        row.Item("Type") = "XYPlot"
        row.Item("Displayed_Data") = "Bars"
        row.Item("Scale_Display_Name") = reportDs.Tables("DataAnalysis_Report").Rows(0).Item("GraphScale")
        row.Item("Scale") = ""
        table.Rows.Add(row)
    End Sub

    ''' <summary>
    ''' The keystroke is suppressed whenever the charting helper rejects the character for this box.
    ''' </summary>
    Private Sub txtValSpan_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValSpan.KeyPress
        e.Handled = Not _charting.TextBox_ComboBox_NumbersOnly(sender, e.KeyChar, 3, 0)
    End Sub

    ''' <summary>
    ''' While test-and-continue is checked, the practice lead button is disabled, and the flag
    ''' mirrors the check box.
    ''' </summary>
    Private Sub chkTestAndContinue_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTestAndContinue.CheckedChanged
        If chkTestAndContinue.Checked Then
            ButtonPractice.Enabled = False
            _testAndContinue = True
        Else
            ButtonPractice.Enabled = True
            _testAndContinue = False
        End If
    End Sub


End Class
End Namespace
