' Pulls data from the network database into the local one for a sync, and keeps an XML error log
' of assets that failed a previous sync. downSync is the main entry point: it first repairs assets
' logged by an earlier down sync, then copies db info, site, reference, user and asset data in a
' fixed order, checking for cancellation between steps. Site helpers build quoted SQL IN lists and
' segment filters, then hand them to downSyncSiteDataTables or transferTableDataWithFilter. The
' error-log helpers share the _xmlErrorFile path and read, filter and rewrite it as a DataSet.
Imports Util
Imports belmemex.Interfaces
Imports System.Security.Cryptography
Imports System.Xml
Imports belmemex.util
Imports System.Runtime.InteropServices
Imports System.IO

Namespace belmemex.datasync

Partial Public Class NewSync

    ''' <summary>
    ''' Adds sites from a column of the first table that the shared _downSyncSiteList has not seen
    ''' yet, then syncs only those new sites. Sites seen in earlier calls are skipped, so a repeat
    ''' call with the same sites syncs nothing. Returns False only when an exception is caught; an
    ''' empty dataset or no new sites still returns True.
    ''' </summary>
    Protected Function downSyncMissingSitesFromTable(incoming_dataset As DataSet,
                                                 column_name As String, Optional ByRef form_dataSync_progress As FormDataSyncProgress = Nothing) As Boolean
        Dim rv As Boolean = True
        Dim site_str As String = ""
        Dim site_seg_filter As String = ""
        Try
            If incoming_dataset.Tables.Count > 0 Then
                For Each r As DataRow In incoming_dataset.Tables(0).Rows
                    Dim cur_site As String = r(column_name).ToString.Trim
                    ' Recording the site before the sync call means a later call, or a later row
                    ' in this loop, never queues the same site twice.
                    If Not _downSyncSiteList.Contains(cur_site) Then
                        _downSyncSiteList.Add(cur_site)
                        ' Embedded quotes are doubled for SQL, so sites A and O'B build
                        ' 'A','O''B', with a trailing comma.
                        site_str = site_str & "'" & cur_site.Replace("'", "''") & "',"
                        ' For the same sites this builds " (segment_site='A' and segment_id='0')
                        ' or (segment_site='O''B' and segment_id='0') or", and the trailing "or"
                        ' is removed below.
                        site_seg_filter = site_seg_filter & " (segment_site='" & cur_site.Replace("'", "''") & "' and segment_id='0') or"
                    End If
                Next
                ' An empty list means every site in the table was already known, so no sync call
                ' is made.
                If site_str <> "" Then
                    If site_str.Trim.EndsWith(",") Then
                        site_str = Left(site_str, Len(site_str) - 1)
                    End If
                    ' Cutting two characters removes the final "or" and leaves a trailing space,
                    ' which is harmless in the filter.
                    If site_seg_filter.Trim.EndsWith("or") Then
                        site_seg_filter = Left(site_seg_filter, Len(site_seg_filter) - 2)
                    End If
                    downSyncSiteDataTables(site_str, site_seg_filter, form_dataSync_progress)
                End If
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "downSyncSpaAlarmMissingSites error")
            rv = False
        Finally
        End Try

        Return rv
    End Function

    ''' <summary>
    ''' Updates the progress label to "Synchronizing {table} Data... {value} of {max}" and, unless
    ''' told not to, moves the bar one step. Repeated DoEvents keep the form responsive during long
    ''' syncs. Does nothing without a form, and swallows any UI error so progress reporting cannot
    ''' stop a sync.
    ''' </summary>
    Private Sub increaseProgressbarAndCorrespondingText(table_name As String, progress_bar_value As Integer,
                                                progress_bar_max_value As Integer, Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing, Optional increase_progress_bar As Boolean = True)
        Try
            If Not form_datasync_progress Is Nothing Then
                form_datasync_progress.LabelTask.Text = MultiLang.TranslateFormat("Synchronizing {0} Data... {1} of {2}", table_name, progress_bar_value, progress_bar_max_value)
                Application.DoEvents()
                If increase_progress_bar = True Then
                    ' The bar stops at its Maximum instead of raising an out-of-range error when
                    ' more steps are reported than planned.
                    If form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then form_datasync_progress.TaskProgressBar.Value += 1
                End If
                Application.DoEvents()
            End If
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the rows of one table that match where_filter from the source data object to the
    ''' destination, and logs the source row count and the insert result. Both objects are late
    ''' bound, so the methods are resolved at run time. An empty filter copies the whole table.
    ''' Errors are logged and then rethrown, so callers such as downSync stop.
    ''' </summary>
    Public Sub transferTableDataWithFilter(ByRef src_pdo As Object, ByRef dest_pdo As Object, table_name As String, where_filter As String)
        Dim ds As DataSet
        Dim rv As Boolean
        Dim s As String = ""
        Try
            s = s & "sync table = " & table_name
            ' The empty second argument leaves that parameter at its default, and the filter goes
            ' in third place.
            ds = src_pdo.getTableDataList(table_name,, where_filter)
            s = s & "; src count = " & ds.Tables(0).Rows.Count
            If ds.Tables(0).Rows.Count > 0 Then
                ' The insert is skipped when the source has no rows, so nothing changes at the
                ' destination for an empty match.
                rv = dest_pdo.insertDataSyncRefTable(ds, where_filter)
                s = s & "; after insert rv=" & rv
            End If
            Debug.Info(s)
        Catch ex As SqlClient.SqlException
            Debug.DisplayError(ex, "SQLEXCEPTION")
            Throw ex
        Catch ex As Exception
            Debug.DisplayError(ex, "EXCEPTION")
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Removes one asset's entry from the XML error log and rewrites the file. It relies on
    ''' _xmlErrorFile having been set by errorCheckLastSync or writeAssetToLog. A missing file, an
    ''' empty log or no match leaves the file untouched.
    ''' </summary>
    Private Sub removeErrorFromLog(ByRef asset_uuid As String)
        Dim errorDS As New DataSet
        Dim foundRows() As DataRow
        Try
            If File.Exists(_xmlErrorFile) Then
                errorDS.ReadXml(_xmlErrorFile)
                If errorDS.Tables.Count = 0 Then Exit Sub
                ' Only the first matching row is removed; writeAssetToLog keeps one row per asset
                ' UUID.
                foundRows = errorDS.Tables(0).Select("assetUUID='" & asset_uuid & "'")
                If foundRows.Length > 0 Then
                    ' Changes are accepted before WriteXml so the file holds the plain current
                    ' rows.
                    errorDS.Tables(0).Rows.Remove(foundRows(0))
                    errorDS.AcceptChanges()
                    errorDS.WriteXml(_xmlErrorFile)
                End If
            End If
        Catch ex As Exception
            'we can't locate the errolog, just skip it
        End Try
    End Sub

    ''' <summary>
    ''' Replays the error log before a sync of the given type. Each logged asset, test or message
    ''' whose sync type matches is passed to fixAssetError. Rows of another sync type, or with other
    ''' actions, are left alone. It also fixes the error-log path that the other log helpers use.
    ''' </summary>
    Private Sub errorCheckLastSync(current_sync_action As String)
        Dim errorDS As New DataSet
        Try
            ' The log sits beside the assembly, so every helper reading or writing it must use
            ' this same path.
            _xmlErrorFile = Path.Combine(_assemblylocation, "sync_error_log.xml")
            If File.Exists(_xmlErrorFile) Then
                errorDS.ReadXml(_xmlErrorFile)
                If errorDS.Tables.Count = 0 Then Exit Sub
                For Each r As DataRow In errorDS.Tables(0).Rows
                    ' The stored type is lowercased but current_sync_action is not, so callers
                    ' must pass lowercase text such as "down".
                    Dim sync_type_to_check As String = r("synctype").ToLower
                    If current_sync_action = sync_type_to_check Then
                        Dim asset_type_tocheck As String = r("action").ToLower.ToString
                        ' Only these three actions are repaired; any other logged action is
                        ' ignored.
                        Select Case asset_type_tocheck
                            Case Is = "asset", "test", "message"
                                fixAssetError(current_sync_action, r("assetorgsite"), r("assetUUID").ToString, sync_type_to_check)
                            Case Else
                                'we only handle asset,test,message for now
                        End Select
                    Else
                        'we're not going to fix what's already been done
                    End If
                Next
            End If
        Catch ex As Exception
            'we can't locate the error log, just skip it
        End Try
    End Sub

    ''' <summary>
    ''' Repairs one asset from the error log. It makes sure the network copy is in the shared
    ''' _dataSyncAssetList, then clears whichever side was left incomplete. A failed down sync
    ''' clears the local copy. Any other sync type clears the network copy, but only while the local
    ''' row is still marked pending.
    ''' </summary>
    Private Sub fixAssetError(current_sync_action As String, asset_org_site As String, asset_uuid As String, error_sync_type As String)
        Dim local_ds As DataSet = _localPDO.getAssetsList("", asset_uuid)
        Dim network_ds As DataSet = _networkPDO.getAssetsList("", asset_uuid)
        ' The network row is turned into a NodeTagData, with errorAsset False and no current site,
        ' so the asset is listed once even when several log rows name it.
        If Not doesArrayListContainAsset(_dataSyncAssetList, asset_uuid) Then
            If network_ds.Tables("asset").Rows.Count > 0 Then
                Dim localNodeTagData As New NodeTagData
                With network_ds.Tables("asset").Rows(0)
                    localNodeTagData.nodeType = "asset"
                    localNodeTagData.Placeholder = False
                    localNodeTagData.name = .Item("user_tag_ident")
                    localNodeTagData.siteCode = .Item("asset_org_site")
                    localNodeTagData.Id = .Item("asset_UUID").ToString
                    localNodeTagData.as_db_site = .Item("as_db_site")
                    localNodeTagData.as_db_id = .Item("as_db_id")
                    localNodeTagData.as_type_code = .Item("as_type_code")
                    localNodeTagData.errorAsset = False
                End With
                localNodeTagData.currentSite = ""
                _dataSyncAssetList.Add(localNodeTagData)
            End If
        End If
        ' For a down error the partial local copy is cleared; the later sync then takes it fresh
        ' from the network.
        If error_sync_type = "down" Then
            If local_ds.Tables.Count > 0 Then
                clearAsset(_localPDO, asset_org_site, asset_uuid)
            End If
        Else
            ' An lc_isPending value of 1 means the local asset has not been confirmed upstream, so
            ' the network copy is treated as incomplete and cleared.
            If local_ds.Tables("asset").Rows.Count > 0 Then
                If (network_ds.Tables.Count > 0 And local_ds.Tables("asset").Rows(0)("lc_isPending") = 1) Then
                    'we want to check if the asset is still pending, if it's not pending then that means that we've disabled the middle tier machine
                    clearAsset(_networkPDO, asset_org_site, asset_uuid)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks whether any entry's asset_id matches the UUID, ignoring case, and stops at the first
    ''' match. If an entry throws, for example on a null asset_id, the loop stops and False is
    ''' returned unless a match was already found.
    ''' </summary>
    Public Function doesArrayListContainAsset(array_list_to_check As List(Of NodeTagData), asset_uuid As String) As Boolean
        Dim rv As Boolean = False
        Try
            For Each r As NodeTagData In array_list_to_check
                If r.asset_id.ToLower = asset_uuid.ToLower Then
                    rv = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
        Return rv
    End Function

    ''' <summary>
    ''' Adds an asset to the XML error log unless its UUID is already logged, creating a new log
    ''' with the assetError table when the file is missing or holds no tables. Write failures are
    ''' ignored so logging never interrupts the sync. The row's syncType and action are what
    ''' errorCheckLastSync later matches on.
    ''' </summary>
    Private Sub writeAssetToLog(Optional asset_uuid As String = "", Optional asset_org_site As String = "", Optional sync_type As String = "",
                                Optional sync_error As Boolean = False, Optional log_action As String = "", Optional action_details As String = "")
        Dim errorDS As New DataSet
        Dim errorAssetRows() As DataRow
        Dim blnNeedToCreateTable As Boolean = False
        Try
            _xmlErrorFile = Path.Combine(_assemblylocation, "sync_error_log.xml")
            'check to see if where the error file is supposed to be... if not then we need to create the xml
            If Not File.Exists(_xmlErrorFile) Then
                blnNeedToCreateTable = True
            Else
                errorDS.ReadXml(_xmlErrorFile)
            End If
            ' A file that exists but reads as empty is rebuilt with the same schema as a missing
            ' one.
            If errorDS.Tables.Count = 0 Then blnNeedToCreateTable = True
            If blnNeedToCreateTable Then
                Dim errorAssetDT As New DataTable("assetError")
                errorDS = New DataSet("datasyncError")
                With errorAssetDT
                    .Columns.Add("assetUUID", GetType(String))
                    .Columns.Add("assetOrgSite", GetType(String))
                    .Columns.Add("syncType", GetType(String))
                    .Columns.Add("action", GetType(String))
                    .Columns.Add("actionDetails", GetType(String))
                End With
                errorDS.Tables.Add(errorAssetDT)
                errorDS.AcceptChanges()
            End If
            ' The check is by UUID only, so a second error for a logged asset keeps the first
            ' row's sync type and action.
            errorAssetRows = errorDS.Tables(0).Select("assetUUID='" & asset_uuid & "'")
            'we already have this asset in the error log, no need to add it to the log anymore
            If errorAssetRows.Length = 0 Then
                Dim nr As DataRow
                nr = errorDS.Tables(0).NewRow
                nr("assetUUID") = asset_uuid
                nr("assetOrgSite") = asset_org_site
                nr("syncType") = sync_type
                nr("action") = log_action
                nr("actionDetails") = action_details
                errorDS.Tables(0).Rows.Add(nr)
                errorDS.AcceptChanges()
                errorDS.WriteXml(_xmlErrorFile)
            End If
        Catch ex As Exception
            'we cant write the errors to our error log, let's just proceed
        End Try

    End Sub

    ''' <summary>
    ''' Runs a full download from network to local: it repairs logged down errors, then copies db
    ''' info, site-filtered enterprise data, reference data, user data and finally assets. Each step
    ''' runs only if the one before it was not cancelled. Sync history is recorded only when no
    ''' asset fails. A failed user sync skips the asset step and shows a message.
    ''' </summary>
    Public Sub downSync(Optional begin_test_gmt As String = "",
                                Optional end_test_gmt As String = "",
                                Optional baseline_only As Boolean = False,
                                Optional ByRef form_dataSync_progress As FormDataSyncProgress = Nothing,
                                Optional get_tests As Boolean = False,
                                Optional is_single_asset As Boolean = False,
                                Optional selected_node As TreeNode = Nothing,
                                Optional get_test_event_raw_data As Boolean = True)
        Dim errorAssets As New List(Of String)
        Dim blnSuccess As Boolean = True
        Dim msg_success As String = MultiLang.Translate("User cancelled Synch prior to asset transfer")
        Dim msgSyncError As String
        ' This must run before any transfer so that partially downloaded assets are cleared and
        ' queued again in this pass.
        errorCheckLastSync("down")
        If Not form_dataSync_progress Is Nothing Then
            _getTests = form_dataSync_progress.getTests
        Else
            _getTests = get_tests
        End If
        _getTestEventRawData = get_test_event_raw_data
        ' The network site list is loaded here, before the filter steps below, so it is available
        ' to them.
        _sitesDS = _networkPDO.getSitesList

        Try
            If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("Gathering DB Info ...")
            Application.DoEvents()
            transferTableDataWithFilter(_networkPDO, _localPDO, "db_info", "")
            If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("Gathering Site Data...")
            Application.DoEvents()
            appendSiteFilterViaTests(begin_test_gmt, end_test_gmt, baseline_only)
            createDownSyncFilters(form_dataSync_progress)
            ' Exit Try jumps past the remaining steps to the check after the block, which shows
            ' the cancellation message.
            If _formSyncprogress.isCancelled Then
                Exit Try
            End If
            clearWatchLists()
            If _formSyncprogress.isCancelled Then
                Exit Try
            End If
            If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("Synchronizing Enterprise Data...")
            Application.DoEvents()
            downSyncSiteDataTables(_siteFilterStr, _segmentFilter, form_dataSync_progress) 'get site data for only the sites we're interested in.
            If _formSyncprogress.isCancelled Then
                Exit Try
            End If
            If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("Synchronizing Reference Data...")
            Application.DoEvents()
            downySyncDataTablesViaXML(_referenceDefXMLLocation, MultiLang.Translate("Reference"), form_dataSync_progress)
            If _formSyncprogress.isCancelled Then
                Exit Try
            End If
            If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("Clearing User Data...")
            Application.DoEvents()
            clearLocalAgentAssignment()
            If _formSyncprogress.isCancelled Then
                Exit Try
            End If
            If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("Synchronizing User Data...")
            Application.DoEvents()
            appendTestEventMissingUsers(form_dataSync_progress)
            If _formSyncprogress.isCancelled Then
                Exit Try
            End If
            ' Assets are only downloaded after user data succeeds, because the order here keeps
            ' user rows ahead of asset data.
            If downSyncUserDataTables(form_dataSync_progress) Then
                If _formSyncprogress.isCancelled Then
                    Exit Try
                End If
                If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("Synchronizing Asset Data...")
                Application.DoEvents()
                downSyncAssets(errorAssets, True, begin_test_gmt, end_test_gmt, baseline_only, form_dataSync_progress, is_single_asset, selected_node, get_test_event_raw_data)
                ' Any failed or cancelled asset is listed to the user and the sync history stays
                ' unchanged, so the next run is not recorded as complete.
                If errorAssets.Count > 0 Then
                    If _formSyncprogress.isCancelled Then
                        msgSyncError = MultiLang.Translate("User cancelled Synch. The following assets were not synched properly: ") & System.Environment.NewLine
                    Else
                        msgSyncError = MultiLang.Translate("Error synchronizing the following assets: ") & System.Environment.NewLine
                    End If
                    For Each a As String In errorAssets
                        msgSyncError = msgSyncError & a & System.Environment.NewLine
                    Next
                    MessageBox.Show(msgSyncError, MultiLang.Translate("Datasync"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    ' A successful run stores the current GMT time with placeholder "-" values for
                    ' the other history fields.
                    Dim local_sync_file As String = Path.Combine(_assemblylocation, "Req", "sync_record.xml")
                    Dim sync_active_id As String = "-"
                    Dim last_date_sync As String = General.getCurrentGMTFormat
                    Dim last_udf_version As String = "-"
                    synchHistory.setSyncHistory(local_sync_file, sync_active_id, last_date_sync, last_udf_version)
                End If
            Else
                If form_dataSync_progress IsNot Nothing Then form_dataSync_progress.LabelTask.Text = MultiLang.Translate("An error occurred while Synchronizing User Data...")
                Application.DoEvents()
                MessageBox.Show(MultiLang.Translate("An error occurred while Synchronizing User Data."), MultiLang.Translate("Datasync"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception

            Throw ex
        Finally
        End Try


        ' This runs both after a normal finish and after any Exit Try, so a cancellation at any
        ' step gets the same message.
        If blnSuccess Then
            If _formSyncprogress.isCancelled Then
                MessageBox.Show(msg_success, MultiLang.Translate("Datasync"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Finds the sites named in last_upd_db_site across every table of a raw asset dataset that has
    ''' that column. It downloads the site_database and site rows for those missing locally. Sites
    ''' already in the local site table are not fetched again. Exceptions are swallowed, so a
    ''' failure leaves the local site tables as they were.
    ''' </summary>
    Public Sub downSyncMissingSitesFromRawAsset(raw_asset_dataset As DataSet)
        Dim downSyncSiteList As New List(Of String)
        Dim downSyncSiteStr As String = ""
        Try
            For Each dt As DataTable In raw_asset_dataset.Tables
                Application.DoEvents()
                ' Tables without the column are skipped, so only update-site references decide
                ' which sites are needed.
                If dt.Columns.Contains("last_upd_db_site") Then
                    For Each dr As DataRow In dt.Rows
                        Application.DoEvents()
                        Dim cur_site As String = dr("last_upd_db_site").ToString.Trim
                        If Not downSyncSiteList.Contains(cur_site) Then
                            downSyncSiteList.Add(cur_site)
                            appendToStringWithComma(downSyncSiteStr, "'" & cur_site & "'")
                        End If
                        Application.DoEvents()
                    Next
                End If
                Application.DoEvents()
            Next
            If downSyncSiteStr.Trim <> "" Then
                downSyncSiteStr = removeLastComma(downSyncSiteStr)
                Dim local_site_ds As New DataSet
                ' One query returns the local matches for all collected sites; each site is then
                ' looked up in memory instead of one query per site.
                local_site_ds = _localPDO.getTableDataList("site", , "where site_code in (" & downSyncSiteStr & ")")
                downSyncSiteStr = ""
                For cnt As Integer = 0 To downSyncSiteList.Count - 1
                    Application.DoEvents()
                    Dim foundRows() As DataRow
                    foundRows = local_site_ds.Tables(0).Select("site_code='" & downSyncSiteList(cnt).Replace("'", "''") & "'")
                    ' For example, if B and C are collected and only B exists locally, only C is
                    ' put into the list for the network copy.
                    If foundRows.Length = 0 Then 'didn't find the site
                        appendToStringWithComma(downSyncSiteStr, "'" & downSyncSiteList(cnt) & "'")
                    End If
                    Application.DoEvents()
                Next
                If downSyncSiteStr <> "" Then
                    downSyncSiteStr = removeLastComma(downSyncSiteStr)
                    ' site_database rows are copied before site rows, using the same list of
                    ' missing sites.
                    transferTableDataWithFilter(_networkPDO, _localPDO, "site_database", "where db_site in (" & downSyncSiteStr & ")")
                    transferTableDataWithFilter(_networkPDO, _localPDO, "site", "where site_code in (" & downSyncSiteStr & ")")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns the trimmed string without its final comma, so "'A','B', " becomes "'A','B'". A
    ''' string with no trailing comma is returned as it came, untrimmed.
    ''' </summary>
    Private Function removeLastComma(incoming_string As String) As String
        Dim rv As String = incoming_string
        Try
            If incoming_string.Trim.EndsWith(",") Then
                rv = incoming_string.Trim.Substring(0, incoming_string.Trim.Length - 1)
            End If
        Catch ex As Exception
            rv = incoming_string
        End Try
        Return rv
    End Function

    ''' <summary>
    ''' Appends a value to a comma-separated list, adding a separator only when the list is
    ''' non-empty and does not already end with a comma. On an error the list is restored to what it
    ''' was before the call.
    ''' </summary>
    Private Sub appendToStringWithComma(ByRef incoming_string As String, string_to_append As String)
        Dim original_string As String = incoming_string
        Try
            If incoming_string.Trim <> "" And Not incoming_string.Trim.EndsWith(",") Then
                incoming_string &= ","
            End If
            ' Any apostrophes are removed from the appended value and the result is wrapped in
            ' single quotes.
            incoming_string &= "'" & string_to_append.Replace("'", "") & "'"
        Catch ex As Exception
            incoming_string = original_string
        End Try
    End Sub

End Class

End Namespace
