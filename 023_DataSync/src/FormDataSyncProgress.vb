' Runs a data sync as a progress dialog: the caller sets options through the properties and set
' methods, calls initialize to copy them into a new belmemex.datasync.NewSync, then the first
' Timer_DataSync tick runs the sync. The form passes itself to the sync object as its progress
' target. It also passes itself as an argument to each sync call. Option values copied in
' initialize are fixed at that point. The dates, baselineOnly, single-asset mode, selected node,
' raw-data flag and the up/down flags are read again when the tick runs. The dialog ends with OK
' on success or Abort on an exception.
Imports belmemex.util

Public Class FormDataSyncProgress


    ''' <summary>
    ''' Typed as Object and never used here except to forward to the sync object in initialize, so
    ''' these must be set before initialize runs.
    ''' </summary>
    Private _networkPDO As Object
    Private _localPDO As Object
    ''' <summary>
    ''' Passed together with _syncSingleAssetMode to every sync call in the tick handler; it stays
    ''' Nothing unless the caller sets selectedNode.
    ''' </summary>
    Private _selectedNode As TreeNode = Nothing

    Private _sync As belmemex.datasync.NewSync
    Private _dataSyncAssetList As List(Of NodeTagData)

    Private _syncSingleAssetMode As Boolean = False

    Private _isHiddenSynch As Boolean = False
    Private _upSync As Boolean
    Private _downsync As Boolean
    Private _baselineOnly As Boolean
    Private _downSyncMessage As Boolean
    ''' <summary>
    ''' Date strings are forwarded as given, without parsing; an empty string is what the sync
    ''' object receives when no range is set.
    ''' </summary>
    Private _beginMsgDate As String = ""
    Private _endMsgDate As String = ""
    Private _getTests As Boolean = False
    Private _getTestEventRawData As Boolean
    Private _beginTestDate As String = ""
    Private _endTestDate As String = ""
    Private _downSyncSchedule As Boolean
    ''' <summary>
    ''' Set only by the Cancel button and never reset here, so a reused form keeps a True value
    ''' across runs.
    ''' </summary>
    Private _isCancelled As Boolean = False
    Private _syncMessageBlob As Boolean
    Private _clearDeletedAssets As Boolean
    Private _refreshLocalAssetOnDownsync As Boolean = False

    Private _syncRefXMLLocation As String
    Private _syncAgentXMLLocation As String
    Private _assemblyLocation As String
    Private _agentOrgSite As String
    Private _agentID As String
    ''' <summary>
    ''' Starts as an empty list, so initialize forwards a list rather than Nothing unless a caller
    ''' assigns Nothing through dataSyncSitesList.
    ''' </summary>
    Private _downSyncSiteList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Defaults to 0 if setLicenseSerialNumber is not called before initialize.
    ''' </summary>
    Private _licenseSerialNumber As Integer


    Public Property beginTestDate As String
        Get
            Return _beginTestDate
        End Get
        Set(ByVal value As String)
            _beginTestDate = value
        End Set
    End Property

    Public Property endTestDate As String
        Get
            Return _endTestDate
        End Get
        Set(ByVal value As String)
            _endTestDate = value
        End Set
    End Property

    Public Property endMsgDate As String
        Get
            Return _endMsgDate
        End Get
        Set(ByVal value As String)
            _endMsgDate = value
        End Set
    End Property


    Public Property beginMsgDate As String
        Get
            Return _beginMsgDate
        End Get
        Set(ByVal value As String)
            _beginMsgDate = value
        End Set
    End Property

    Public Property baselineOnly As Boolean
        Get
            Return _baselineOnly
        End Get
        Set(ByVal value As Boolean)
            _baselineOnly = value
        End Set
    End Property


    Public Property isHiddenSynch As Boolean
        Get
            Return _isHiddenSynch
        End Get
        Set(ByVal value As Boolean)
            _isHiddenSynch = value
        End Set
    End Property

    Public Property isCancelled As Boolean
        Get
            Return _isCancelled
        End Get
        Set(ByVal value As Boolean)
            _isCancelled = value
        End Set
    End Property

    Public Property refreshLocalAssetOnDownsync As Boolean
        Get
            Return _refreshLocalAssetOnDownsync
        End Get
        Set(ByVal value As Boolean)
            _refreshLocalAssetOnDownsync = value
        End Set
    End Property

    Public Property getTests As Boolean
        Get
            Return _getTests
        End Get
        Set(ByVal value As Boolean)
            _getTests = value
        End Set
    End Property

    Public Property getTestEventRawData As Boolean
        Get
            Return _getTestEventRawData
        End Get
        Set(ByVal value As Boolean)
            _getTestEventRawData = value
        End Set
    End Property

    Public Property syncSingleAssetMode As Boolean
        Get
            Return _syncSingleAssetMode
        End Get
        Set(ByVal value As Boolean)
            _syncSingleAssetMode = value
        End Set
    End Property

    Public Property clearDeletedAssets As Boolean
        Get
            Return _clearDeletedAssets
        End Get
        Set(ByVal value As Boolean)
            _clearDeletedAssets = value
        End Set
    End Property
    Public Property downSyncMessage As Boolean
        Get
            Return _downSyncMessage
        End Get
        Set(ByVal value As Boolean)
            _downSyncMessage = value
        End Set
    End Property


    Public Property downSyncSchedule As Boolean
        Get
            Return _downSyncSchedule
        End Get
        Set(ByVal value As Boolean)
            _downSyncSchedule = value
        End Set
    End Property

    Public Property assemblyLocation As String
        Get
            Return _assemblyLocation
        End Get
        Set(ByVal value As String)
            _assemblyLocation = value
        End Set
    End Property

    Public Property upSync As Boolean
        Get
            Return _upSync
        End Get
        Set(ByVal value As Boolean)
            _upSync = value
        End Set
    End Property

    Public Property downsync As Boolean
        Get
            Return _downsync
        End Get
        Set(ByVal value As Boolean)
            _downsync = value

        End Set
    End Property


    Public Property syncMessageBlob As Boolean
        Get
            Return _syncMessageBlob
        End Get
        Set(ByVal value As Boolean)
            _syncMessageBlob = value
        End Set
    End Property

    ''' <summary>
    ''' The public name differs from the field; this list reaches the sync object as
    ''' downSyncSiteList.
    ''' </summary>
    Public Property dataSyncSitesList As List(Of String)
        Get
            Return _downSyncSiteList
        End Get
        Set(ByVal value As List(Of String))
            _downSyncSiteList = value
        End Set
    End Property
    Public Property dataSyncAssetList As List(Of NodeTagData)
        Get
            Return _dataSyncAssetList
        End Get
        Set(ByVal value As List(Of NodeTagData))
            _dataSyncAssetList = value
        End Set
    End Property

    Public Property selectedNode As TreeNode
        Get
            Return _selectedNode
        End Get
        Set(ByVal value As TreeNode)
            _selectedNode = value
        End Set
    End Property



    ''' <summary>
    ''' Write-only; the value reaches the sync object only when initialize runs, so setting it
    ''' afterwards has no effect on the current sync.
    ''' </summary>
    Public WriteOnly Property setAgentOrgSite As String
        Set(ByVal value As String)
            _agentOrgSite = value
        End Set
    End Property

    Public WriteOnly Property setAgentID As String
        Set(ByVal value As String)
            _agentID = value
        End Set
    End Property
    Public Sub setNetworkPDORef(ByRef network_pdo As Object)
        _networkPDO = network_pdo
    End Sub
    Public Sub setLocalPDORef(ByRef local_pdo As Object)
        _localPDO = local_pdo
    End Sub

    Public Sub setLicenseSerialNumber(license_number As Integer)
        _licenseSerialNumber = license_number
    End Sub


    ''' <summary>
    ''' Does not stop the sync itself; it only raises the flag readable through isCancelled and
    ''' updates the label. DoEvents paints the new label text at once.
    ''' </summary>
    Private Sub buttonCancelClick(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        _isCancelled = True
        statusLabel.Text = MultiLang.Translate("Cancel Pending")
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Call after every option and reference is set and before the timer first ticks, because the
    ''' tick handler uses _sync. For example, an assemblyLocation of C:\App gives
    ''' C:\App\Req\sync_reference.xml. Path.Combine throws if assemblyLocation is Nothing.
    ''' </summary>
    Public Sub initialize()
        _syncRefXMLLocation = System.IO.Path.Combine(assemblyLocation, "Req", "sync_reference.xml")
        _sync = New belmemex.datasync.NewSync
        _sync.ReferenceDefinitionFile = _syncRefXMLLocation
        _sync.setLicenseSerialNumber(_licenseSerialNumber)
        _sync.setNetworkPDO(_networkPDO)
        _sync.setLocalPDO(_localPDO)
        _sync.downSyncSchedule = _downSyncSchedule
        _sync.clearDeletedAssets = _clearDeletedAssets
        _sync.downSyncMessage = _downSyncMessage
        _sync.syncMessageBlob = _syncMessageBlob
        _sync.begin_msg_gmt = _beginMsgDate
        _sync.end_msg_gmt = endMsgDate
        _sync.getTests = _getTests
        _sync.getTestEventRawData = _getTestEventRawData
        _sync.isHiddenSynch = _isHiddenSynch
        ' The sync object gets a reference to this form, so it can reach the form's public members
        ' while it runs.
        _sync.SyncProgress = Me
        _sync.assemblyLocation = assemblyLocation
        _sync.refreshLocalAssetOnDownsync = _refreshLocalAssetOnDownsync
        _sync.AgentOrgSite = _agentOrgSite
        _sync.AgentID = _agentID
        _sync.dataSyncAssetList = _dataSyncAssetList
        _sync.downSyncSiteList = _downSyncSiteList
        ' Fixed at 10 here; no property of this form changes it.
        _sync.setMaxNumberTestsPerTest = 10
    End Sub

    ''' <summary>
    ''' Hides the form first for a hidden sync, so the whole run happens without a visible dialog.
    ''' </summary>
    Private Sub Timer_DataSync_Tick(sender As Object, e As EventArgs) Handles Timer_DataSync.Tick
        If _isHiddenSynch Then
            Me.Visible = False
        End If




        ' Turned off before the sync starts, so the timer cannot fire again and begin a second run
        ' while this one is in progress.
        Timer_DataSync.Enabled = False






        Dim start_time As Date = Now
        Dim endTime As Date


        Try
            ' Flag table: up and down together call sync; up alone calls upSync; down alone calls
            ' downSync with False for its fifth argument; neither shows a warning. For example,
            ' upSync=False and downsync=True takes the downSync branch.
            If _upSync = True Then
                If _downsync = True Then
                    _sync.sync(_beginTestDate, _endTestDate, _baselineOnly, Me, _syncSingleAssetMode, _selectedNode, _getTestEventRawData)
                Else
                    _sync.upSync(_beginTestDate, _endTestDate, Me, _syncSingleAssetMode, _selectedNode)
                End If
            Else
                If _downsync = True Then
                    _sync.downSync(_beginTestDate, _endTestDate, _baselineOnly, Me, False, _syncSingleAssetMode, _selectedNode, _getTestEventRawData)
                Else
                    MessageBox.Show(MultiLang.Translate("Please select either upload or download."), MultiLang.Translate("Selection Missing"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Leaves without setting DialogResult, so the dialog stays open; the timer is
                    ' already off, so no sync starts on a later tick.
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            ' A failed sync ends the dialog here, without the completion message.
            MessageBox.Show(MultiLang.Translate("An error occurred while DataSyncing!"), MultiLang.Translate("Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The Abort result lets the caller tell a failed run apart from a successful one,
            ' which returns OK.
            Call DisplayError(ex, "")
            Me.DialogResult = DialogResult.Abort
            Exit Sub
        End Try
        endTime = Now
        ' Clears the task label and lets it repaint before the modal message box blocks the form.
        LabelTask.Text = ""
        Application.DoEvents()

        ' Shown whenever the sync call returns without an exception, including after Cancel was
        ' pressed, so a caller needing to know about cancellation must check isCancelled.
        MessageBox.Show(MultiLang.Translate("DataSync complete."), MultiLang.Translate("Sync Complete"), MessageBoxButtons.OK, MessageBoxIcon.Information)


        ' Ending the dialog (rather than hiding it, which under Mono left the windows it had disabled
        ' disabled) leaves the form undisposed, so the caller can still read isCancelled and the
        ' other properties.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
