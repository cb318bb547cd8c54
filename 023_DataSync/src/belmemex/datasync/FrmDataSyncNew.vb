' Lets a user gather assets into a sync list, shows that list as a tree of sites under a
' local-machine root, and starts a FormDataSyncProgress that downloads, uploads or does both for
' the listed assets. The host must call setLocation, setUiRef, setNetworkPDORef, setLocalPdoRef
' and setOpenFormData before FormInitialize, because that method builds file paths from the
' location and queries both late-bound data objects. The shared state is _dataSyncAssetList:
' loading from the local database, the last sync's error log, paste, drag-and-drop and hidden sync
' all add NodeTagData entries to it, drawVisibleTree_NoWL rebuilds the tree from it, and
' StartDataSync hands it to the progress form. Options, error records and last sync times live in
' XML files under the Req folder, and clearing local data replaces the database files with a
' default copy.
Imports System.ComponentModel
Imports System.Xml
Imports DataSync.belmemex.datasync.OpenFormData
Imports belmemex
Imports belmemex.util.ConnectionToken
Imports belmemex.util.General
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util.MultiLang
Imports belmemex.util.NodeTagData
Imports belmemex.util.BelmemexTimeZoneInformation
Imports belmemex.util.SQLSMO_Interface
Imports belmemex.util
Imports util = belmemex.util
Imports System.Text.RegularExpressions

Namespace belmemex.datasync
''' <summary>
''' Each open window is tracked on its own: OnGotFocus and OnClosing identify it to OpenFormData by
''' GetHashCode, while the shared formopen flag is one value for all instances.
''' </summary>
Public Class FrmDataSyncNew

    ''' <summary>
    ''' Each value is a position in _imageListFiles, and loadSiteNavImageList adds the icons in that
    ''' same order, so assigning one of these to ImageIndex shows the matching icon. Reordering the
    ''' enum or the file array without the other swaps icons in the tree.
    ''' </summary>
    Public Enum navIndex
        site = 0
        conditionNormal = 1
        conditionObserve = 2
        conditionWarning = 3
        conditionSevere = 4
        conditionUnassigned = 5
        check = 6
        deleted = 7
        local = 8
        errorIcon = 9
    End Enum
    ''' <summary>
    ''' Base folder for the Req, Icons and db subfolders. It stays empty until setLocation runs;
    ''' with an empty value Path.Combine yields paths relative to the working directory.
    ''' </summary>
    Friend assemblyLocation As String = ""
    ''' <summary>
    ''' Node type of the single root node that drawVisibleTree_NoWL creates. WATCHLIST_TYPE below is
    ''' matched by buttonDeselect and BeforeExpand, though the tree drawn here only holds root, site
    ''' and asset nodes.
    ''' </summary>
    Public Const ROOT_TYPE As String = "root"
    Public Const WATCHLIST_TYPE As String = "watchlist"
    Public Const BELMEMEX_SITE As String = "000003F0066FD34F"
    Public Const CRLF As String = vbCrLf
    Private UNASSIGNED_ASSETS_NAME As String = Global.belmemex.util.MultiLang.Translate("Unassigned Assets")
    Private UNASSIGNED_ASSETS_WATCHLIST_ID As String = "-1"
    'Variable to determine if form is already open
    Public Shared formopen As Boolean = False

    ''' <summary>
    ''' _networkPDO, _localPDO and _UI are declared As Object, so every member called on them is
    ''' bound at run time. A misspelled member name therefore compiles and only fails when that line
    ''' runs.
    ''' </summary>
    Private _networkPDO As Object
    Private _localPDO As Object
    Private _UI As Object
    Private _openFormData As OpenFormData
    Private _syncOptionsXMLLocation As String
    Private _syncErrorFileXMLLocation As String = ""
    Private _syncHistoryFileXMLLocation As String = ""
    Private _singleSiteCode As String = ""
    ''' <summary>
    ''' Receives the selection dataset used for hidden sync. FormInitialize passes it to
    ''' addMultiSelectionToAssetList only when hiddenSync is True, and that method reads its item
    ''' table.
    ''' </summary>
    Public WriteOnly Property setAssetDS As DataSet
        Set(value As DataSet)

            _assetsDS = value

        End Set
    End Property
    Private _remoteSitesDS As DataSet
    Private _localAssetListDS As DataSet
    Private _assetsDS As DataSet = Nothing
    ''' <summary>
    ''' Set when buttonDeselect flags an asset as deletePending. A download started while it is True
    ''' also sets upSync on the progress form.
    ''' </summary>
    Private _hasDelete As Boolean = False
    ''' <summary>
    ''' Starts False. loadDataSyncArrayList turns it True when a local asset's site is found in the
    ''' network site list or when the list is empty, and clearDB_Click sets it after a clear. While
    ''' it is False the sync buttons do nothing and adding assets is refused.
    ''' </summary>
    Private _isSameEnterprise As Boolean = False
    Private _syncRight As Boolean
    ''' <summary>
    ''' Toggled by each DragDrop: a drop that finds it False adds the selection and sets it True,
    ''' and the next drop only sets it back to False, so drops are processed alternately.
    ''' </summary>
    Private _justDropped As Boolean = False
    Private _isSingleSite As Boolean = False
    ''' <summary>
    ''' True only when the single-asset check box is checked and the selected tree node has no
    ''' descendants. The sync buttons refuse a single-asset sync without it, and StartDataSync
    ''' passes the selected node only when it is True.
    ''' </summary>
    Private _allowSingleAsset As Boolean
    ''' <summary>
    ''' Master list of assets to sync, created empty in FormInitialize. Each entry keeps siteCode
    ''' for the asset's own site and currentSite for the site node it is grouped under in the tree.
    ''' </summary>
    Private _dataSyncAssetList As List(Of NodeTagData)
    ''' <summary>
    ''' Site codes handed to the progress form; buildSyncSiteList replaces the list before each
    ''' sync.
    ''' </summary>
    Private _downSyncSiteList As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Icon file names looked up in the Icons folder. A missing file falls back to the UI's default
    ''' icon instead of leaving a gap, which keeps the positions in step with navIndex.
    ''' </summary>
    Private _imageListFiles As String() = New String() {"base_site.ico", "condition_normal.ico", "condition_observe.ico", "condition_warning.ico", "condition_severe.ico", "condition_unassigned.ico", "check.ico", "remove.ico", "local_machine.ico", "error.ico"}
    Public WriteOnly Property setLocation As String
        Set(value As String)

            assemblyLocation = value

        End Set
    End Property
    ''' <summary>
    ''' The four setters only store references, and each must run before FormInitialize. ByRef adds
    ''' nothing here, because the field keeps the reference it was given.
    ''' </summary>
    Public Sub setUiRef(ByRef UI As Object)
        _UI = UI
    End Sub
    Public Sub setNetworkPDORef(ByRef network_pdo As Object)
        _networkPDO = network_pdo
    End Sub
    Public Sub setLocalPdoRef(ByRef local_pdo As Object)
        _localPDO = local_pdo
    End Sub
    Public Sub setOpenFormData(ByRef open_form_data As OpenFormData)
        _openFormData = open_form_data
    End Sub
    ''' <summary>
    ''' Records this window as the selected one in the shared OpenFormData and names the DataSync
    ''' selection group on the UI. MyBase.OnGotFocus is not called, so GotFocus handlers on this
    ''' form are not raised.
    ''' </summary>
    Protected Overrides Sub OnGotFocus(e As EventArgs)
        _openFormData.selectedForm = Me.GetHashCode
        _UI.activeFormSelectionGroup = DataSync.name
    End Sub
    ''' <summary>
    ''' Clears the shared open flag, unregisters this window by hash code and disposes the form.
    ''' MyBase.OnClosing is not called, so no Closing handlers run for this form.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        formopen = False
        _openFormData.removeForm(Me.GetHashCode)
        MyBase.Dispose()
    End Sub
    ''' <summary>
    ''' Attached to the options form's Disposed event in preferencesClick. It undoes the Enabled =
    ''' False set there and brings this window back to the front.
    ''' </summary>
    Public Sub optionsFormClose(sender As Object, e As EventArgs)
        Me.Enabled = True
        Me.BringToFront()
    End Sub
    ''' <summary>
    ''' When True, FormInitialize adds the assets from setAssetDS and immediately starts a download
    ''' on a progress form that is not shown as a dialog.
    ''' </summary>
    Private _hiddenSync As Boolean = False
    ''' <summary>
    ''' Indicates if an autodownsync should occur silently
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property hiddenSync As Boolean
        Get
            Return _hiddenSync
        End Get
        Set(ByVal value As Boolean)
            _hiddenSync = value
        End Set
    End Property
    'SyncOption variables  
    Private _downsyncMsg As Boolean = False
    ''' <summary>
    ''' These option flags are loaded from sync_options.xml by getSyncOptionsFromXML, can be changed
    ''' through the properties below, and are copied onto each progress form by StartDataSync.
    ''' </summary>
    Private _clearDeleted As Boolean = False
    Private _downsyncTest As Boolean = False
    Private _downsyncTestRawData As Boolean = False
    Private _useMessageDate As Boolean = False
    Private _syncMessageBlob As Boolean = False
    Private _syncSchedules As Boolean = False
    Private _useBaseline As Boolean = False
    Private _refreshAssetOnDownsync As Boolean = False

    'SyncOptions Setters and Getter

    Public Property syncSchedules As Boolean
        Get
            ' getSyncOptionsFromXML forces this flag to False after reading the file, and
            ' StartDataSync sends downSyncSchedule = False whatever it holds.
            Return _syncSchedules
        End Get
        Set(ByVal value As Boolean)
            _syncSchedules = value
        End Set
    End Property

    Public Property refreshAssetOnDownsync As Boolean
        Get
            Return _refreshAssetOnDownsync
        End Get
        Set(ByVal value As Boolean)
            _refreshAssetOnDownsync = value
        End Set
    End Property
    Public Property useBaseline As Boolean
        Get
            Return _useBaseline
        End Get
        Set(ByVal value As Boolean)
            _useBaseline = value
        End Set
    End Property
    Public Property downsyncMsg As Boolean
        Get
            Return _downsyncMsg
        End Get
        Set(ByVal value As Boolean)
            _downsyncMsg = value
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
    Public Property useMessageDate As Boolean
        Get
            Return _useMessageDate
        End Get
        Set(ByVal value As Boolean)
            _useMessageDate = value
        End Set
    End Property
    Public Property downsyncTest As Boolean
        Get
            Return _downsyncTest
        End Get
        Set(ByVal value As Boolean)
            _downsyncTest = value
        End Set
    End Property
    Public Property downsyncTestRawData As Boolean
        Get
            Return _downsyncTestRawData
        End Get
        Set(ByVal value As Boolean)

            _downsyncTestRawData = value

        End Set
    End Property
    ''' <summary>
    ''' Exposes _clearDeleted; the options file column for it is cleardeletedassets and the progress
    ''' form receives it as clearDeletedAssets.
    ''' </summary>
    Public Property clearDeletedAsset As Boolean
        Get
            Return _clearDeleted
        End Get
        Set(ByVal value As Boolean)
            _clearDeleted = value
        End Set
    End Property
    'Test Dates
    Private _useTestDates As Boolean = False
    ''' <summary>
    ''' GMT date strings for the test and message windows. FormInitialize fills them with one month
    ''' ago to one day ahead; StartDataSync sends the test pair only when _useTestDates is True and
    ''' the message pair only when _useMessageDate is True, and empty strings otherwise.
    ''' </summary>
    Private _beginGMTTestTime As String = ""
    Private _endGMTTestTime As String = ""
    Private _beginGMTMsgTime As String = ""
    Private _endGMTMsgTime As String = ""

    Public Property useTestDates As Boolean
        Get
            Return _useTestDates
        End Get
        Set(ByVal value As Boolean)
            _useTestDates = value
        End Set
    End Property
    Public Property beginTestDate As String
        Get
            Return _beginGMTTestTime
        End Get
        Set(ByVal value As String)
            _beginGMTTestTime = value
        End Set
    End Property
    Public Property endTestDate As String
        Get
            Return _endGMTTestTime
        End Get
        Set(ByVal value As String)
            _endGMTTestTime = value
        End Set
    End Property
    Public Property beginMsgDate As String
        Get
            Return _beginGMTMsgTime
        End Get
        Set(ByVal value As String)
            _beginGMTMsgTime = value
        End Set
    End Property
    Public Property endMsgDate As String
        Get
            Return _endGMTMsgTime
        End Get
        Set(ByVal value As String)
            _endGMTMsgTime = value
        End Set
    End Property
    ''' <summary>
    ''' Counts opens of the options form with blank dates; only its zero test is read, so it just
    ''' marks whether the first open has happened.
    ''' </summary>
    Private _initializedDataSyncOptions As Integer = 0

    Private Sub FrmDataSyncNew_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
    End Sub

    Private Sub FrmDataSyncNew_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

    Private Sub selectedAssetCB_CheckedChanged(sender As Object, e As EventArgs) Handles selectedAssetCB.CheckedChanged
        ' Clearing the local database is blocked while single-asset mode is on.
        BtnClearDB.Enabled = Not selectedAssetCB.Checked
    End Sub

    Private Sub BtnDownSync_Click(sender As Object, e As EventArgs) Handles BtnDownSync.Click
        ' Runs only for same-enterprise data. Trace: with the single-asset box checked and a site
        ' node selected, _allowSingleAsset is False, so a message shows and nothing syncs; with an
        ' empty list a different message shows. The last-sync labels and the count refresh in
        ' every case, even when _isSameEnterprise is False.
        If _isSameEnterprise Then
            If selectedAssetCB.Checked Then
                If Not _allowSingleAsset Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select an asset"), Global.belmemex.util.MultiLang.Translate("No Asset selected"), MessageBoxButtons.OK)
                    Return
                End If
            End If
            If _dataSyncAssetList.Count > 0 Then
                Dim progress_form As New FormDataSyncProgress
                progress_form.downsync = True
                ' Assets flagged deletePending by buttonDeselect make a download also request an
                ' upload on the same progress form.
                If _hasDelete Then progress_form.upSync = True
                StartDataSync(progress_form)
            Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("No data to download"), Global.belmemex.util.MultiLang.Translate("Down Sync Error"), MessageBoxButtons.OK)
            End If
        End If
        displayLastSyncInformation()
        DisplayAssetCountReadyToSync()
    End Sub

    Private Sub BtnUpLoad_Click(sender As Object, e As EventArgs) Handles BtnUpLoad.Click
        ' Same checks as the download button. After the sync, refreshUI reloads the main window's
        ' current asset display and its preferences.
        If _isSameEnterprise Then
            If selectedAssetCB.Checked Then
                If Not _allowSingleAsset Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select an asset"), Global.belmemex.util.MultiLang.Translate("No Asset selected"), MessageBoxButtons.OK)
                    Return
                End If
            End If
            If _dataSyncAssetList.Count > 0 Then
                Dim progress_form As New FormDataSyncProgress
                progress_form.upSync = True
                StartDataSync(progress_form)
            Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("No data to upload"), Global.belmemex.util.MultiLang.Translate("Upload Sync Error"), MessageBoxButtons.OK)
            End If
            refreshUI()
        End If
        displayLastSyncInformation()
        DisplayAssetCountReadyToSync()
    End Sub

    ''' <summary>
    ''' Sets both directions on one progress form, so a single run both uploads and downloads.
    ''' </summary>
    Private Sub BtnTwoWay_Click(sender As Object, e As EventArgs) Handles BtnTwoWay.Click
        If _isSameEnterprise Then
            If selectedAssetCB.Checked Then
                If Not _allowSingleAsset Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select an asset"), Global.belmemex.util.MultiLang.Translate("No Asset selected"), MessageBoxButtons.OK)
                    Return
                End If
            End If
            If _dataSyncAssetList.Count > 0 Then
                Dim progress_form As New FormDataSyncProgress
                progress_form.upSync = True
                progress_form.downsync = True
                StartDataSync(progress_form)
            Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("No data to download or upload"), Global.belmemex.util.MultiLang.Translate("Sync Error"), MessageBoxButtons.OK)
            End If
            refreshUI()
        End If
        displayLastSyncInformation()
        DisplayAssetCountReadyToSync()
    End Sub

    ''' <summary>
    ''' Adds the main window's current selection to the list. A missing selection mode shows one
    ''' prompt and sets show_message False, so the later non-asset branch does not prompt again. A
    ''' single asset is first counted on the network: a count of zero means the asset no longer
    ''' exists there and nothing is added. Multiple selections go through the selection dataset.
    ''' </summary>
    Private Sub MSPaste_Click(sender As Object, e As EventArgs) Handles MSPaste.Click
        Try
            sb.Text = Global.belmemex.util.MultiLang.Translate("Building tree from pasted selection...")
            Me.Cursor = Cursors.WaitCursor
            Dim show_message As Boolean = True
            If _UI.activeselection.uiselectionmode Is Nothing Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select one or more assets"))
                show_message = False
            End If
            ' nodetype is read even when the selection mode is Nothing; a failure there lands in
            ' the Catch, which resets the cursor and shows the exception text.
            If _UI.activeselection.nodetype = "asset" Then
                Dim asset_count As Integer
                If _UI.activeselection.isSingleSelectMode Then
                    asset_count = _networkPDO.getAssetCount(_UI.activeselection.asset.asset_org_site, _UI.activeselection.asset.asset_UUID)
                    If asset_count = 0 Then
                        MessageBox.Show(Global.belmemex.util.MultiLang.Translate("This Asset has been deleted"), Global.belmemex.util.MultiLang.Translate("Deleted Asset"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.Cursor = Cursors.Default
                        Return
                    End If
                    addSingleSelection(_UI.activeselection.asset)
                Else
                    addMultiSelectionToAssetList(_UI.activeselection.uimultiselectiondataset)
                End If
            Else
                If show_message Then MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Please select one or more assets"))
            End If
            Me.Cursor = Cursors.Default
            DisplayAssetCountReadyToSync()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, Global.belmemex.util.MultiLang.Translate("Paste Selection Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The drop takes assets from the main window's active selection, not from e.Data, so whatever
    ''' is selected there is what gets added. Any exception is swallowed, leaving the list and
    ''' _justDropped as they were at that point.
    ''' </summary>
    Private Sub visibleSyncTreeView_DragDrop(sender As Object, e As DragEventArgs) Handles visibleSyncTreeView.DragDrop
        Try
            If Not _justDropped Then
                If _UI.activeselection.isSingleSelectMode Then
                    addSingleSelection(_UI.activeselection.asset)
                    _justDropped = True
                Else
                    addMultiSelectionToAssetList(_UI.activeselection.uimultiselectiondataset)
                    _justDropped = True
                End If
                DisplayAssetCountReadyToSync()
            Else
                _justDropped = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub visibleSyncTreeView_DoubleClick(sender As Object, e As EventArgs) Handles visibleSyncTreeView.DoubleClick
    End Sub

    Private Sub visibleSyncTreeView_DragEnter(sender As Object, e As DragEventArgs) Handles visibleSyncTreeView.DragEnter
        ' Any drag is accepted as a move; the payload is never inspected because DragDrop reads
        ' the main window's selection instead.
        e.Effect = DragDropEffects.Move
    End Sub

    Private Sub visibleSyncTreeView_DragOver(sender As Object, e As DragEventArgs) Handles visibleSyncTreeView.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    Protected Sub visibleSyncTreeView_BeforeExpand(sender As Object, e As TreeViewCancelEventArgs) Handles visibleSyncTreeView.BeforeExpand
        Try
            visibleSyncTreeView.BeginUpdate()
            Select Case e.Node.Tag.nodetype.ToString()
                Case "segment"
                Case "site"
                Case ROOT_TYPE
                Case WATCHLIST_TYPE
            End Select
        Catch ex As Exception
        Finally
            visibleSyncTreeView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes whether a single-asset sync is allowed. GetNodeCount(True) counts all
    ''' descendants, so only a leaf qualifies: a site node holding three assets returns 3 and
    ''' disables it, an asset node returns 0 and enables it. With no node selected the exception is
    ''' swallowed and the previous value stays.
    ''' </summary>
    Protected Sub visibleSyncTreeView_Select(sender As Object, e As TreeViewEventArgs) Handles visibleSyncTreeView.AfterSelect
        Try
            If selectedAssetCB.Checked Then
                If visibleSyncTreeView.SelectedNode.GetNodeCount(True) = 0 Then
                    _allowSingleAsset = True
                Else
                    _allowSingleAsset = False
                End If
            Else
                _allowSingleAsset = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the AfterSelect test on mouse up, so checking the box and then clicking the node
    ''' that is already selected, which raises no AfterSelect, still updates _allowSingleAsset.
    ''' </summary>
    Protected Sub visibleSyncTreeView_Click(sender As Object, e As MouseEventArgs) Handles visibleSyncTreeView.MouseUp
        Try
            If selectedAssetCB.Checked Then
                If visibleSyncTreeView.SelectedNode.GetNodeCount(True) = 0 Then
                    _allowSingleAsset = True
                Else
                    _allowSingleAsset = False
                End If
            Else
                _allowSingleAsset = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Protected Sub visibleSyncTreeView_Delete(sender As Object, e As KeyEventArgs) Handles visibleSyncTreeView.KeyDown
        ' The Delete key goes through removeNode, which deletes from the local database only for
        ' asset nodes whose tag is marked populated.
        Select Case e.KeyCode
            Case Keys.Delete
                removeNode(visibleSyncTreeView, visibleSyncTreeView.SelectedNode)
        End Select
    End Sub

    Private Sub FrmDataSyncNew_Closed(sender As Object, e As EventArgs) Handles Me.Closed
    End Sub

    ''' <summary>
    ''' Removes or flags the selected tree item. Asset nodes in the tree carry copies of the list
    ''' entries, so the list is searched by id rather than changed through the node's Tag. Flagged
    ''' entries stay in the list with deletePending set; StartDataSync removes them from the local
    ''' database and the list after the next visible sync. The tree is then redrawn so a flagged
    ''' asset shows the deleted icon.
    ''' </summary>
    Private Sub buttonDeselect_Click(sender As Object, e As EventArgs) Handles buttonDeselect.Click
        Dim selected_node As TreeNode = visibleSyncTreeView.SelectedNode
        Try
            sb.Text = Global.belmemex.util.MultiLang.Translate("Removing selected items...")
            ' DoEvents lets the status bar text paint before the work starts.
            Application.DoEvents()
            Select Case selected_node.Tag.nodetype.ToString()
                Case "asset"
                    ' Not binds more loosely than =, so the second test means errorAsset is True.
                    ' An error asset that is absent from the local as_and_sg_child table is
                    ' dropped from the list at once; any other asset is flagged for deletion and
                    ' its error log record is removed.
                    If _localAssetListDS.Tables("as_and_sg_child").Select("child_id='" & selected_node.Tag.id & "'").Length = 0 And Not selected_node.Tag.errorAsset = False Then
                        removeNodeFromDataSyncAssetList(selected_node.Tag.id)
                    Else
                        For i As Integer = 0 To _dataSyncAssetList.Count - 1
                            If _dataSyncAssetList(i).Id = selected_node.Tag.id Then
                                _dataSyncAssetList(i).deletePending = True
                                _hasDelete = True
                                removeErrorFromLog(selected_node.Tag.id)
                                Exit For
                            End If
                        Next
                    End If
                Case WATCHLIST_TYPE
                    For Each child_node As TreeNode In selected_node.Nodes
                        If _localAssetListDS.Tables("as_and_sg_child").Select("child_id='" & child_node.Tag.id & "'").Length = 0 Then
                            removeNodeFromDataSyncAssetList(selected_node.Tag.id)
                        Else
                            For i As Integer = 0 To _dataSyncAssetList.Count - 1
                                If _dataSyncAssetList(i).Id = selected_node.Tag.id Then
                                    _dataSyncAssetList(i).deletePending = True
                                    _hasDelete = True
                                    Exit For
                                End If
                            Next
                        End If
                    Next
            End Select
            drawVisibleTree_NoWL()
            DisplayAssetCountReadyToSync()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the local database after confirmations. Trace: no local dataset goes straight to
    ''' deletion; zero local assets asks Yes/No; same-enterprise data offers an upload first (Yes
    ''' uploads, No skips, Cancel stops) and then asks OK/Cancel; other-enterprise data only asks
    ''' OK/Cancel. The form closes afterwards whether or not the clear succeeded.
    ''' </summary>
    Private Sub clearDB_Click(sender As Object, e As EventArgs) Handles BtnClearDB.Click
        Dim upload_result As DialogResult
        Dim delete_result As DialogResult
        Dim progress_form As New FormDataSyncProgress
        If _localAssetListDS Is Nothing Then
            delete_result = DialogResult.OK
        Else
            If _localAssetListDS.Tables(0).Rows.Count = 0 Then
                If MessageBox.Show(Global.belmemex.util.MultiLang.Translate("There are no assets on your local database. Do you still want to clear the local database?"), Global.belmemex.util.MultiLang.Translate("Clear Local Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question) = DialogResult.Yes Then
                    delete_result = DialogResult.OK
                Else
                    Return
                End If
            Else
                If _isSameEnterprise Then
                    upload_result = MessageBox.Show(Global.belmemex.util.MultiLang.Translate("All local data will be deleted, would you like to upload data before deleting?"), Global.belmemex.util.MultiLang.Translate("Clear Local Data"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If upload_result = DialogResult.Yes Then
                        progress_form.upSync = True
                        StartDataSync(progress_form)
                    End If
                    If Not upload_result = DialogResult.Cancel Then
                        delete_result = MessageBox.Show(Global.belmemex.util.MultiLang.Translate("All local data will be deleted and will not be saved.  Click ok to delete all local data, or cancel"), Global.belmemex.util.MultiLang.Translate("Clear Local Data"), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                    End If
                Else
                    delete_result = MessageBox.Show(Global.belmemex.util.MultiLang.Translate("All local data will be deleted and can not be saved.  Click ok to delete all local data, or cancel"), Global.belmemex.util.MultiLang.Translate("Clear Local Data"), MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                End If
            End If
        End If
        ' A result variable that was never assigned stays DialogResult.None, which is neither
        ' Cancel nor OK, so a question that was not asked does not stop the flow and an unasked
        ' delete question deletes nothing.
        If progress_form.isCancelled Or upload_result = DialogResult.Cancel Or delete_result = DialogResult.Cancel Then Return
        If delete_result = DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            sb.Text = Global.belmemex.util.MultiLang.Translate("Clearing application data...")
            Application.DoEvents()
            ' Only a successful clear records the clear time and empties the list; the user is
            ' told to restart rather than the form reloading itself.
            If clearOutLocal() Then
                ' Passes empty strings for the two earlier time slots and the current GMT time for
                ' the last, the same order in which getSyncHistory returns up, down and cleared
                ' times.
                synchHistory.setSyncHistory(_syncHistoryFileXMLLocation, "", "", Global.belmemex.util.General.getCurrentGMTFormat())
                _dataSyncAssetList.Clear()
                InformUser.Info(Global.belmemex.util.MultiLang.Translate("Local Database has been cleared. Please restart the DataSync."), Global.belmemex.util.MultiLang.Translate("Database Cleared"))
            End If
        End If
        Me.Cursor = Cursors.Default
        Close()
        ' Set after Close whenever the method gets this far, including when the delete was
        ' declined; the two earlier returns skip it.
        _isSameEnterprise = True
    End Sub

    ''' <summary>
    ''' Opens the options form as a modeless window tied to this one: setDataSync lets it write the
    ''' option properties back, and this form stays disabled until the options form is disposed.
    ''' </summary>
    Public Sub preferencesClick(sender As Object, e As EventArgs) Handles PreferencesToolStripMenuItem.Click
        Dim frmdatasyncnewoptions As New frmdatasyncnewoptions
        frmdatasyncnewoptions.setUiRef(_UI)
        frmdatasyncnewoptions.setLocation = assemblyLocation
        frmdatasyncnewoptions.setDataSync = Me

        _UI.addform(frmdatasyncnewoptions)
        AddHandler frmdatasyncnewoptions.Disposed, AddressOf optionsFormClose
        Me.Enabled = False

        ' The first open always passes blank dates, and so does any open while test dates are off.
        ' Trace: first click, counter 0 to 1, blanks; a later click with _useTestDates True passes
        ' the four stored strings.
        If _initializedDataSyncOptions = 0 Or Not _useTestDates Then
            _initializedDataSyncOptions += 1
            frmdatasyncnewoptions.FormInitialize("", "", "", "")
        Else
            frmdatasyncnewoptions.FormInitialize(_beginGMTTestTime, _endGMTTestTime, _beginGMTMsgTime, _endGMTMsgTime)
        End If

        frmdatasyncnewoptions.Show()
    End Sub

    ''' <summary>
    ''' Order matters: the XML paths must be set before displayLastSyncInformation reads the history
    ''' file, the version check runs before any data is loaded, and loadDataSyncArrayList must run
    ''' before the enterprise test because it is what sets _isSameEnterprise. On a version mismatch
    ''' only Clear DB stays enabled.
    ''' </summary>
    Public Sub FormInitialize()
        selectedAssetCB.Visible = True
        _dataSyncAssetList = New List(Of NodeTagData)

        ' All three files sit in the Req subfolder of assemblyLocation; createOptionsXML writes
        ' the options file there when it is missing.
        _syncErrorFileXMLLocation = System.IO.Path.Combine(assemblyLocation, "Req", "sync_error_log.xml")
        _syncOptionsXMLLocation = System.IO.Path.Combine(assemblyLocation, "Req", "sync_options.xml")
        _syncHistoryFileXMLLocation = System.IO.Path.Combine(assemblyLocation, "Req", "sync_record.xml")

        'get the previous time for upload/download
        displayLastSyncInformation()
        If Not (isLocalDBSameAsNetwork()) Then

            Dim msg As String = Global.belmemex.util.MultiLang.TranslateFormat("Current local database does not match the version on the network.{0}Current local data must be updated before data transfer can commence", Environment.NewLine)
            Dim title As String = Global.belmemex.util.MultiLang.Translate("Mismatch Database Version")
            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            MSPaste.Enabled = False
            buttonDeselect.Enabled = False
            BtnDownSync.Enabled = False
            BtnUpLoad.Enabled = False
            BtnTwoWay.Enabled = False
            BtnClearDB.Enabled = True
            selectedAssetCB.Enabled = False
        Else
            Try
                ' Loads the local asset and segment table, used for the list and for icon choice
                ' in copynode, and the network site list, used to name site nodes and to test the
                ' enterprise. A failure shows the message and returns before options, icons and
                ' the list are loaded.
                _localAssetListDS = _localPDO.getSiteAssetAndSegment
                _remoteSitesDS = _networkPDO.getsiteslist
            Catch ex As Exception
                MessageBox.Show(ex.Message, Global.belmemex.util.MultiLang.Translate("Data Sync Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            ' Options are read before any sync can start, because StartDataSync copies them onto
            ' the progress form.
            getSyncOptionsFromXML()

            Cursor.Current = Cursors.AppStarting
            ' The image list is attached to the tree before drawVisibleTree_NoWL assigns
            ' ImageIndex values to nodes.
            loadSiteNavImageList()
            ' In single-site mode the site is taken from the first local row's parent_site; with
            ' no local rows _singleSiteCode stays empty.
            If _isSingleSite Then
                If _localAssetListDS.Tables("as_and_sg_child").Rows.Count > 0 Then
                    _singleSiteCode = _localAssetListDS.Tables("as_and_sg_child").Rows(0)("parent_site")
                End If
            End If
            loadDataSyncArrayList()
            ' Hidden sync adds the supplied selection before the error log is read, so
            ' errorCheckLastSync finds those assets already listed and only flags them.
            If _hiddenSync Then
                addMultiSelectionToAssetList(_assetsDS)
            End If

            ' Error assets from the previous run are merged before the first draw so they appear
            ' with the error icon.
            errorCheckLastSync()
            drawVisibleTree_NoWL()

            'Let's Tell 'em!
            If Not _isSameEnterprise Then
                Dim msg As String = Global.belmemex.util.MultiLang.TranslateFormat("Current local database contains data from another enterprise edition.{0}Current local data must be deleted before data transfer can commence", Environment.NewLine)
                Dim title As String = Global.belmemex.util.MultiLang.Translate("Enterprise/Data Mismatch")
                MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                MSPaste.Enabled = False
                buttonDeselect.Enabled = False
                BtnDownSync.Enabled = False
                BtnUpLoad.Enabled = False
                BtnTwoWay.Enabled = False
                BtnClearDB.Enabled = True
                selectedAssetCB.Enabled = False
            Else
                ' Each top-level node and its descendants are expanded and then given status icons
                ' by markNodePopulated, which overrides the health icons of populated or error
                ' assets.
                For Each f As TreeNode In visibleSyncTreeView.Nodes
                    expandAllNodesAndChildren(f)
                    f.ExpandAll()
                    markNodePopulated(f)
                Next

                ' Upload and two-way need at least one asset; the download button is not toggled
                ' here.
                If _dataSyncAssetList.Count > 0 Then
                    BtnUpLoad.Enabled = True
                    BtnTwoWay.Enabled = True
                Else
                    BtnUpLoad.Enabled = False
                    BtnTwoWay.Enabled = False
                End If
                DisplayAssetCountReadyToSync()
                'Test Dates
                _beginGMTTestTime = General.convertTestDateTimeStandardFormat(CStr(Date.Now.AddMonths(-1)), 0)
                ' The default test and message windows run from one month before now to one day
                ' after now. CStr formats each date with the current culture before
                ' convertTestDateTimeStandardFormat reformats it.
                _endGMTTestTime = General.convertTestDateTimeStandardFormat(CStr(Date.Now.AddDays(1)), 0)
                'Msg Dates
                _beginGMTMsgTime = General.convertTestDateTimeStandardFormat(CStr(Date.Now.AddMonths(-1)), 0)
                _endGMTMsgTime = General.convertTestDateTimeStandardFormat(CStr(Date.Now.AddDays(1)), 0)

                formopen = True

                ' A hidden sync only downloads, and only when the list has entries; StartDataSync
                ' returns right after starting the progress form's timer.
                If _hiddenSync Then
                    If _dataSyncAssetList.Count > 0 Then
                        Dim FormDataSyncProgress As FormDataSyncProgress = New FormDataSyncProgress
                        FormDataSyncProgress.downsync = True
                        FormDataSyncProgress.isHiddenSynch = _hiddenSync
                        StartDataSync(FormDataSyncProgress)
                    End If
                End If

                'MenuCollection RightClick Agent
                Dim org_site As String = ""
                ' The rights check uses the active site's code, or an empty string when there is
                ' none.
                If _UI.activeSelection.site.site_code Is Nothing = False Then
                    If _UI.activeSelection.site.site_code <> "" Then
                        org_site = _UI.activeSelection.site.site_code
                    End If
                End If
                ' Without the AgentComponent right every action button is disabled, including
                ' Clear DB, which the earlier branches leave enabled.
                If _UI.activeselection.agentrights.checkRights(agentRightsEnum.AgentComponent, org_site) = False Then
                    MSPaste.Enabled = False
                    buttonDeselect.Enabled = False
                    BtnDownSync.Enabled = False
                    BtnUpLoad.Enabled = False
                    BtnTwoWay.Enabled = False
                    BtnClearDB.Enabled = False 'Enable for debugging only
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares db_version from the first row of the first table on each side. The local query is
    ''' tried a second time if it returns Nothing; the network query is not. If either side is still
    ''' Nothing the result is False, so FormInitialize disables syncing. A table with no rows makes
    ''' Rows(0) throw, and nothing here catches it.
    ''' </summary>
    Public Function isLocalDBSameAsNetwork() As Boolean
        Dim ret_value As Boolean = False
        Dim dbinfo_data_local As New DataSet
        Dim dbinfo_data_network As New DataSet
        dbinfo_data_network = _networkPDO.getdbInfo
        dbinfo_data_local = _localPDO.getdbInfo
        If dbinfo_data_local Is Nothing Then
            dbinfo_data_local = _localPDO.getdbInfo
        End If

        If dbinfo_data_network Is Nothing = False And dbinfo_data_local Is Nothing = False Then
            'Check the two tables
            If dbinfo_data_network.Tables(0).Rows(0)("db_version") = dbinfo_data_local.Tables(0).Rows(0)("db_version") Then
                ret_value = True
            End If
        End If

        Return ret_value
    End Function

    ''' <summary>
    ''' Rebuilds ImageList1 in the order of _imageListFiles. Each icon is copied into a new Bitmap
    ''' inside the Using block so the file opened by Image.FromFile is released. A file that still
    ''' fails to load is skipped by the empty Catch, which shifts every later image down one index
    ''' and puts navIndex values out of step with the icons.
    ''' </summary>
    Public Sub loadSiteNavImageList()
        ImageList1.Images.Clear()
        Dim img As System.Drawing.Image
        Dim image_path As String = ""
        For index = 0 To _imageListFiles.Length - 1
            Try

                'find icon from the file
                image_path = System.IO.Path.Combine(assemblyLocation, "Icons", _imageListFiles(index))
                ' The fallback path comes from the main UI, so every missing file shows the same
                ' default image.
                If System.IO.File.Exists(image_path) = False Then
                    image_path = _UI.returnDefaultIcon
                End If

                Using file_img As System.Drawing.Image = Image.FromFile(image_path)
                    img = New System.Drawing.Bitmap(file_img)
                End Using
                ' The key is the index as text, but tree nodes select images by ImageIndex, that
                ' is, by position.
                ImageList1.Images.Add(CStr(index), img)
            Catch ex As Exception
            End Try
        Next

        visibleSyncTreeView.ImageList = ImageList1
    End Sub
    Private Sub AddImageToImageList(ByVal file_name As String)
        ImageList1.Images.Add(Image.FromFile(System.IO.Path.Combine(assemblyLocation, file_name)))
    End Sub
    ''' <summary>
    ''' Merges the previous sync's error log into the list. For each record with a non-empty
    ''' assetUUID, an asset already listed only gets errorAsset set; an unlisted asset is looked up
    ''' on the network and added from the first row of the returned segment table, with its site
    ''' taken from segment_site. Records whose lookup returns no segment rows are skipped. Any
    ''' exception ends the whole pass silently.
    ''' </summary>
    Private Sub errorCheckLastSync()
        'Logic
        'Check if log file even exists
        'open it.
        'if it has no rows then return
        'declare temp variable of AssetorgSite, and asset_uuid
        'loop through
        'get asset__uuid
        'get assetorgsite
        'if not contains this asset then
        'get asset datarow
        'create nodetagdata
        'add to array
        'else
        'change errorAsset
        Dim node_tag_data As New NodeTagData
        Dim syncErrorLogDS As New DataSet
        Try
            If System.IO.File.Exists(_syncErrorFileXMLLocation) Then
                syncErrorLogDS.ReadXml(_syncErrorFileXMLLocation)
                ' A file that yields no tables means there is nothing to merge.
                If syncErrorLogDS.Tables.Count = 0 Then Return
                Dim asset_uuid As String = ""
                Dim asset_org_site As String = ""
                For Each dr As DataRow In syncErrorLogDS.Tables(0).Rows
                    asset_uuid = dr.Item("assetUUID").ToString
                    asset_org_site = dr.Item("assetorgsite")
                    If asset_uuid <> "" Then
                        If doesArrayListContainAsset(_dataSyncAssetList, asset_uuid) = False Then
                            Dim asset_segment_DS As DataSet = _networkPDO.getBelmeMexAssetParentsByAssetList(asset_org_site, asset_uuid)
                            If asset_segment_DS.Tables.Contains("segment") Then
                                If asset_segment_DS.Tables("segment").Rows.Count > 0 Then
                                    Dim drAsset As DataRow = asset_segment_DS.Tables("segment").Rows(0)

                                    node_tag_data = New NodeTagData
                                    node_tag_data.nodeType = "asset"
                                    node_tag_data.Placeholder = False
                                    node_tag_data.name = drAsset.Item("asset_name")
                                    node_tag_data.siteCode = drAsset.Item("segment_site")
                                    node_tag_data.currentSite = drAsset.Item("segment_site")
                                    node_tag_data.Id = asset_uuid
                                    node_tag_data.as_db_site = drAsset.Item("as_db_site")
                                    node_tag_data.as_db_id = drAsset.Item("as_db_id")
                                    node_tag_data.as_type_code = drAsset.Item("as_type_code")
                                    ' errorAsset makes copynode and markNodePopulated show the
                                    ' error icon, and StartDataSync keeps such entries even when
                                    ' deletePending is set.
                                    node_tag_data.errorAsset = True

                                    If _dataSyncAssetList Is Nothing = False Then
                                        _dataSyncAssetList.Add(node_tag_data)
                                    End If

                                    drAsset = Nothing
                                End If

                            End If
                        Else
                            For i = 0 To _dataSyncAssetList.Count - 1
                                If _dataSyncAssetList(i).Id = asset_uuid Then
                                    _dataSyncAssetList(i).errorAsset = True
                                    Exit For
                                End If
                            Next

                        End If
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the first log record whose assetUUID matches and rewrites the file; further records
    ''' for the same id stay. An id containing a single quote breaks the Select filter, and the
    ''' swallowed exception leaves the file unchanged.
    ''' </summary>
    Private Sub removeErrorFromLog(ByRef asset_UUID As String)

        Dim syncErrorDS As New DataSet()
        Try
            If System.IO.File.Exists(_syncErrorFileXMLLocation) Then
                syncErrorDS.ReadXml(_syncErrorFileXMLLocation)
                If syncErrorDS.Tables.Count = 0 Then Return
                Dim query As String = "assetUUID='" + asset_UUID + "'"
                Dim logged_asset() As DataRow = syncErrorDS.Tables(0).Select(query)
                If logged_asset.Length > 0 Then
                    syncErrorDS.Tables(0).Rows.Remove(logged_asset(0))
                    syncErrorDS.WriteXml(_syncErrorFileXMLLocation)
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the single row of each of the message, test and asset tables. A value counts as True
    ''' only when its text is true in any letter case; anything else, including an empty cell, is
    ''' False. Column names are matched in lower case and unknown columns are ignored. If a table is
    ''' missing, the exception is swallowed and every option not yet read keeps its previous value.
    ''' </summary>
    Private Sub getSyncOptionsFromXML()
        Dim syncOptionsDS As New DataSet
        Dim dc As DataColumn
        Dim value As Boolean = False
        Try
            'Read the sync options file
            'if it doesn't exist
            'createOptionsXML
            If System.IO.File.Exists(_syncOptionsXMLLocation) = False Then
                ' A missing file is first written with defaults, so a first run reads messages
                ' off, attachments off, message dates off, tests on, raw test data off, baseline
                ' on, asset refresh off and deleted-asset clearing on.
                createOptionsXML()
            End If

            syncOptionsDS.ReadXml(_syncOptionsXMLLocation)

            'Check (loop through each table) and attribute (column name)
            For Each dc In syncOptionsDS.Tables("message").Columns
                If syncOptionsDS.Tables("message").Rows(0)(dc.ColumnName).ToString.ToLower = "true" Then
                    value = True
                Else
                    value = False
                End If
                Select Case dc.ColumnName.ToLower
                    Case "getmessages"
                        _downsyncMsg = value
                    ' Both spellings map to the attachment option, so files written with either
                    ' column name are read the same way.
                    Case "getattachmets", "getattachments"
                        _syncMessageBlob = value
                    Case "msgdates"
                        _useMessageDate = value
                End Select
            Next
            ' The default file has no testdates column, so _useTestDates stays False until a file
            ' containing that column is read.
            For Each dc In syncOptionsDS.Tables("test").Columns
                If syncOptionsDS.Tables("test").Rows(0)(dc.ColumnName).ToString.ToLower = "true" Then
                    value = True
                Else
                    value = False
                End If
                Select Case dc.ColumnName.ToLower
                    Case "gettests"
                        _downsyncTest = value
                    Case "gettestrawdata"
                        _downsyncTestRawData = value
                    Case "frombaseline"
                        _useBaseline = value
                    Case "testdates"
                        _useTestDates = value
                End Select
            Next
            'SyncSchedules is disabled for now
            _syncSchedules = False

            For Each dc In syncOptionsDS.Tables("asset").Columns
                If syncOptionsDS.Tables("asset").Rows(0)(dc.ColumnName).ToString.ToLower = "true" Then
                    value = True
                Else
                    value = False
                End If
                Select Case dc.ColumnName.ToLower
                    Case "assetdatadown"
                        _refreshAssetOnDownsync = value
                    Case "cleardeletedassets"
                        _clearDeleted = value
                End Select
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes a DataSyncOptions file with three one-row tables of string values. Errors are
    ''' swallowed, in which case the ReadXml that follows in getSyncOptionsFromXML fails and is
    ''' caught there.
    ''' </summary>
    Public Sub createOptionsXML()
        Dim dsSyncOptions As New DataSet("DataSyncOptions")
        Dim dt As New DataTable
        Try
            dt = New DataTable("message")
            dt.Columns.Add("getMessages")
            dt.Columns.Add("getAttachments")
            dt.Columns.Add("msgDates")

            Dim dr As DataRow = dt.NewRow
            dr("getMessages") = "false"
            dr("getAttachments") = "false"
            dr("msgDates") = "false"
            dt.Rows.Add(dr)
            dsSyncOptions.Tables.Add(dt)

            dt = New DataTable("test")
            dt.Columns.Add("getTests")
            dt.Columns.Add("getTestRawData")
            dt.Columns.Add("fromBaseline")

            dr = dt.NewRow
            dr("getTests") = "true"
            dr("getTestRawData") = "false"
            dr("fromBaseline") = "true"
            dt.Rows.Add(dr)
            dsSyncOptions.Tables.Add(dt)

            dt = New DataTable("asset")
            dt.Columns.Add("assetdatadown")
            dt.Columns.Add("cleardeletedassets")

            dr = dt.NewRow
            dr("assetdatadown") = "false"
            dr("cleardeletedassets") = "true"
            dt.Rows.Add(dr)
            dsSyncOptions.Tables.Add(dt)

            dsSyncOptions.WriteXml(_syncOptionsXMLLocation)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds every type A row of the local table that passes the single-site filter and is not yet
    ''' listed. Populated is set because these assets already exist in the local database, which
    ''' gives them the check icon. Independently of that filter, each row's child_site is looked up
    ''' in the network site table, and exactly one match sets _isSameEnterprise. An empty list also
    ''' counts as the same enterprise.
    ''' </summary>
    Public Sub loadDataSyncArrayList()

        Dim add_node As Boolean
        Try
            For Each local_node As DataRow In _localAssetListDS.Tables("as_and_sg_child").Select("type='A'")
                If Not _isSingleSite Or _singleSiteCode = local_node("child_site") Then
                    add_node = False
                    If Not (doesArrayListContainAsset(_dataSyncAssetList, local_node("child_id").ToString)) Then
                        add_node = True
                    End If
                    If add_node Then
                        Dim asset_tag_data As New NodeTagData
                        asset_tag_data = createAssetNodeTagData(local_node("child_site"), local_node("child_id"), local_node("user_tag_ident"), local_node("as_db_site"), local_node("as_db_id"), local_node("as_type_code"), local_node("parent_site"), local_node("lc_health_level_id").ToString)
                        asset_tag_data.Populated = True
                        _dataSyncAssetList.Add(asset_tag_data)
                    End If
                End If
                ' Check for enterprise data
                If _remoteSitesDS.Tables("site").Select("site_code = '" & local_node("child_site") & "'").Length = 1 Then
                    ' Once True it stays True; a later row from an unknown site does not reset it.
                    _isSameEnterprise = True
                End If
            Next
            If _dataSyncAssetList.Count = 0 Then
                _isSameEnterprise = True
            End If
        Catch ex As Exception
        End Try

    End Sub

    'Functions related to Selection Paste
    Public Sub loadSegmentTreenodeAssets(ByVal site_code As String, ByVal parent_segment_uuid As String, ByVal selected_node As TreeNode, ByRef pdo_to_use As Object)
        ' Fetches the assets on one segment through the supplied data object and adds a node under
        ' selected_node for each asset not already somewhere beneath it. Nothing happens when
        ' selected_node is Nothing; a failure shows a fixed message instead of the exception text.
        Dim query_str As String
        If selected_node Is Nothing = False Then
            query_str = ""
            Try
                Dim assets_ds As DataSet = pdo_to_use.getAssetsOnSegmentList(site_code, parent_segment_uuid, , False, query_str)
                For Each asset_dt As DataTable In assets_ds.Tables
                    For Each asset_dr As DataRow In asset_dt.Rows
                        If treeContains(selected_node, site_code, asset_dr("asset_UUID").ToString) Is Nothing Then
                            'add node
                            addAssetToTreeNode(asset_dr, selected_node)
                        End If
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("May have encountered a Nothing Value from the Database..."), Global.belmemex.util.MultiLang.Translate("pdo.getAssetsOnSegmentList - Called From class SiteTreeView - loadAssets"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds an asset node from a data row unless a node with the same site and asset id already
    ''' exists beneath last_tree_node, in which case it returns Nothing. The icon follows
    ''' lc_health_level_id: DBNull gives -1 and the unassigned icon, 5 normal, 4 observe, 3 warning,
    ''' 2 severe, and any other value, such as 1, the unassigned icon.
    ''' </summary>
    Protected Function addAssetToTreeNode(ByVal asset_datarow As DataRow, ByRef last_tree_node As TreeNode) As TreeNode
        Dim new_node As TreeNode

        If treeContains(last_tree_node, asset_datarow("asset_org_site"), asset_datarow("asset_UUID")) Is Nothing Then

            new_node = New TreeNode(asset_datarow("user_tag_ident"))
            Dim node_tag_data As New NodeTagData
            node_tag_data.nodeType = "asset"
            node_tag_data.Placeholder = False
            node_tag_data.name = asset_datarow("user_tag_ident")
            node_tag_data.siteCode = asset_datarow("asset_org_site")
            node_tag_data.Id = asset_datarow("asset_UUID").ToString
            node_tag_data.as_db_site = asset_datarow("as_db_site")
            node_tag_data.as_db_id = asset_datarow("as_db_id")
            node_tag_data.as_type_code = asset_datarow("as_type_code")
            If asset_datarow("lc_aa_tmp_id") Is DBNull.Value = False Then
                node_tag_data.lc_aa_tmp_id = asset_datarow("lc_aa_tmp_id")
            End If
            If asset_datarow("lc_aa_tmp_id") Is DBNull.Value = False Then
                node_tag_data.lc_aa_local_as = asset_datarow("lc_aa_local_as")
            End If

            Try
                ' A health lookup failure is reported, but the node is still added with the tag
                ' fields set before the failure.
                If asset_datarow("lc_health_level_id") Is DBNull.Value = True Then
                    node_tag_data.lc_health_level_ID = -1
                    node_tag_data.belmemex_health_name = "Un-Assigned"
                    node_tag_data.lc_color_code = "255,255,255"
                    new_node.ImageIndex = navIndex.conditionUnassigned
                    new_node.SelectedImageIndex = navIndex.conditionUnassigned
                Else

                    node_tag_data.lc_health_level_ID = asset_datarow("lc_health_level_id")
                    node_tag_data.belmemex_health_name = asset_datarow("belmemex_health_name")
                    node_tag_data.lc_color_code = asset_datarow("lc_color_code")

                    'This really needs to be in a reasonable function with accessible, named constants
                    'Select the image
                    Select Case asset_datarow("lc_health_level_id").ToString
                        Case "5"
                            new_node.ImageIndex = navIndex.conditionNormal
                            new_node.SelectedImageIndex = navIndex.conditionNormal
                        Case "4"
                            new_node.ImageIndex = navIndex.conditionObserve
                            new_node.SelectedImageIndex = navIndex.conditionObserve
                        Case "3"
                            new_node.ImageIndex = navIndex.conditionWarning
                            new_node.SelectedImageIndex = navIndex.conditionWarning
                        Case "2"
                            new_node.ImageIndex = navIndex.conditionSevere
                            new_node.SelectedImageIndex = navIndex.conditionSevere
                        Case Else
                            'undefined
                            new_node.ImageIndex = navIndex.conditionUnassigned
                            new_node.SelectedImageIndex = navIndex.conditionUnassigned
                    End Select
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Error getting lc_health_level_id")
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("An error occurred while trying to get the lc_health_level_id from the Database..."), Global.belmemex.util.MultiLang.Translate("Error adding asset to tree"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            new_node.Tag = node_tag_data
            last_tree_node.Nodes.Add(new_node)
            Return new_node
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Builds the site list for a sync: a fixed code first, then the code of each second-level
    ''' node, which are the site nodes under the root, then the sites added by
    ''' addAssetSummaryListToDownSyncSiteList. Each code appears once. An exception returns with the
    ''' list built so far.
    ''' </summary>
    Protected Sub buildSyncSiteList()
        _downSyncSiteList = New List(Of String)

        '        Create list of all sites from asset list
        '        Create list of all sites for all assets
        '        Insert all sites from all assets

        Try
            ' This fixed code is always the first entry in the list.
            _downSyncSiteList.Add("0000000000000000")

            'create list from assets
            For Each node As TreeNode In visibleSyncTreeView.Nodes
                For Each childNode As TreeNode In node.Nodes
                    Dim siteCode As String = childNode.Tag.siteCode
                    If _downSyncSiteList.Contains(siteCode) = False Then
                        _downSyncSiteList.Add(siteCode)
                    End If
                Next
            Next

            'add too much? if site on list that contains watchlist but no list assets?
            addAssetSummaryListToDownSyncSiteList()

        Catch
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Sends the network a table of site and uuid pairs for every listed asset, then adds each
    ''' asset's site plus the non-empty model_agent_site and template_agent_site of every returned
    ''' row, skipping duplicates. Errors are swallowed, so on failure the list keeps what was added
    ''' up to that point.
    ''' </summary>
    Protected Sub addAssetSummaryListToDownSyncSiteList()
        Dim assetSummaryListDS As New DataSet
        Try
            Dim assetDS As New DataSet
            assetDS.Tables.Add("assets")
            assetDS.Tables(0).Columns.Add("asset_org_site")
            assetDS.Tables(0).Columns.Add("asset_uuid")
            For i As Integer = 0 To _dataSyncAssetList.Count - 1
                Dim dr As DataRow = assetDS.Tables(0).NewRow
                If (_downSyncSiteList.Contains(_dataSyncAssetList(i).asset_org_site) = False) Then _downSyncSiteList.Add(_dataSyncAssetList(i).asset_org_site)
                dr("asset_org_site") = _dataSyncAssetList(i).asset_org_site
                dr("asset_uuid") = _dataSyncAssetList(i).Id
                assetDS.Tables(0).Rows.Add(dr)
            Next

            assetSummaryListDS = _networkPDO.getAssetAssignmentSummaryList(assetDS)

            For Each row As DataRow In assetSummaryListDS.Tables(0).Rows

                ' ToString turns a DBNull site into an empty string, which the test below skips.
                Dim siteCode As String = row("model_agent_site").ToString
                If siteCode <> "" Then
                    If (_downSyncSiteList.Contains(siteCode) = False) Then _downSyncSiteList.Add(siteCode)
                End If

                siteCode = row("template_agent_site").ToString
                If siteCode <> "" Then
                    If (_downSyncSiteList.Contains(siteCode) = False) Then _downSyncSiteList.Add(siteCode)
                End If

            Next
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Only nodes whose tag is populated, meaning the asset is in the local database, are removed,
    ''' and the local deletion must report success before the node and its list entry go. A failed
    ''' deletion leaves both and shows a message.
    ''' </summary>
    Protected Sub removeNode(ByRef tree_view As TreeView, ByRef tree_node As TreeNode)
        If (tree_view Is Nothing Or tree_node Is Nothing) Then Return

        tree_view.BeginUpdate()

        If tree_node.Tag.populated Then

            'remove from PDO
            Dim node_removed As Boolean = False
            If tree_node.Tag.nodetype = "asset" Then
                node_removed = _localPDO.removeAsset(tree_node.Tag.sitecode, tree_node.Tag.id)
            Else 'should not do anything here
                Return
            End If

            'remove from the treeview
            If node_removed Then
                tree_view.Nodes.Remove(tree_node)
                removeNodeFromDataSyncAssetList(tree_node.Tag.id)
            Else
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Asset failed to delete from local database"), Global.belmemex.util.MultiLang.Translate("Delete Error"))
            End If
        End If

        tree_view.EndUpdate()
    End Sub
    ''' <summary>
    ''' Depth-first search for a node whose tag has both the given site code and id, starting with
    ''' tree_node itself. Trace: searching for site S and id 7 checks the start node, then the first
    ''' child, then that child's whole subtree before the next child, and returns the first match or
    ''' Nothing.
    ''' </summary>
    Public Function treeContains(ByRef tree_node As TreeNode, ByVal site_id As String, ByVal node_tag_id As String) As TreeNode
        'from current node, root, down to every child node
        'node_tag_id is always unique within the tree with the exception of many site(Unassigned asset parents)
        If tree_node Is Nothing Then Return Nothing

        If tree_node.Tag.sitecode = site_id And tree_node.Tag.id = node_tag_id Then
            Return tree_node
        Else
            'recursive check children
            For Each childNode As TreeNode In tree_node.Nodes
                If childNode.Tag.sitecode = site_id And childNode.Tag.id = node_tag_id Then
                    Return childNode
                Else
                    Dim found_node As TreeNode = treeContains(childNode, site_id, node_tag_id)
                    If found_node Is Nothing = False Then Return found_node
                End If
            Next
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Sets _syncRight for the given site. In the standard application mode every site is allowed;
    ''' in any other mode the AgentComponent right for that site is required. An exception leaves
    ''' the previous value, so callers read whatever the last successful check produced.
    ''' </summary>
    Private Sub checkRights(Optional ByVal site_code As String = "")
        Try
            If _UI.activeSelection.appMode <> Global.belmemex.util.AppMode.Standard Then
                If _UI.activeselection.agentrights.checkRights(agentRightsEnum.AgentComponent, site_code) Then
                    _syncRight = True
                Else
                    _syncRight = False
                End If
            Else
                _syncRight = True
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shared and recursive: sets status icons on this node and all descendants. A populated,
    ''' non-error, non-deleted asset gets the check icon; an error node gets the deleted icon when
    ''' isDeleted is set, otherwise the error icon; every other node keeps its icon. Every node's
    ''' Tag, including root and site tags, must expose these members, since they are read
    ''' late-bound.
    ''' </summary>
    Public Shared Sub markNodePopulated(ByRef tree_node As TreeNode)
        tree_node.TreeView.BeginUpdate()

        If tree_node.Tag.nodetype = "asset" And tree_node.Tag.populated = True And tree_node.Tag.errorAsset = False And tree_node.Tag.isDeleted = False Then
            tree_node.ImageIndex = navIndex.check
            tree_node.SelectedImageIndex = navIndex.check
        ElseIf tree_node.Tag.errorAsset = True Then
            If tree_node.Tag.isDeleted = True Then
                tree_node.ImageIndex = navIndex.deleted
                tree_node.SelectedImageIndex = navIndex.deleted
            Else
                tree_node.ImageIndex = navIndex.errorIcon
                tree_node.SelectedImageIndex = navIndex.errorIcon
            End If
        End If

        tree_node.TreeView.EndUpdate()
        'mark current node as populated
        'asset might have been previously label
        'populated error but now took care of...

        For Each childNode As TreeNode In tree_node.Nodes
            'make recursive call on child nodes
            markNodePopulated(childNode)
        Next
    End Sub
    ''' <summary>
    ''' Cancels the Current Database which will clear out the database.
    ''' </summary>
    ''' <remarks></remarks>
    ''' <returns>True once the local database is cleared.</returns>
    Private Function clearOutLocal() As Boolean
        'Delete from local database
        Dim results As Boolean
        Dim attached As Boolean
        Dim cleared As Boolean = False
        ' Replaces the local database with the default copy: detach it if attached, delete its
        ' data and log files, copy the default files into their place, attach them under the same
        ' name, and empty the site table. Returns True only when all of that finished without an
        ' exception. The tree and the error log are cleared when the method reaches its end, even
        ' after an exception; the early returns for a failed detach, undeletable files or a failed
        ' attach skip both.
        Dim smo_interface As New SQLSMO_Interface
        ' The database name comes from the local connection token, so detach and attach act on
        ' whichever database that token names.
        Dim db_name As String = _localPDO.connectToken.Database
        smo_interface.initialize(_localPDO.connectToken, False, "-1")
        Dim db_location_dir As String = System.IO.Path.Combine(assemblyLocation, "db")
        Dim db_mdf As String = System.IO.Path.Combine(System.IO.Path.Combine(db_location_dir, "MCEGold_FT"), "belmemex_db_ft.mdf")
        Dim db_ldf As String = System.IO.Path.Combine(System.IO.Path.Combine(db_location_dir, "MCEGold_FT"), "belmemex_db_ft.ldf")
        Dim db_default_mdf As String = System.IO.Path.Combine(System.IO.Path.Combine(db_location_dir, "default"), "default.mdf")
        Dim db_default_ldf As String = System.IO.Path.Combine(System.IO.Path.Combine(db_location_dir, "default"), "default.ldf")

        ' attached is filled through the ByRef argument.
        results = smo_interface.IsDBAttached(db_name, attached, True, Nothing)
        If attached Then
            ' If detaching fails, the connection is closed and False returned before any file is
            ' touched.
            results = smo_interface.detachDB(db_name, True)

            If results = False Then
                Me.Cursor = Cursors.Default
                smo_interface.closeConnection()
                Return False
            End If
        End If

        Try
            If System.IO.File.Exists(db_mdf) Then
                System.IO.File.Delete(db_mdf)
            End If

            If System.IO.File.Exists(db_ldf) Then
                System.IO.File.Delete(db_ldf)
            End If

            ' Existence is tested again after deleting; if either file is still there, the default
            ' copy is not attempted.
            If System.IO.File.Exists(db_mdf) Or System.IO.File.Exists(db_ldf) Then
                Dim msg As String = Global.belmemex.util.MultiLang.TranslateFormat("Could not remove previous database files.{0}Please ensure you have rights to delete files and try again.", Environment.NewLine)
                Dim title As String = Global.belmemex.util.MultiLang.Translate("Clear local DB failed")
                MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                results = False
            Else
                'copy files over then attach, into the folder made where it is missing
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(db_mdf))
                ' The target folder is created first, which does nothing when it already exists,
                ' so the copy also works after the folder was removed.
                General.CopyFileAndRights(db_default_mdf, db_mdf)
                General.CopyFileAndRights(db_default_ldf, db_ldf)

                results = smo_interface.attachDB(db_name, db_mdf, db_ldf)
            End If

            If results = False Then
                Me.Cursor = Cursors.Default
                smo_interface.closeConnection()
                Return False
            End If

            ' The site table is emptied even in the fresh copy, so the result does not depend on
            ' what the default files contain.
            smo_interface.SMOScriptExecute(db_name, "delete from site", Nothing, True, Nothing)
            cleared = True
        Catch ex As Exception
            Dim msg As String = Global.belmemex.util.MultiLang.TranslateFormat("An error occurred while trying to clear the local database - {0} EX - {1}", Environment.NewLine, ex.Message)
            Dim title As String = Global.belmemex.util.MultiLang.Translate("Clear Local DB Failed")
            MessageBox.Show(msg, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        smo_interface.closeConnection()
        visibleSyncTreeView.Nodes.Clear()

        'Delete errorlog file
        If System.IO.File.Exists(_syncErrorFileXMLLocation) Then
            System.IO.File.Delete(_syncErrorFileXMLLocation)
        End If

        Return cleared
    End Function
    Public Sub expandAllNodes(ByRef tree_node As TreeNode)
        Dim pdo_to_use As Object = _networkPDO
        If tree_node.TreeView Is visibleSyncTreeView Then pdo_to_use = _localPDO

        tree_node.TreeView.BeginUpdate()

        Select Case CStr(tree_node.Tag.nodetype)
            Case "segment"
            Case "site"
                For Each childNode As TreeNode In tree_node.Nodes
                    expandAllNodes(childNode)
                Next
            Case "asset"
        End Select

        tree_node.TreeView.EndUpdate()
    End Sub
    Public Sub expandAllNodesAndChildren(ByRef tree_node As TreeNode)

        Call expandAllNodes(tree_node)

        For Each childNode As TreeNode In tree_node.Nodes
            expandAllNodesAndChildren(childNode)
        Next
    End Sub
    ''' <summary>
    ''' The count is the plain list length, so it includes entries flagged deletePending and error
    ''' assets.
    ''' </summary>
    Private Sub DisplayAssetCountReadyToSync()
        sb.Text = Global.belmemex.util.MultiLang.TranslateFormat("Ready to sync {0} assets.", _dataSyncAssetList.Count)
    End Sub
    ''' <summary>
    ''' Removes top-level nodes from last to first so removal never shifts an index still to be
    ''' visited, emptying each subtree first and clearing populated on each removed node's Tag.
    ''' Asset nodes drawn by drawVisibleTree_NoWL carry tags made by copynode, so this reset does
    ''' not reach the entries in _dataSyncAssetList.
    ''' </summary>
    Public Shared Sub emptyTreeView(ByRef tree_view As TreeView)
        Dim child_node As TreeNode
        Try
            tree_view.BeginUpdate()
            For i As Integer = tree_view.GetNodeCount(False) - 1 To 0 Step -1
                child_node = tree_view.Nodes.Item(i)
                emptyTreeNode(child_node)
                child_node.Tag.populated = False
                tree_view.Nodes.Remove(child_node)
            Next
            tree_view.EndUpdate()
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Same bottom-up removal for one node's children, recursing before each removal so the deepest
    ''' nodes go first.
    ''' </summary>
    Public Shared Sub emptyTreeNode(ByRef root_tree_node As TreeNode)
        Dim child_node As TreeNode
        For i As Integer = root_tree_node.GetNodeCount(False) - 1 To 0 Step -1
            child_node = root_tree_node.Nodes.Item(i)
            emptyTreeNode(child_node)
            child_node.Tag.populated = False
            root_tree_node.Nodes.Remove(child_node)
        Next
    End Sub
    ''' <summary>
    ''' Adds one asset object from the main window. The rights check and the single-site test both
    ''' use the asset's segment site, while siteCode keeps its own site and currentSite decides
    ''' which site node shows it. An asset already listed is skipped without a message, and the tree
    ''' is redrawn in both cases.
    ''' </summary>
    Public Function addSingleSelection(ByRef asset_to_add As Object) As Boolean
        Dim result As Boolean

        Try
            If _isSameEnterprise = False Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Can not add assets from this Enterprise, please clear your local database"), Global.belmemex.util.MultiLang.Translate("Paste Selection Error"), MessageBoxButtons.OK)
                Return False
            End If

            'check if user has rights to add assets from this site
            checkRights(asset_to_add.asset_segmentsite)
            If _syncRight = False Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Not authorized to sync assets from this site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            'if single site mode and asset lives off site return false
            If Not _isSingleSite Or _singleSiteCode = asset_to_add.asset_segmentsite Then

                'check if asset exists in current asset list then dont add it again
                If Not (doesArrayListContainAsset(_dataSyncAssetList, asset_to_add.asset_UUID)) Then
                    Dim node_tag_data As New NodeTagData
                    node_tag_data.nodeType = "asset"
                    node_tag_data.Placeholder = False
                    node_tag_data.name = asset_to_add.name
                    node_tag_data.siteCode = asset_to_add.asset_org_site
                    node_tag_data.Id = asset_to_add.asset_UUID
                    node_tag_data.as_db_site = asset_to_add.as_db_site
                    node_tag_data.as_db_id = asset_to_add.as_db_id
                    node_tag_data.as_type_code = asset_to_add.as_type_code
                    node_tag_data.currentSite = asset_to_add.asset_segmentsite
                    ' A DBNull health id is stored as 0 with the unassigned name and a white
                    ' colour code, unlike addAssetToTreeNode, which uses -1; otherwise only the id
                    ' is copied.
                    If asset_to_add.lc_health_level_id Is DBNull.Value = True Then
                        node_tag_data.lc_health_level_ID = 0
                        node_tag_data.belmemex_health_name = "Un-Assigned"
                        node_tag_data.lc_color_code = "255,255,255"
                    Else
                        node_tag_data.lc_health_level_ID = asset_to_add.lc_health_level_id
                    End If

                    _dataSyncAssetList.Add(node_tag_data)
                End If
            End If

            drawVisibleTree_NoWL()
            Return result

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds every row of the dataset's item table in order. The first row whose segment site fails
    ''' the rights check stops the loop; rows before it stay added, and one message follows the
    ''' redraw. Rows already listed or outside the single site are skipped silently. A dataset
    ''' without a valid item table returns False without redrawing.
    ''' </summary>
    Public Function addMultiSelectionToAssetList(ByRef multi_select_dataset As DataSet) As Boolean
        'Add a new Node Tag for each item in the asset dataset passed in (_uimultiselectiondataset)
        Try
            Dim accessDeniedSiteName As Boolean = False
            If _isSameEnterprise = False Then
                MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Can not add assets from this Enterprise, please clear your local database"), Global.belmemex.util.MultiLang.Translate("Paste Selection Error"), MessageBoxButtons.OK)
                Return False
            End If


            If General.isValidDatatable(multi_select_dataset, "item") Then
                For Each dr As DataRow In multi_select_dataset.Tables("item").Rows
                    checkRights(dr("asset_segmentsite"))
                    If _syncRight = False Then

                        accessDeniedSiteName = True
                        Exit For
                    End If

                    'if not single site mode or asset lives on site
                    If Not _isSingleSite Or _singleSiteCode = dr("asset_segmentsite") Then
                        'check if asset exists in current asset list then dont add it again

                        If Not (doesArrayListContainAsset(_dataSyncAssetList, dr("asset_uuid").ToString)) Then


                            Dim asset_tag_data As New NodeTagData
                            ' ToString on the health column turns DBNull into an empty string,
                            ' which createAssetNodeTagData treats as unassigned.
                            asset_tag_data = createAssetNodeTagData(dr("asset_org_site"), dr("asset_uuid").ToString, dr("name"), dr("as_db_site"), dr("as_db_id"), dr("as_type_code"), dr("asset_segmentsite"), dr("lc_health_level_id").ToString)
                            _dataSyncAssetList.Add(asset_tag_data)


                        End If
                    End If

                Next

                drawVisibleTree_NoWL()

                If accessDeniedSiteName Then
                    MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Not authorized to sync assets from a selected site."), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Linear, case-insensitive comparison of each entry's asset_id with the given id. A Nothing
    ''' list, or an entry whose asset_id is Nothing, raises an exception that is swallowed,
    ''' returning whatever was found so far.
    ''' </summary>
    Public Function doesArrayListContainAsset(ByVal array_list_to_check As List(Of NodeTagData), ByVal asset_uuid As String) As Boolean
        Dim result As Boolean = False
        Try
            For Each node_tag_data As NodeTagData In array_list_to_check
                If node_tag_data.asset_id.ToLower = asset_uuid.ToLower Then 'Not case-sensitive??
                    result = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try

        Return result
    End Function
    ''' <summary>
    ''' Rebuilds the whole tree from _dataSyncAssetList: one root, one site node per distinct
    ''' currentSite keyed by that code, and a copied asset node under its site. Trace: three assets,
    ''' two with currentSite S1 and one with S2, give a root with two site nodes holding two and one
    ''' assets. An asset whose site is missing from the network site table gets no site node and is
    ''' not drawn, though it stays in the list and the count.
    ''' </summary>
    Public Sub drawVisibleTree_NoWL()

        Dim assetuuid As String = ""
        Dim asset_org_site As String = ""
        Dim sites() As TreeNode
        'Enterprise Top Level = Root
        Dim root As New TreeNode
        'Bottom level = Asset node tag
        Try
            ' Every node is discarded first, so nodes added any other way do not survive a redraw.
            visibleSyncTreeView.BeginUpdate()
            'Empty treeview before draw (Removes any asset added from the DB) but leaves and pasted sites/assets from other sites.
            emptyTreeView(visibleSyncTreeView)
            'Check if dataAssetList is empty
            If _dataSyncAssetList.Count > 0 Then
                root.Text = Global.belmemex.util.MultiLang.Translate("Local Machine")
                root.Tag = New NodeTagData
                root.Tag.nodetype = ROOT_TYPE
                root.ImageIndex = navIndex.local
                root.SelectedImageIndex = navIndex.local
                visibleSyncTreeView.Nodes.Add(root)
                'Loop: Through each asset in the dataAssetList
                For i As Integer = 0 To _dataSyncAssetList.Count - 1
                    Dim asset As New TreeNode(_dataSyncAssetList.Item(i).name)
                    asset.Tag = _dataSyncAssetList.Item(i)
                    asset_org_site = _dataSyncAssetList(i).currentSite
                    assetuuid = _dataSyncAssetList(i).Id

                    'Does the root already have an "asset_org_site" child node.
                    If root.Nodes.ContainsKey(_dataSyncAssetList(i).currentSite) = False Then
                        'No asset_org_site child node exists
                        'Add asset_org_site child node to root
                        Dim dr() As DataRow
                        ' The site node's text comes from user_tag_ident of the matching network
                        ' site row.
                        dr = _remoteSitesDS.Tables("site").Select("site_code='" + asset_org_site + "'")
                        If dr.Length > 0 Then
                            root.Nodes.Add(asset_org_site, dr(0)("user_tag_ident"))
                            sites = root.Nodes.Find(asset_org_site, False)
                            sites(0).Tag = New NodeTagData
                            sites(0).Tag.nodeType = "site"
                            sites(0).Tag.sitecode = dr(0)("site_code")
                            sites(0).ImageIndex = navIndex.site
                            sites(0).SelectedImageIndex = navIndex.site
                        End If
                    End If
                    sites = root.Nodes.Find(asset_org_site, False)
                    If sites.Length > 0 Then
                        ' The node added to the tree is a copy with its own NodeTagData, so later
                        ' changes to tree tags do not reach the list.
                        asset = copynode(asset)
                        sites(0).Nodes.Add(asset)
                    End If

                Next

                ' Sort orders each level by node text, so sites and assets appear alphabetically
                ' whatever the list order.
                visibleSyncTreeView.Sort()

                'Expand root node and network node
                root.ExpandAll()
            End If

        Catch ex As Exception
        End Try
        visibleSyncTreeView.EndUpdate()
    End Sub
    ''' <summary>
    ''' Makes a new asset node with a fresh NodeTagData holding the source's fields, and picks its
    ''' icon in stages where a later stage wins: assets present in the local table get check or
    ''' error by populated; other assets get a health icon; then populated forces check, errorAsset
    ''' forces error, and deletePending or isDeleted forces the deleted icon. Trace: a populated
    ''' asset flagged deletePending ends with the deleted icon.
    ''' </summary>
    Public Function copynode(ByRef node_to_copy As TreeNode) As TreeNode
        Dim copy_node As TreeNode = Nothing
        Dim copy_tag_data As NodeTagData
        'Copy Node
        Try
            copy_node = New TreeNode(node_to_copy.Tag.Name)

            'Set Image based on the lc_health_level_id value
            Dim lcHealthIndex As String = node_to_copy.Tag.lc_health_level_id
            'is asset in local database health level isnt an issue, signifies stale data, not nec error
            If _localAssetListDS.Tables("as_and_sg_child").Select("child_id='" & node_to_copy.Tag.id & "'").Length > 0 Then
                If node_to_copy.Tag.populated = True Then
                    copy_node.ImageIndex = navIndex.check
                    copy_node.SelectedImageIndex = navIndex.check
                Else
                    copy_node.ImageIndex = navIndex.errorIcon
                    copy_node.SelectedImageIndex = navIndex.errorIcon
                End If
            Else
                If copy_node.ImageIndex <> navIndex.errorIcon Then
                    ' Health ids 5 to 2 map to normal, observe, warning and severe; anything else,
                    ' including the 0 stored for unassigned assets, gets the unassigned icon.
                    Select Case lcHealthIndex
                        Case "5"
                            copy_node.ImageIndex = navIndex.conditionNormal
                            copy_node.SelectedImageIndex = navIndex.conditionNormal
                        Case "4"
                            copy_node.ImageIndex = navIndex.conditionObserve
                            copy_node.SelectedImageIndex = navIndex.conditionObserve
                        Case "3"
                            copy_node.ImageIndex = navIndex.conditionWarning
                            copy_node.SelectedImageIndex = navIndex.conditionWarning
                        Case "2"
                            copy_node.ImageIndex = navIndex.conditionSevere
                            copy_node.SelectedImageIndex = navIndex.conditionSevere
                        Case Else
                            'undefined
                            copy_node.ImageIndex = navIndex.conditionUnassigned
                            copy_node.SelectedImageIndex = navIndex.conditionUnassigned
                    End Select
                End If
            End If


            'Set the Tag...
            copy_tag_data = New NodeTagData
            copy_tag_data.nodeType = "asset"
            copy_tag_data.Placeholder = False
            copy_tag_data.Name = node_to_copy.Tag.Name
            copy_tag_data.Sitecode = node_to_copy.Tag.Sitecode
            copy_tag_data.Id = node_to_copy.Tag.Id
            copy_tag_data.as_db_site = node_to_copy.Tag.as_db_site
            copy_tag_data.as_db_id = node_to_copy.Tag.as_db_id
            copy_tag_data.as_type_code = node_to_copy.Tag.as_type_code
            copy_tag_data.Populated = node_to_copy.Tag.populated
            copy_tag_data.deletePending = node_to_copy.Tag.deletepending
            copy_tag_data.errorAsset = node_to_copy.Tag.errorAsset
            copy_tag_data.isDeleted = node_to_copy.Tag.isDeleted
            Try
                'Can/Does the node_to_copy not have a lc_health_level_id? (Yet?)
                'Does the asset_lc_health_level table have an animio for this asset? Update and call drawVisible tree again to have the icons updated
                If node_to_copy.Tag.lc_health_level_id Is DBNull.Value = True Then
                    ' Same rule as in addSingleSelection: DBNull becomes 0 with the unassigned
                    ' name and white colour.
                    copy_tag_data.lc_health_level_ID = 0
                    copy_tag_data.belmemex_health_name = "Un-Assigned"
                    copy_tag_data.lc_color_code = "255,255,255"
                Else
                    copy_tag_data.lc_health_level_ID = node_to_copy.Tag.lc_health_level_id
                End If

                copy_node.Tag = copy_tag_data
            Catch ex As Exception
                copy_node = Nothing
            End Try

            If copy_node.Tag.Populated = True Then
                copy_node.ImageIndex = navIndex.check
                copy_node.SelectedImageIndex = navIndex.check
            End If
            If copy_node.Tag.errorAsset = True Then
                copy_node.ImageIndex = navIndex.errorIcon
                copy_node.SelectedImageIndex = navIndex.errorIcon
            End If
            If copy_node.Tag.deletePending = True Or copy_node.Tag.isdeleted = True Then
                copy_node.ImageIndex = navIndex.deleted
                copy_node.SelectedImageIndex = navIndex.deleted
            End If
        Catch ex As Exception
        End Try
        Return copy_node
    End Function

    ''' <summary>
    ''' Fills a new asset NodeTagData from plain values. An empty or Nothing health id becomes 0
    ''' with the unassigned name and white colour; any other text is assigned to lc_health_level_ID
    ''' as it is. If any assignment throws, Nothing is returned.
    ''' </summary>
    Public Function createAssetNodeTagData(ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal asset_name As String, ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal segment_site As String, ByVal lc_health_level_id As String) As NodeTagData
        Dim asset_tag_data As New NodeTagData
        Try
            asset_tag_data.nodeType = "asset"
            asset_tag_data.Placeholder = False
            asset_tag_data.deletePending = False
            asset_tag_data.currentSite = segment_site
            asset_tag_data.siteCode = asset_org_site
            asset_tag_data.Id = asset_uuid
            asset_tag_data.name = asset_name
            asset_tag_data.as_db_site = as_db_site
            asset_tag_data.as_db_id = as_db_id
            asset_tag_data.as_type_code = as_type_code
            If CObj(lc_health_level_id) Is DBNull.Value Or String.IsNullOrEmpty(lc_health_level_id) Then
                asset_tag_data.lc_health_level_ID = 0
                asset_tag_data.belmemex_health_name = "Un-Assigned"
                asset_tag_data.lc_color_code = "255,255,255"
            Else
                asset_tag_data.lc_health_level_ID = lc_health_level_id
            End If
        Catch ex As Exception
            asset_tag_data = Nothing
        End Try
        Return asset_tag_data
    End Function

    ''' <summary>
    ''' Removes only the first entry with the given id and stops, so the loop never runs past the
    ''' shortened list.
    ''' </summary>
    Public Sub removeNodeFromDataSyncAssetList(ByVal asset_UUID As String)
        For i As Integer = 0 To _dataSyncAssetList.Count - 1
            If _dataSyncAssetList(i).Id = asset_UUID Then
                _dataSyncAssetList.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Configures and runs one sync on the given progress form. A visible sync blocks in
    ''' ShowDialog; afterwards pending deletions are applied, the local table is reloaded and the
    ''' tree redrawn. A hidden sync returns right after starting the timer and skips all of that.
    ''' </summary>
    Private Sub StartDataSync(ByRef frm_data_sync_progress As FormDataSyncProgress)

        If frm_data_sync_progress.downsync Then
            Dim last_down_time As String = ""
            Dim last_up_time As String = ""
            Dim last_cleared_time As String = ""

            'Set last_down_time and last_up_time
            synchHistory.getSyncHistory(_syncHistoryFileXMLLocation, last_up_time, last_down_time, last_cleared_time)

            ' The three times are compared with the same dash marker that
            ' displayLastSyncInformation treats as no recorded time; when all three carry it, the
            ' local site table is emptied before the first download.
            If last_up_time = "-" And last_down_time = "-" And last_cleared_time = "-" Then
                'Delete from local database
                Dim smo_interface As New SQLSMO_Interface
                Dim db_name As String = _localPDO.connectToken.Database
                smo_interface.initialize(_localPDO.connectToken, False, "-1")
                smo_interface.SMOScriptExecute(db_name, "delete from site", Nothing, True, Nothing)
                smo_interface.closeConnection()
            End If
        End If

        ' The site list is rebuilt from the current tree and list just before being handed over.
        buildSyncSiteList()

        frm_data_sync_progress.baselineOnly = _useBaseline
        frm_data_sync_progress.baselineOnly = _useBaseline
        frm_data_sync_progress.assemblyLocation = assemblyLocation
        frm_data_sync_progress.setLicenseSerialNumber(_UI.Licensing.SerialNumber)
        frm_data_sync_progress.setNetworkPDORef(_networkPDO)
        frm_data_sync_progress.setLocalPDORef(_localPDO)

        frm_data_sync_progress.getTests = _downsyncTest
        frm_data_sync_progress.getTestEventRawData = _downsyncTestRawData
        ' Single-asset mode follows the check box, but a node is only sent when _allowSingleAsset
        ' confirmed a leaf selection.
        frm_data_sync_progress.syncSingleAssetMode = selectedAssetCB.Checked
        If _allowSingleAsset = True Then
            frm_data_sync_progress.selectedNode = visibleSyncTreeView.SelectedNode
        Else
            frm_data_sync_progress.selectedNode = Nothing
        End If

        If _useTestDates = True Then
            frm_data_sync_progress.beginTestDate = _beginGMTTestTime
            frm_data_sync_progress.endTestDate = _endGMTTestTime
        Else
            frm_data_sync_progress.beginTestDate = ""
            frm_data_sync_progress.endTestDate = ""
        End If

        frm_data_sync_progress.clearDeletedAssets = _clearDeleted
        frm_data_sync_progress.downSyncMessage = _downsyncMsg
        frm_data_sync_progress.syncMessageBlob = _syncMessageBlob
        frm_data_sync_progress.refreshLocalAssetOnDownsync = _refreshAssetOnDownsync
        frm_data_sync_progress.setAgentOrgSite = _UI.activeselection.agent.agent_org_site
        frm_data_sync_progress.setAgentID = _UI.activeselection.agent.agent_uuid

        If _useMessageDate = True Then
            frm_data_sync_progress.beginMsgDate = _beginGMTMsgTime
            frm_data_sync_progress.endMsgDate = _endGMTMsgTime
        Else
            frm_data_sync_progress.beginMsgDate = ""
            frm_data_sync_progress.endMsgDate = ""
        End If

        frm_data_sync_progress.downSyncSchedule = False

        ' The progress form receives the asset list and the site list built above.
        frm_data_sync_progress.dataSyncAssetList = _dataSyncAssetList
        frm_data_sync_progress.dataSyncSitesList = _downSyncSiteList

        frm_data_sync_progress.initialize()
        frm_data_sync_progress.Timer_DataSync.Enabled = True
        If frm_data_sync_progress.isHiddenSynch = False Then
            frm_data_sync_progress.ShowDialog()
            frm_data_sync_progress.Dispose()
        Else
            ' Hidden path: the timer drives the progress form without a modal loop, DoEvents lets
            ' it start, and the method exits before the cleanup below.
            frm_data_sync_progress.Timer_DataSync.Start()
            Application.DoEvents()
            Exit Sub
        End If

        '****added remove asset step here****
        Try
            'remove flagged deletePending nodes from list and db
            For i As Integer = _dataSyncAssetList.Count - 1 To 0 Step -1
                ' Walks backwards so RemoveAt does not skip the entry after a removed one. An
                ' entry leaves the list only when it is flagged deletePending, is not an error
                ' asset and the local removal succeeded; otherwise it stays, still flagged.
                If _dataSyncAssetList(i).deletePending And _dataSyncAssetList(i).errorAsset = False Then
                    If _localPDO.removeAsset(_dataSyncAssetList(i).siteCode, _dataSyncAssetList(i).Id) Then
                        _dataSyncAssetList.RemoveAt(i)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        '******
        _localAssetListDS = _localPDO.getSiteAssetAndSegment
        ' The local table is reloaded before redrawing because copynode uses it to choose check or
        ' error icons.
        drawVisibleTree_NoWL()
        selectedAssetCB.Checked = False
        _allowSingleAsset = False

        ' The dialog path has already disposed the form, so this check avoids a second Dispose.
        If Not frm_data_sync_progress.IsDisposed Then
            frm_data_sync_progress.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Shows the last download, upload and clear times from the history file. A dash leaves its
    ''' label unchanged; any other value is parsed with CDate under the current culture and
    ''' converted to the display time zone, so a string that does not parse throws to the caller.
    ''' </summary>
    Private Sub displayLastSyncInformation()
        Dim last_down_time As String = Nothing
        Dim last_up_time As String = Nothing
        Dim last_cleared_time As String = Nothing
        synchHistory.getSyncHistory(_syncHistoryFileXMLLocation, last_up_time, last_down_time, last_cleared_time)

        If last_down_time <> "-" Then
            lastDownSyncTimeLabel.Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(last_down_time))
        End If
        If last_up_time <> "-" Then
            lastUpSyncTimeLabel.Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(last_up_time))
        End If
        If last_cleared_time <> "-" Then
            lastClearedTimeLabel.Text = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(last_cleared_time))
        End If

        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Asks the main window for its AssetManager component and, when the active selection has both
    ''' an asset id and a segment site, tells it to reload the folder and show that asset with
    ''' selections updated. Preferences are reloaded in every case, even when no AssetManager
    ''' exists.
    ''' </summary>
    Private Sub refreshUI()
        'refresh the asset tree view
        'If the user is looking at the current asset then refresh
        Dim asset_manager As Object = _UI.getComponentRef("AssetManager")
        If asset_manager Is Nothing = False Then
            Dim sai As New Global.belmemex.util.methodInterfaceObjects.SegmentAndAssetInfo
            sai.AssetOrgSite = _UI.activeselection.asset.asset_org_site
            sai.AssetUUID = _UI.activeselection.asset.asset_UUID
            sai.SegmentSite = _UI.activeselection.segment.Segment_site
            sai.SegmentUUID = _UI.activeselection.segment.Segment_UUID
            sai.updateSelections = True
            If _UI.activeselection.asset.asset_UUID Is Nothing = False And _UI.activeselection.segment.Segment_site Is Nothing = False Then
                asset_manager.methodInterface("ReloadFolderAndDisplayAsset", sai)
            End If
        End If
        _UI.ReloadPreferences()

    End Sub
End Class
End Namespace
