' Runs a controller dashboard form for one site. The constructor takes the site code from the
' active selection, reads the site name and agent identity, and fills the task grid and test-type
' table. It then registers the form in AzureBus's parent list, builds the tree and starts two
' timers. Bus messages with action type "9" from a controller listed in _eacOnSiteDS rebuild the
' tree. The 15-second timer checks for controller changes and the 2-second timer refreshes the
' grid; both share _eamTimerRunningRoutine, so one tick's refresh never starts while another's is
' running. Closing stops both timers and leaves the bus list.
Imports System.ComponentModel

Imports AssetManager.belmemex.pdmafunctions
Imports AssetManager.UserInterface
Imports Newtonsoft.Json.Linq
Imports ZenroLinVB.belmemexEnumerations
Imports belmemex
Imports belmemex.bll
Imports belmemex.bus
Imports belmemex.entities
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormEACSiteManager
    Inherits BelmemexForm

    ''' <summary>
    ''' Site and agent identity, filled once in the constructor and empty until then.
    ''' </summary>
    Dim _siteCode As String = ""
    Dim _siteName As String = ""
    Dim _agentOrgSite As String = ""
    Dim _agentUUID As String = ""
    ''' <summary>
    ''' Table 0 is searched by its UUID column when a bus message arrives; if this is Nothing, that
    ''' Select throws and the error is dropped.
    ''' </summary>
    Dim _eacOnSiteDS As DataSet

    Dim _selectedEACNode As eacEAMTag = New eacEAMTag

    Dim _DGVDTSrc As DataTable
    Dim _eamTableCheckTimer As System.Timers.Timer
    ''' <summary>
    ''' Busy flag shared by both timer handlers, so a grid refresh from one tick cannot overlap a
    ''' refresh from the other.
    ''' </summary>
    Dim _eamTimerRunningRoutine As Boolean
    Dim _enableEAMTimerRoutine As Boolean = True
    ''' <summary>
    ''' The constructor never sets this; it is only read after initializeTree, so any True value
    ''' comes from the calls made before that check.
    ''' </summary>
    Dim _ipOrDuplicateEAM As Boolean = False
    Dim _belmemexTestTypeDS As DataSet = New DataSet
    Dim _runningTaskRoutine As Boolean = False

#Region "GRID REFRESH TIMER"
    Dim _eacLastGMTCheckTimer As System.Timers.Timer
    Dim _eacLastGMTCheckTimerRunningRoutine As Boolean
    Dim _enableGridRefresh As Boolean
#End Region

    ''' <summary>
    ''' Key passed to RemoveObjectFromParentList when the form closes.
    ''' </summary>
    Public BUS_GUID_UUID As String = ""

    Private components As System.ComponentModel.IContainer
    Friend WithEvents DeleteEACToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents eacTV As TreeView
    Friend WithEvents ipFilterTB As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents selectionTypeTB As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents taskDGVMenu As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents dgvInfoLabel As Label
    Friend WithEvents RemoveDuplicateEAMToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents eacTaskFilterGB As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents eacTaskListDaysFilterCB As ComboBox
    Friend WithEvents refreshTaskBtn As Button
    Friend WithEvents gmtlastContactDiffAlertLabel As Label
    Friend WithEvents enableAutoRefreshCB As CheckBox
    Friend WithEvents refreshEACTreeBtn As Button
    Friend WithEvents taskFilterRBLastDays As RadioButton
    Friend WithEvents taskFilterRBIncompleteOnly As RadioButton
    Friend WithEvents multiModeTB As TextBox
    Friend WithEvents belmemexEyeModeLabel As Label
    Friend WithEvents RefreshToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents treeSegmentMenu As ContextMenuStrip
    Friend WithEvents GoToSegmentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents controllerSerialTB As TextBox
    Friend WithEvents controllerSerialLabel As Label
    Friend WithEvents RestartControllerToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ClearLocalDatabaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator

    Public Sub New(ByRef reference_object As ReferenceObjects)
        MyBase.New(reference_object, True)

        InitializeComponent()
        Debug.WriteLine("Loading EAC Management refObject")

        Me.Text = "Controller Dashboard"

        ' Only on-prem connections get the suffix, plus a subscription warning once 15 or fewer
        ' days remain. For example, daysLeft 0 with hoursLeft 5 gives "expires in 5 hours", and
        ' daysLeft 12 gives "12 days". Math.Abs makes daysLeft -3 read as "3 days".
        If reference_object.Pdo.connectToken.isWebServices = False Then
            Me.Text = Me.Text & " [On Prem]"
            Dim daysLeft As Integer
            Dim hoursLeft As Integer
            Dim minutesLeft As Integer
            reference_object.ActiveSelection.getOnPremSubscriptionDaysLeft(daysLeft, hoursLeft, minutesLeft)
            If (daysLeft <= 15) Then
                If daysLeft = 0 Then
                    Me.Text = Me.Text & MultiLang.TranslateFormat(" - Subscription expires in {0} hours", Math.Abs(hoursLeft))
                Else
                    Me.Text = Me.Text & MultiLang.TranslateFormat(" - Subscription expires in {0} days", Math.Abs(daysLeft))
                End If
            End If
        End If

        ' Auto-refresh starts off. With _enableEAMTimerRoutine False, the 15-second routine does
        ' nothing until something sets it True.
        enableAutoRefreshCB.Checked = False
        _enableGridRefresh = False
        _enableEAMTimerRoutine = False

        ' The serial label and box are hidden and placed at the eye-mode controls' positions, so
        ' showing one set in place of the other needs no layout change.
        controllerSerialLabel.Visible = False
        controllerSerialLabel.Location = belmemexEyeModeLabel.Location

        controllerSerialTB.Visible = False
        controllerSerialTB.Location = multiModeTB.Location

        buildEACTaskFilterSetup()

        ' Any other node type leaves _siteCode as "", so the site lookup below runs with an empty
        ' code.
        Select Case reference_object.ActiveSelection.NodeType
            Case "site"
                _siteCode = reference_object.ActiveSelection.site.site_code
            Case "segment"
                _siteCode = reference_object.ActiveSelection.segment.segment_site
            Case "asset"
                _siteCode = reference_object.ActiveSelection.asset.asset_segmentsite
        End Select

        ' The site name comes from the first row's user_tag_ident and stays "" when there is no
        ' dataset or no rows.
        Dim ds As DataSet = References.Pdo.getSitesList(_siteCode)
        _siteName = ""
        If Not IsNothing(ds) Then
            If ds.Tables(0).Rows.Count > 0 Then
                _siteName = ds.Tables(0).Rows(0)("user_tag_ident").ToString
            End If
        End If
        _agentOrgSite = reference_object.ActiveSelection.agent.agent_org_site
        _agentUUID = reference_object.ActiveSelection.agent.agent_uuid

        ' A failure anywhere here shows "Load Azure ERROR" and skips the rest of the block. For
        ' example, when AzureBus is Nothing, the warning is logged and then AddObjectToParentList
        ' throws.
        Try
            updateDisplayInfoWithSelectedNodeInfo()
            updateDataGridWithSelectedNodeSequence()

            _belmemexTestTypeDS = References.Pdo.getTableDataList("ref_BelmeMex_test_type", False)
            ' The grid is bound to _DGVDTSrc only after updateDataGridWithSelectedNodeSequence has
            ' run.
            SCMDGV.DataSource = _DGVDTSrc
            SCMDGV.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            SCMDGV.ReadOnly = True

            If IsNothing(reference_object.AzureBus) Then
                Global.belmemex.util.Debug.Warning(String.Format("{0}.referenceObject.AzureBus Is Nothing", Me.Name))
            Else
                Global.belmemex.util.Debug.WriteLine(String.Format("{0}.referenceObject.AzureBus Is NOT Nothing", Me.Name))
            End If
            Global.belmemex.util.Debug.WriteLine(String.Format("Adding Controller Management parentClass"))
            reference_object.AzureBus.AddObjectToParentList(Me)
        Catch ex As Exception
            Global.belmemex.util.Debug.DisplayError(ex, "Load Azure ERROR")
        End Try

        ' The image list is set before the tree is built, and the timers start last, so their
        ' first ticks come after the tree exists.
        removeFloatingSCMs()

        Debug.WriteLine("initializeTree")
        setImageList()
        initializeTree()
        startTimer()

        If _ipOrDuplicateEAM = True Then
            MessageBox.Show(MultiLang.TranslateFormat("There is a PdMAEYE found on multiple Controllers.{0}Please check the IP Filters on the Controllers", Environment.NewLine), MultiLang.Translate("Multiple PdMAEYEs"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
        CenterToParent()
    End Sub

    ''' <summary>
    ''' May be called off the UI thread; Invoke re-enters this method on the form's thread before
    ''' any data or tree access.
    ''' </summary>
    Public Sub receiveBusMessage(ByVal bus_message As String, ByRef response_message As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New receiveBusMessageDelegate(AddressOf receiveBusMessage)
                Me.Invoke(d, New Object() {bus_message, response_message})
            Else
                Dim BELMEMEXMessage As eacDefinitions.bodInterface = New eacDefinitions.bodInterface(bus_message)
                Dim uuid As String = BELMEMEXMessage.getSenderID
                Dim eamActionType As String = BELMEMEXMessage.getPropertyValue("eam_action_type", False)

                ' Only action type "9" matters here. The UUID's single quotes are doubled for the
                ' Select filter, so ab'c becomes UUID='ab''c', and a Nothing sender is treated as
                ' "". The tree is rebuilt only when the sender is a controller in this site's
                ' table.
                If eamActionType = "9" Then
                    Dim dr() As DataRow = _eacOnSiteDS.Tables(0).Select("UUID='" & If(uuid, "").Replace("'", "''") & "'")
                    If dr.Length > 0 Then
                        initializeTree()
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds a "syncTasks" message carrying the active agent's uuid, the target controller uuid
    ''' and a JSON body fragment, then sends it on AzureBus; any failure is swallowed.
    ''' </summary>
    Private Sub sendBusSyncTaskMessage(ByVal eac_uuid As String)
        Dim bodObject As eacDefinitions.bodInterface
        Try
            bodObject = New eacDefinitions.bodInterface("syncTasks",
                                                     "9.0",
                                                     "1.0",
                                                     UI.activeSelection.Agent.agent_uuid,
                                                     "",
                                                     eac_uuid,
                                                     "",
                                                     "",
                                                     "",
                                                     """message"" : ""sync status""",
                                                     False)
            References.AzureBus.SendMessage(bodObject.getJsonString)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The timers are stopped before the form leaves the bus list, so no further ticks refresh the
    ''' grid after closing begins.
    ''' </summary>
    Private Sub form_Closing(sender As Object, e As System.EventArgs) Handles Me.FormClosing
        _eamTableCheckTimer.Stop()
        _eacLastGMTCheckTimer.Stop()
        AzureBus.RemoveObjectFromParentList(BUS_GUID_UUID)
    End Sub

    Private Sub startTimer()
        ' Elapsed is marshalled to the form's thread through SynchronizingObject. Here 15000 ms
        ' means one change check every 15 seconds.
        _eamTableCheckTimer = New System.Timers.Timer(15000)
        _eamTableCheckTimer.SynchronizingObject = Me
        _eamTableCheckTimer.Enabled = True
        AddHandler _eamTableCheckTimer.Elapsed, AddressOf eamTimerElapsed
        _eamTableCheckTimer.Start()
        ' Because Elapsed is marshalled to the form's thread and the constructor runs on it, no
        ' tick can see the flag before this line.
        _eamTimerRunningRoutine = False

        ' Same marshalling, but every 2 seconds and only for the grid refresh.
        _eacLastGMTCheckTimer = New System.Timers.Timer(2000)
        _eacLastGMTCheckTimer.SynchronizingObject = Me
        _eacLastGMTCheckTimer.Enabled = True
        AddHandler _eacLastGMTCheckTimer.Elapsed, AddressOf eacLastGMTTimerElapsed
        _eacLastGMTCheckTimer.Start()
        _eacLastGMTCheckTimerRunningRoutine = False
    End Sub

    ''' <summary>
    ''' The tree is rebuilt only when checkEACChangesRoutine returns True, while the grid is
    ''' refreshed on every tick that gets past both guards.
    ''' </summary>
    Private Sub eamTimerElapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If _enableEAMTimerRoutine Then
            If _eamTimerRunningRoutine = False Then
                _eamTimerRunningRoutine = True
                If checkEACChangesRoutine() Then
                    initializeTree()
                End If
                updateDataGridWithSelectedNodeSequence()
                _eamTimerRunningRoutine = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ignores _enableEAMTimerRoutine, so this grid refresh runs even while the 15-second routine
    ''' is disabled, skipping only ticks where the shared flag is set.
    ''' </summary>
    Private Sub eacLastGMTTimerElapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        If _eamTimerRunningRoutine = False Then
            _eamTimerRunningRoutine = True
            updateDataGridWithSelectedNodeSequence()
            _eamTimerRunningRoutine = False
        End If
    End Sub
End Class
End Namespace
