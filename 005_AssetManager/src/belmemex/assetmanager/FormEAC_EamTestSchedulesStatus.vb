' Shows a live status grid of the EAM units behind one controller and keeps it current from bus
' messages. getAllLiveEAMStatus resolves the controller uuid from the active segment, stores it in
' _eacUUID and requests a full listing, while init registers the form with AzureBus and opens the
' _formInitialized gate. receiveBusMessage builds _lstEams, _indexList and the grid rows from the
' first listing, then publishes once; later sync messages update single rows by name. A timer
' republishes when nothing has changed for about 20 seconds. Closing stops the timer, leaves the
' bus list and clears all list state.
Imports belmemex.util
Imports eacDefinitions
Imports ZenroLinVB
Imports ZenroLin
Imports BelteDor
Imports BelteDor.util
Imports AssetManager.util
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Linq.Enumerable



Namespace belmemex.assetmanager


Public Class FormEAC_EAMTestSchedulesStatus
    Inherits BelmemexForm

    ''' <summary>
    ''' WithEvents lets Timer_Tick attach through Handles; Tick and Interval make this the Windows
    ''' Forms timer, so ticks run on the UI thread.
    ''' </summary>
    Private WithEvents _timer As Timer

    Public _finishedTask As Boolean = False
    ''' <summary>
    ''' Controller uuid saved by getAllLiveEAMStatus. publishLiveEAMStatus uses it as the receiver
    ''' and btnCancelTest_Click uses it in its lookups. FormClosing sets it to Nothing.
    ''' </summary>
    Public _eacUUID As String
    ' The window's key in the bus list (set by AddObjectToParentList, read by RemoveObjectFromParentList).
    Public BUS_GUID_UUID As String = ""

    ' delegates
    Delegate Sub receiveBusMessageDelegate(ByVal bus_message As String, ByRef response_message As String)

    ''' <summary>
    ''' UTC time of the last change to the list, compared by Timer_Tick against a 20 second limit.
    ''' </summary>
    Public lastUpdated As DateTime


    ' reference classes
    Private _assemblyLocation As String
    ''' <summary>
    ''' Stays False until init succeeds, so receiveBusMessage ignores every message that arrives
    ''' before registration.
    ''' </summary>
    Private _formInitialized As Boolean
    Private _refs As ReferenceObjects
    ''' <summary>
    ''' One entry per EAM, keyed by name in _indexList. Closing sets it to Nothing, and the receive
    ''' paths treat Nothing as the signal to rebuild the list and clear the grid.
    ''' </summary>
    Private _lstEams As New List(Of EamStatusObj)
    ''' <summary>
    ''' Maps an EAM name to the grid row index, which the sync path also uses as the position in
    ''' _lstEams. Name-based duplicate checks keep Add from throwing on a repeated key.
    ''' </summary>
    Private _indexList As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Set after the first full listing is handled. Until then sync messages are dropped and
    ''' publishLiveEAMStatus sends nothing; FormClosing resets it.
    ''' </summary>
    Private _firstPublish As Boolean = False

    ''' <summary>
    ''' Holds the serial number from grid column 1 of the clicked row, or "" when no row is
    ''' selected.
    ''' </summary>
    Private selectedEam As String = ""

    Public WriteOnly Property setAssemblyLocationRef As String
        Set(value As String)
            _assemblyLocation = value
        End Set
    End Property

    ''' <summary>
    ''' Each call resets lastUpdated, so the 20 second countdown starts again from the call. It runs
    ''' from the constructor and again from getAllLiveEAMStatus.
    ''' </summary>
    Public Sub InitTimer()
        'set timer to check how long since last update
        lastUpdated = DateTime.Now.ToUniversalTime
        _timer = New Timer()
        _timer.Interval = 3000 'every 3 seconds check
        _timer.Start()
    End Sub

    Private Sub Timer_Tick() Handles _timer.Tick
        ' TotalSeconds is a Double and is rounded into Int32. For example, 20.4 s becomes 20 and
        ' does not publish, while 20.6 s becomes 21 and does. publishLiveEAMStatus does not touch
        ' lastUpdated, so the request repeats every 3 s tick until a listing or sync message
        ' resets it.
        Dim elapsed_time As Int32 = DateTime.Now.ToUniversalTime.Subtract(lastUpdated).TotalSeconds
        If elapsed_time > 20 Then
            'Timer is expired do action
            publishLiveEAMStatus()
        End If
    End Sub

#Region "constructor"
    ''' <summary>
    ''' The main construction path: it keeps the references for later Pdo and UI lookups and starts
    ''' the timer immediately.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True) 'initialize reference variables.

        _refs = references 'here in case we need a form specific reference variable

        InitializeComponent()
        ' Set the DataGridView control's border.
        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Cyan
        InitTimer()
    End Sub

    ''' <summary>
    ''' Must run before bus traffic is expected, because receiveBusMessage does nothing while
    ''' _formInitialized is False. If AddObjectToParentList throws, the error is shown and the gate
    ''' stays closed.
    ''' </summary>
    Sub init(Optional ByVal is_initial_start As Boolean = False)
        Try
            AzureBus.AddObjectToParentList(Me) ' have to add the object to lists before connecting to the azure bus.

            _formInitialized = True

        Catch ex As Exception
            Debug.DisplayError(ex, "error loading azure")
        End Try
    End Sub


    ''' <summary>
    ''' Designer constructor: it sets only the grid header style, with no timer, references or
    ''' initialization.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ' Set the DataGridView control's border.
        DataGridView1.EnableHeadersVisualStyles = False
        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.Cyan
    End Sub


    ''' <summary>
    ''' Restyles the TestStatus cell of every data row by its displayed text. The column must be
    ''' named "TestStatus" in the designer. Cells whose text matches none of these values keep
    ''' whatever style they already have.
    ''' </summary>
    Public Sub makePretty()
        For Each row As DataGridViewRow In DataGridView1.Rows
            If Not row.IsNewRow Then
                Dim row_status As DataGridViewCell = row.Cells("TestStatus")
                If row_status.Value = "Test In Progress" Then
                    row_status.Style.BackColor = Color.Aquamarine
                End If
                If row_status.Value = "Idle" Then
                    row_status.Style.BackColor = Color.LightBlue
                End If
                If row_status.Value = "Idle Not Scheduled" Then
                    row_status.Style.BackColor = Color.DeepSkyBlue
                    row_status.Style.ForeColor = Color.White
                End If
                If row_status.Value = "Awaiting Trigger" Then
                    row_status.Style.BackColor = Color.Green
                End If
                If row_status.Value = "Complete" Then
                    row_status.Style.BackColor = Color.Green
                End If
                If row_status.Value = "EAM Not Responding" Then
                    row_status.Style.BackColor = Color.Red
                    row_status.Style.ForeColor = Color.White
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Turns a numeric test status into display text. Callers pass string codes such as "3", which
    ''' are converted to Integer implicitly, so "3" gives "Test In Progress". A non-numeric string
    ''' throws, and any number outside 0 to 5 gives "N/A".
    ''' </summary>
    Public Function getUserMessage(code As Integer) As String
        Select Case code
            Case 0
                Return "Idle"
            Case 1
                Return "Pre-sample capturing"
            Case 2
                Return "Pre-trigger"
            Case 3
                Return "Test In Progress"
            Case 4
                Return "Complete"
            Case 5
                Return "Canceled Test"
            Case Else
                Return "N/A"
        End Select
    End Function
    ''' <summary>
    ''' Turns a test mode code string into display text. The "Offline" mode set for unreachable
    ''' units falls to Case Else and shows as "N/A". Both "4" and "N/A" map to "Not Scheduled".
    ''' </summary>
    Public Function getTestModeUserMessage(code As String) As String
        Select Case code
            Case "0"
                Return "Idle"
            Case "1"
                Return "Scheduled"
            Case "2"
                Return "Surveillance"
            Case "3"
                Return "Triggered"
            Case "4"
                Return "Not Scheduled"
            Case "5"
                Return "On Demand"
            Case "N/A"
                Return "Not Scheduled"
            Case Else
                Return "N/A"
        End Select
    End Function
    ''' <summary>
    ''' Entry point for bus messages, which may arrive on a non-UI thread. The message type is
    ''' detected by substring, so a message containing "showAllLiveEamStatus" takes the listing
    ''' branch even if it also contains the sync name. Every exception is swallowed, so a failure
    ''' partway through can leave the grid partly updated.
    ''' </summary>
    Public Sub receiveBusMessage(ByVal bus_message As String, ByRef response_message As String)
        Try
            If _formInitialized Then
                If Me.InvokeRequired Then
                    Dim d As New receiveBusMessageDelegate(AddressOf receiveBusMessage)

                    ' Invoke blocks until the UI thread has run this same method with the same
                    ' arguments, and the grid is changed there.
                    Me.Invoke(d, New Object() {bus_message, response_message})
                Else
                    ' '//////////////////////////////////////////////////////////////
                    ' Incoming Communications
                    ' '//////////////////////////////////////////////////////////////
                    Dim bus_interface As New eacDefinitions.bodInterface(bus_message)
                    Dim sender_id As String = bus_interface.getSenderID()
                    Dim responder_id As String = bus_interface.getReceiverID()

                    ' Messages sent by the active agent itself are skipped, so the form never
                    ' reacts to its own requests.
                    If Not (sender_id = UI.activeSelection.Agent.agent_uuid) Then


                        ' getEACEamStartupStatus response
                        If bus_message.Contains("showAllLiveEamStatus") Then
                            Dim eac_interface As New eacDefinitions.bodInterface(bus_message)
                            Dim response_code As String = eac_interface.getPropertyValue("message_code", False)
                            ' Only a message_code of "0001" is processed. Any other code leaves
                            ' the list unchanged, though makePretty still runs.
                            If response_code = "0001" Then
                                Dim data_area As String = eac_interface.getPropertyValue("dataArea", False)

                                Dim jsonData As JObject = JObject.Parse(data_area)
                                Try
                                    ' When "EAMs" holds a single object instead of an array, the
                                    ' JArray cast throws and the Catch block below reads
                                    ' "allLiveEamStatus" as one EAM. Any other error inside the
                                    ' loop also lands there, after some rows may already have been
                                    ' added.
                                    Dim allEAMsAray As JArray = jsonData("allLiveEamStatus")("EAMs")

                                    ' The list is Nothing only after the form has closed, so the
                                    ' grid and index map are cleared to start a new listing.
                                    If _lstEams Is Nothing Then
                                        _lstEams = New List(Of EamStatusObj)
                                        _indexList.Clear()
                                        DataGridView1.Rows.Clear()
                                    End If

                                    ' Tracks the array position, so each new EAM is inserted at
                                    ' the same row number and recorded with it. For example, with
                                    ' [A, B, C] where A is already listed, B goes to row 1 and C
                                    ' to row 2.
                                    Dim index As Int32 = 0
                                    For Each values As JObject In allEAMsAray
                                        Dim EAMobj As EamStatusObj
                                        ' An offline unit is stored with status "0" and mode
                                        ' "Offline", so its row reads "Idle" and "N/A".
                                        If values.GetValue("online").ToString = "0" Then
                                            EAMobj = New EamStatusObj With {.name = values.GetValue("eam_name").ToString, .index = index,
                                                                        .serial = values.GetValue("eam_serial_number").ToString,
                                                                        .testStatus = "0",
                                                                        .lastResponse = DateTime.Now.ToUniversalTime,
                                                                        .testMode = "Offline"}
                                        Else
                                            EAMobj = New EamStatusObj With {.name = values.GetValue("eam_name").ToString, .index = index,
                                                                    .serial = values.GetValue("eam_serial_number").ToString,
                                                                    .testStatus = values.GetValue("test_status_code").ToString,
                                                                    .lastResponse = DateTime.Now.ToUniversalTime,
                                                                    .testMode = values.GetValue("test_mode_id").ToString}
                                        End If

                                        ' Units already in the list, matched by name, are neither
                                        ' re-added nor refreshed by a listing. This also keeps
                                        ' _indexList.Add from throwing on a duplicate name.
                                        Dim item_exists As Boolean = _lstEams.Any(Function(t) t.name = EAMobj.name)
                                        If Not item_exists Then

                                            _lstEams.Add(EAMobj)
                                            DataGridView1.Rows.Insert(index, New String() {EAMobj.name, EAMobj.serial,
                                                                                       getUserMessage(EAMobj.testStatus),
                                                                                       getTestModeUserMessage(EAMobj.testMode)})
                                            _indexList.Add(EAMobj.name, index)
                                            ' The timer is reset only when a new unit is added; a
                                            ' listing of only known units leaves lastUpdated
                                            ' unchanged.
                                            lastUpdated = DateTime.Now.ToUniversalTime
                                        Else

                                        End If
                                        index = index + 1
                                    Next

                                Catch ex As Exception
                                    ' single EAM returned, create JObject
                                    Dim eam As JObject = jsonData("allLiveEamStatus")
                                    If _lstEams Is Nothing Then
                                        _lstEams = New List(Of EamStatusObj)
                                        _indexList.Clear()
                                        DataGridView1.Rows.Clear()
                                    End If
                                    ' In the single-unit case the only unit always goes to row 0.
                                    Dim index As Int32 = 0
                                    Dim EAMobj As EamStatusObj
                                    If eam.GetValue("online").ToString = "0" Then
                                        EAMobj = New EamStatusObj With {.name = eam.GetValue("eam_name").ToString, .index = index,
                                                                        .serial = eam.GetValue("eam_serial_number").ToString,
                                                                        .testStatus = "0",
                                                                        .lastResponse = DateTime.Now.ToUniversalTime,
                                                                        .testMode = "Offline"}
                                    Else
                                        EAMobj = New EamStatusObj With {.name = eam.GetValue("eam_name").ToString, .index = index,
                                                                        .serial = eam.GetValue("eam_serial_number").ToString,
                                                                        .testStatus = eam.GetValue("test_status_code").ToString,
                                                                        .lastResponse = DateTime.Now.ToUniversalTime,
                                                                        .testMode = eam.GetValue("test_mode_id").ToString}
                                    End If

                                    Dim item_exists As Boolean = _lstEams.Any(Function(t) t.name = EAMobj.name)
                                    If Not item_exists Then

                                        _lstEams.Add(EAMobj)
                                        DataGridView1.Rows.Insert(index, New String() {EAMobj.name, EAMobj.serial,
                                                                                               getUserMessage(EAMobj.testStatus),
                                                                                               getTestModeUserMessage(EAMobj.testMode)})
                                        _indexList.Add(EAMobj.name, index)
                                        lastUpdated = DateTime.Now.ToUniversalTime
                                    Else

                                    End If
                                    index = index + 1
                                End Try

                                'One publish per entry into this form.
                                If Not _firstPublish Then
                                    _firstPublish = True
                                    publishLiveEAMStatus()
                                End If


                            End If
                        ElseIf bus_message.Contains("syncLiveEAMStatus") Then
                            ' A sync message that arrives before any listing has nothing to
                            ' update, so it returns early and skips makePretty as well.
                            If Not _firstPublish Then
                                'we assume that there is a starting list to modify, if there isn't
                                'we don't need to do anything
                                Exit Sub
                            End If
                            Dim eac_interface As New eacDefinitions.bodInterface(bus_message)
                            ' This branch parses the whole bus message and expects the unit under
                            ' syncLiveEAMStatus.dataArea.liveEAMStatus.EAMs as a single object,
                            ' unlike the listing branch, which reads an array from dataArea.
                            Dim jsonData As JObject = JObject.Parse(bus_message)
                            Dim allEAMsAray As JObject = jsonData("syncLiveEAMStatus")("dataArea")("liveEAMStatus")("EAMs")

                            If Not _lstEams Is Nothing Then
                                ' Units are matched by eam_name. An unmatched name is added as a
                                ' new entry, and a matched one has its status and mode updated in
                                ' place.
                                Dim medit = _lstEams.Where(Function(t) t.name = allEAMsAray.GetValue("eam_name").ToString)
                                Dim eam = medit.FirstOrDefault
                                If eam Is Nothing Then
                                    Dim EAMobj As EamStatusObj
                                    If allEAMsAray.GetValue("online").ToString = "0" Then
                                        EAMobj = New EamStatusObj With {.name = allEAMsAray.GetValue("eam_name").ToString,
                                                                        .index = _lstEams.Count - 1,
                                                                        .serial = allEAMsAray.GetValue("eam_serial_number").ToString,
                                                                        .testStatus = "0",
                                                                        .lastResponse = DateTime.Now.ToUniversalTime,
                                                                        .testMode = "Offline"}
                                    Else
                                        EAMobj = New EamStatusObj With {.name = allEAMsAray.GetValue("eam_name").ToString,
                                                                        .index = _lstEams.Count - 1,
                                                                        .serial = allEAMsAray.GetValue("eam_serial_number").ToString,
                                                                        .testStatus = allEAMsAray.GetValue("test_status_code").ToString,
                                                                        .lastResponse = DateTime.Now.ToUniversalTime,
                                                                        .testMode = allEAMsAray.GetValue("test_mode_id").ToString}
                                    End If
                                    ' The new unit is added to the list, the grid and the index
                                    ' map together, so later syncs for this name find it.
                                    _lstEams.Add(EAMobj)
                                    DataGridView1.Rows.Insert(EAMobj.index, New String() {EAMobj.name, EAMobj.serial,
                                                                                     getUserMessage(EAMobj.testStatus),
                                                                                     getTestModeUserMessage(EAMobj.testMode)})
                                    _indexList.Add(EAMobj.name, EAMobj.index)

                                Else
                                    ' Column 2 holds the status text and column 3 the mode text. A
                                    ' non-numeric test_status_code makes Convert.ToInt32 throw,
                                    ' and the message is dropped by the outer Catch.
                                    DataGridView1.Rows(_indexList.Item(eam.name)).Cells(2).Value = getUserMessage(Convert.ToInt32(allEAMsAray.GetValue("test_status_code").ToString))
                                    Dim test_mode_code As String = allEAMsAray.GetValue("test_mode_id").ToString
                                    ' A status of 0 forces mode "4". For example, status 0 with
                                    ' mode "1" shows "Idle" and "Not Scheduled" instead of
                                    ' "Scheduled", and "4" is also what gets stored.
                                    If Convert.ToInt32(allEAMsAray.GetValue("test_status_code")) = 0 Then test_mode_code = "4"
                                    DataGridView1.Rows(_indexList.Item(eam.name)).Cells(3).Value = getTestModeUserMessage(test_mode_code)
                                    ' The row index from _indexList also serves as the list
                                    ' position, so the grid and _lstEams must stay in the same
                                    ' order.
                                    _lstEams(_indexList.Item(eam.name)).testStatus = allEAMsAray.GetValue("test_status_code").ToString()
                                    _lstEams(_indexList.Item(eam.name)).testMode = test_mode_code
                                End If
                            Else
                                ' The list was cleared by closing, so state is reset and this sync
                                ' is otherwise ignored.
                                _lstEams = New List(Of EamStatusObj)
                                _indexList.Clear()
                                DataGridView1.Rows.Clear()
                            End If
                            ' Every handled sync resets the timer, whether it added a unit or
                            ' updated one.
                            lastUpdated = DateTime.Now.ToUniversalTime
                        End If
                    End If
                End If
                ' Reapplies status colours after each message handled while the form is
                ' initialized, including messages that changed nothing.
                makePretty()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sends nothing until the first listing has been handled. After that it addresses the
    ''' controller saved in _eacUUID, sending as the active agent.
    ''' </summary>
    Public Sub publishLiveEAMStatus()
        If _firstPublish Then
            'Last Logged (most recent)
            Dim bus_sync As New bodInterface("publishLiveEAMStatus",
                                         "9.0",
                                         "1.0",
                                         UI.activeSelection.Agent.agent_uuid,
                                         "", _eacUUID, "", "", "", """message"" : ""publishLiveEAMStatus""", False)
            AzureBus.SendMessage(bus_sync.getJsonString)
        End If
    End Sub

    ''' <summary>
    ''' Restarts the timer, then resolves the controller in three lookups: assets on the segment,
    ''' the first EAM on the segment, and the controller of that EAM. Only the first lookup is
    ''' checked for rows, so an empty result from either later lookup makes Rows(0) throw to the
    ''' caller. _eacUUID is saved before the request is sent.
    ''' </summary>
    Public Sub getAllLiveEAMStatus()
        InitTimer()
        Dim ds As New DataSet
        Dim eamUUID As String = ""
        Dim eacUUID As String = ""
        Dim segmentUUID As String = ""

        ds = PdO.getAssetsOnSegmentList(UI.activeSelection.Segment.segment_site, UI.activeSelection.Segment.segment_uuid)
        If ds.Tables(0).Rows.Count > 0 Then
            segmentUUID = ds.Tables(0).Rows(0).Item("asset_UUID").ToString
            ds = New DataSet
            ds = PdO.getEAMOnSegment(UI.activeSelection.Segment.segment_uuid)
            eamUUID = ds.Tables(0).Rows(0).Item("eam_uuid").ToString
            ds = New DataSet
            ds = PdO.getEAMOnEACList(eamUUID)
            eacUUID = ds.Tables(0).Rows(0).Item("eac_UUID").ToString


            Dim bus_sync As New bodInterface("getAllLiveEAMStatus",
                                             "9.0",
                                             "1.0",
                                             UI.activeSelection.Agent.agent_uuid,
                                             "", eacUUID, "", "", "", """message"" : ""getAllLiveEAMStatus""", False)
            _eacUUID = eacUUID
            AzureBus.SendMessage(bus_sync.getJsonString)
        End If
    End Sub

#End Region

#Region "Control Events"

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub FormEAC_EAMTestSchedulesStatus_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The timer is stopped first so no republish fires while state is being torn down.
        _timer.Stop()
        ' The window leaves the bus list it joined in init, as the site navigator does on closing.
        AzureBus.RemoveObjectFromParentList(BUS_GUID_UUID)
        ' Setting the list to Nothing makes the next listing or sync rebuild from scratch, and
        ' clearing _firstPublish makes the form publish once again after that listing.
        _lstEams = Nothing
        _eacUUID = Nothing
        _firstPublish = False
        _indexList.Clear()
        DataGridView1.Rows.Clear()
    End Sub

    ''' <summary>
    ''' Opens the test schedule form only when the segment reports at least one measurement
    ''' location. measLocs starts as "0", so it stays at zero unless the lookup raises it through
    ''' the ByRef argument.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim ds = New DataSet
        Dim measLocs As String = "0"
        'if there are no locations created for this segment, issue an error so none get added for a segment that doesn't need them
        ds = PdO.getSegmentMeasLocation(UI.activeSelection.Segment.segment_uuid, "", False, True, measLocs)
        If CInt(measLocs) > 0 Then
            'there are measurement locations!  Proceed!

            Dim eacUUID As String = ""
            ds = New DataSet
            ' The controller uuid comes from the first returned row; with no rows it stays "" and
            ' is passed to the new form as is.
            ds = _refs.Pdo.getEACEAMOnSegmentList("", _refs.UI.activeSelection.Segment.segment_uuid)
            If ds.Tables(0).Rows.Count > 0 Then
                eacUUID = ds.Tables(0).Rows(0).Item("eac_UUID").ToString

            End If

            Dim segmentStatusForm = New FormEAC_EAMTestSchedules(_refs.Pdo, eacUUID, _refs.UI.activeSelection.Segment.segment_uuid)
            segmentStatusForm.Show(False)
        Else
            'warn the user so they don't add tests to segments not set up for it
            MessageBox.Show(MultiLang.TranslateFormat("This segment has no pre-existing Measurement Locations.{0}Please remedy this by linking a PdMAEYE to the segment.", Environment.NewLine), MultiLang.Translate("Missing Information"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub


    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        ' Each Caps Lock press in the grid toggles btnSave between shown and hidden.
        If e.KeyCode = Keys.CapsLock Then 'Making btnSave visibilty to true only when capslock key is on.
            If btnSave.Visible = False Then
                btnSave.Visible = True
            Else
                If btnSave.Visible Then
                    btnSave.Visible = False
                End If
            End If
            ' Leaving Handled False lets the key reach the grid's normal handling.
            e.Handled = False 'handles set to false so as not to disturb other form actions
        End If
    End Sub

    Private Sub FormEAC_EAMTestSchedulesStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

#End Region

    ''' <summary>
    ''' Selects the EAM for cancelling tests
    ''' </summary>

    Private Sub DataGridView1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick

        Try
            ' Needs a whole row selected. If SelectedRows is empty or the serial cell is empty,
            ' the exception clears the selection.
            Dim selectedCellValue As DataGridViewRow = DataGridView1.SelectedRows(0)
            Me.selectedEam = selectedCellValue.Cells(1).Value.ToString
        Catch ex As Exception
            selectedEam = ""
        End Try

    End Sub

    ''' <summary>
    ''' Cancels Test for EAM, checks that current row is selected
    ''' </summary>
    Private Sub btnCancelTest_Click(sender As Object, e As EventArgs) Handles btnCancelTest.Click

        ' The serial from the last clicked row is required, because every later lookup is filtered
        ' by it.
        If selectedEam = "" Then
            MessageBox.Show(MultiLang.Translate("Please select the PdMAEYE row"))
            Exit Sub
        End If

        'prompts the user for confirmation of task deletion
        Dim selection = MessageBox.Show(MultiLang.Translate("Cancel all tests for PdMAEYE:") + selectedEam, MultiLang.Translate("Cancel Tests?"), MessageBoxButtons.YesNoCancel)
        ' Only Yes goes on to cancel; Cancel and No both leave without changes.
        If selection = DialogResult.Cancel Then
            Exit Sub
        ElseIf selection = DialogResult.No Then
            Exit Sub
        ElseIf selection = DialogResult.Yes Then

        End If

        'gets Segment EAM UUID from serial
        Dim Eam_UUID_On_Segment = _refs.Pdo.getEAMOnEACList("", _eacUUID, selectedEam, "", False, "")
        Dim Dt_eam As DataTable = Eam_UUID_On_Segment.Tables(0)
        ' The serial is compared after trimming the stored value. If no row matches, row is
        ' Nothing and the task lookup that follows throws.
        Dim row As DataRow = (From column In Dt_eam.Rows Where column("eam_serial").ToString.Trim() = selectedEam).FirstOrDefault()


        'populate an empty task queue dataset with task info from selected task
        Dim dsEACTask = References.Pdo.getEACTaskQueueWithNoDataValue("", _eacUUID, row("eam_UUID").ToString, "", "0", False, "", "", False, False, "6", "", False, "")

        ' Each returned task row is marked for cancellation and removed from the segment's
        ' in-memory task list, then all rows are saved in one edit call before the sync message
        ' goes out.
        If dsEACTask.Tables(0).Rows.Count > 0 Then

            ' ....... also writes "cancelled agent uuid"
            For i As Integer = 0 To dsEACTask.Tables(0).Rows.Count - 1
                'set tasks to be canceled
                dsEACTask.Tables(0).Rows(i)("status") = "2"

                'create cancelled agent uuid (for cancelled selection)
                dsEACTask.Tables(0).Rows(i).Item("cancelled_agent_uuid") = UI.activeSelection.Agent.agent_uuid

                Try
                    ' Removes at most one matching entry per task, then stops the search. Errors
                    ' here are ignored so the remaining task rows are still marked.
                    For j As Integer = 0 To (UI.activeselection.Segment.taskList.count - 1)

                        Dim selectedUUID As String = dsEACTask.Tables(0).Rows(i).Item("task_UUID").ToString.Trim
                        If selectedUUID = UI.activeselection.Segment.taskList(j).ToString Then
                            UI.activeselection.Segment.taskList.RemoveAt(j)
                            Exit For

                        End If
                    Next
                Catch ex As Exception
                End Try


            Next

            'create API for deletion
            References.Pdo.editEACTaskQueueNoDataValue(dsEACTask, UI.activeSelection.Segment.segment_site)
            ' Tells the active selection's controller to resynchronize its tasks. It is addressed
            ' to UI.activeSelection.EAC.UUID rather than _eacUUID.
            Dim bus_sync As New bodInterface("syncTasks",
                                "9.0",
                                "1.0",
                                UI.activeSelection.Agent.agent_uuid,
                                "", UI.activeSelection.EAC.UUID, "", "", "", """message"" : ""sync status""", False)
            AzureBus.SendMessage(bus_sync.getJsonString)
        End If

    End Sub

End Class
End Namespace
