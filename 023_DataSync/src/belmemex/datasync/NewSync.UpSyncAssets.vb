Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports DataSync.belmemex.datasync
Imports belmemex.util
Imports belmemex.util.excel.xportpdo
Imports System.Xml

Namespace belmemex.datasync
Partial Public Class NewSync


    ''' <summary>
    ''' Uploads each asset in _dataSyncAssetList with its messages, and its schedule messages when
    ''' schedule down sync is on. Cancellation is always read from _formSyncprogress, not from the
    ''' parameter. Missing sites are reported once at the end, and failed assets in the Finally
    ''' block.
    ''' </summary>
    Public Sub upSyncAssets(Optional ByVal begin_test_gmt As String = "", Optional ByVal end_test_gmt As String = "", Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing, Optional ByVal is_single_asset As Boolean = False, Optional selected_node As TreeNode = Nothing)


        ' is_single_asset = true when called from upsync asset context menu option

        ' upsync assets from local db to a network server

        ' get a list of assets that have been designated for data sync and sync them
        ' get the up sync data from the local db.

        Dim err_list As New ArrayList
        Dim err_site_list As New ArrayList

        Dim repeat_loop As Boolean = False

        Dim node_skip_increment As Boolean = False
        Dim retry_same_index As Boolean = False
        Dim site_code As String = ""
        Dim asset_uuid As String = ""
        Dim asset_name As String = ""
        Dim as_db_site = ""
        Dim as_db_id = ""
        Dim as_type_code = ""
        Dim segment_list As String = ""
        Dim asset_list As String = ""
        Dim sync_asset_is_deleted As Boolean = False
        Dim asset_error As Boolean = False
        Try

            _currentSyncMode = syncMode.upsync
            If form_datasync_progress IsNot Nothing Then
                If is_single_asset = True Then
                    ' In single asset mode only one asset is counted, though the loop still walks
                    ' the full list to find it.
                    form_datasync_progress.AssetProgressBar.Maximum = 1
                Else
                    form_datasync_progress.AssetProgressBar.Maximum = _dataSyncAssetList.Count
                End If

                form_datasync_progress.AssetProgressBar.Value = 0

                Application.DoEvents()
            End If

            ' get a list of sites on the network
            ' the network pdo will have all sites even the phantom sites
            Dim nw_site_ds As DataSet = _networkPDO.getsiteslist()


            ' we need to get a recordset of all of the possible parents
            ' of the assets that will be sunk so that the parents are always sunk before the children
            getSegmentAndAssetListsFromTreeView(segment_list, asset_list)

            ' Assets with no segment row in this set are skipped without being flagged as errors.
            _localAssetAndSegmentListDS = _localPDO.getBelmeMexAssetParentsByAssetList(segment_list, asset_list)


            For h = 0 To _dataSyncAssetList.Count - 1

                ' Setting h back by one cancels the For's own increment, so the same index runs
                ' again with the node tag data the repair just rewrote. Changing h inside the loop
                ' is honoured by Visual Basic, while the loop limit is read only once.
                If repeat_loop Then
                    If h - 1 < 0 Then
                        h = 0
                    Else
                        h = h - 1
                    End If
                    repeat_loop = False
                End If

                If is_single_asset Then

                    ' if we are synching from the datasync context of a node in the datasync form treeview
                    ' the _dataSyncAssetList will contain all nodes from the treeview, not just the selected node.
                    ' Therefore we need to find the nodetagdata record that corresponds to the selected node in the treeview.

                    While Not retry_same_index AndAlso _dataSyncAssetList.Item(h).name <> selected_node.Text
                        h = h + 1
                    End While
                    retry_same_index = False

                End If


                Dim node_tag_data As NodeTagData = _dataSyncAssetList.Item(h)

                sync_asset_is_deleted = False


                If form_datasync_progress IsNot Nothing Then
                    If is_single_asset Then
                        form_datasync_progress.statusLabel.Text = MultiLang.Translate("Up syncing asset 1 of 1")
                    Else
                        If h + 1 <= _dataSyncAssetList.Count Then
                            form_datasync_progress.statusLabel.Text = MultiLang.TranslateFormat("Up syncing asset {0} of {1}", h + 1, _dataSyncAssetList.Count)
                        End If
                    End If

                End If
                If _formSyncprogress.isCancelled = True Then
                    Exit For
                End If

                site_code = node_tag_data.siteCode
                asset_uuid = node_tag_data.Id
                asset_name = node_tag_data.name
                as_db_site = node_tag_data.as_db_site
                as_db_id = node_tag_data.as_db_id
                as_type_code = node_tag_data.as_type_code

                ' see if the network site exists
                ' may happen if a site is being deleted and the asset is outside the transfer date range
                If nw_site_ds.Tables("site").Select("site_code='" + node_tag_data.currentSite + "' AND rstat_type_code='1'").Length = 0 Then
                    asset_error = True
                    node_tag_data.errorAsset = True
                    If err_site_list.Contains(node_tag_data.currentSite) = False Then err_site_list.Add(node_tag_data.currentSite)
                    If form_datasync_progress IsNot Nothing Then
                        form_datasync_progress.AssetProgressBar.Value += 1
                        form_datasync_progress.TaskProgressBar.Value = 0
                        form_datasync_progress.LabelTask.Text = ""
                    End If
                    Application.DoEvents()

                    ' the asset may not have any data so only
                    ' sync if there is asset data in the local db

                ElseIf _localAssetAndSegmentListDS.Tables("segment").Select("asset_uuid='" + asset_uuid + "'").Length > 0 Then


                    ' Its value after upSyncAssetData decides, in the catch below, whether the
                    ' network copy of a failed asset is cleared.
                    Dim delete_local_asset_if_network_clear As Boolean = True

                    Try

                        ' Deletion on the network is checked before the upload, so the local clear
                        ' below uses the state from before this sync.
                        sync_asset_is_deleted = isDeletedAsset(_networkPDO, site_code, asset_uuid)

                        form_datasync_progress.LabelAsset.Text = MultiLang.TranslateFormat("Up Sync Data: Asset - {0}...", asset_name)
                        form_datasync_progress.LabelTask.Text = ""
                        Application.DoEvents()

                        ' the true in this call is upsync_assets which tell the
                        ' proc to sync asset data and asset messages
                        upSyncAssetData(_localPDO, _networkPDO, site_code, asset_uuid, as_db_site, as_db_id, as_type_code, begin_test_gmt, end_test_gmt, True, False, form_datasync_progress, delete_local_asset_if_network_clear)
                        If _formSyncprogress.isCancelled = True Then
                            Exit For
                        End If

                        upSyncAssetMessages(_localPDO, _networkPDO, site_code, asset_uuid, form_datasync_progress)
                        If _formSyncprogress.isCancelled = True Then
                            Exit For
                        End If
                        ' if downloading schedule messages on downsync then also upload them during upsync
                        ' (data sync is a symmetrical operation, i.e. downsync schedule = upsync schedule)
                        If _downSyncSchedule = True Then
                            syncScheduleMessageData(_localPDO, _networkPDO, site_code, asset_uuid, form_datasync_progress)
                            syncScheduleAndAuditMessagesTables(_localPDO, _networkPDO, site_code, asset_uuid, form_datasync_progress, True)
                        End If
                        If _formSyncprogress.isCancelled = True Then
                            Exit For
                        End If

                        ' Note: asset files are upsync't in upsyncAssetData call
                        If form_datasync_progress.AssetProgressBar.Value < form_datasync_progress.AssetProgressBar.Maximum Then
                            form_datasync_progress.AssetProgressBar.Value += 1
                        End If

                        Application.DoEvents()

                        ' The error log entry is only removed once data, messages and schedules
                        ' all went up without an exception.
                        removeErrorFromLog(asset_uuid)

                        ' clear the asset locally if option specified on if deleted in the datasync option form
                        If sync_asset_is_deleted = True And _clearDeletedAssets = True Then
                            ' The local asset is cleared only when the network marks it deleted
                            ' and the clear option is set.
                            clearAsset(_localPDO, site_code, asset_uuid)
                            node_tag_data.isDeleted = True
                        End If


                    Catch ex As Exception
                        ' transfer asset files has an error
                        ' make sure not a prime key violation due to asset uuid change on network
                        ' If an asset on the local is completely different from that on the network
                        ' but the description and/or the serial # is the same i.e. the tag id is the same
                        ' then a new uuid is generated for the network asset in order to be unique
                        ' The fix is to compare the local asset copying the asset record to network one at a time
                        ' changing the uuid as needed.

                        Dim primary_key_error As Boolean = True

                        ' Only a primary key violation, matched by message text, gets the repair.
                        ' Any other failure goes to the error path below.
                        If ex.Message.ToLower.Contains("violation of primary key constraint") Then

                            ' we know the asset does not exist on the network because it is a primary key violation
                            '  the asset may not exist on network if primary key violation because asset uuid's was changed during sync
                            '  and the asset had batches, tests and results on the local. 
                            '   This causes the current asset uuid to match the old network asset and get a primary key violation.
                            '   In this case, the asset on the local is formally synced up to new name incrementally, otherwise
                            '   we end up treating the old as a new asset and can never match it on a subsequent sync and propagate the new name.
                            Dim rows() As DataRow = _localAssetAndSegmentListDS.Tables("segment").Select("asset_uuid='" + asset_uuid + "'")
                            If rows.Length > 0 Then

                                '  ======================  repair code

                                Try

                                    ' clear existing local asset data before doing local local asset data copy
                                    Dim account_holder As Object = DataSyncInterface.GetInstance()
                                    Dim cUtil As New clsUtil
                                    Dim copy_local_ds As New DataSet
                                    cUtil.setpdoRef(_localPDO)
                                    cUtil.setUI(account_holder.getUIRef())


                                    ' copy local car which does not match network car into a separate data set

                                    Dim path_parts() As String = rows(0)("segment_uuid_path").ToString.Split("\"c)
                                    ' The last part of segment_uuid_path is passed as the segment,
                                    ' e.g. "a\b\c" gives "c". Only the first matching segment row
                                    ' is used.
                                    If cUtil.copyAndMerge(as_type_code, path_parts(path_parts.Length - 1), rows(0)("segment_site"), as_db_id, as_db_site, site_code, asset_uuid, copy_local_ds, "") Then
                                        Application.DoEvents()

                                        ' change the current node tag particulars (guid an id) to those of the new network asset
                                        node_tag_data = _dataSyncAssetList.Item(h)

                                        Dim new_asset_row As DataRow
                                        If copy_local_ds IsNot Nothing Then

                                            ' The first row of the copied asset table is taken as
                                            ' the network asset whose uuid, site and name now
                                            ' replace the node's own.
                                            new_asset_row = copy_local_ds.Tables("asset").Rows(0)
                                            ' to avoid a primary key constraint on site_code and asset_id we retain the original asset_id on the network server

                                            node_tag_data.siteCode = new_asset_row("asset_org_site")
                                            node_tag_data.Id = new_asset_row("asset_UUID").ToString
                                            node_tag_data.name = new_asset_row("user_tag_ident")

                                            ' the following is needed if a bench gets its asset name changed
                                            ' i.e. this is updated ever time we look at a bench if it has a tst_dev record on the network
                                            node_tag_data.as_db_site = new_asset_row("as_db_site")
                                            node_tag_data.as_db_id = new_asset_row("as_db_id")
                                            node_tag_data.as_type_code = new_asset_row("as_type_code")

                                            Application.DoEvents()

                                            ' These flags make the next pass retry this asset
                                            ' under its new uuid and site, and keep the error flag
                                            ' from being touched at the end of this pass.
                                            repeat_loop = True
                                            node_skip_increment = True


                                            ' 06052021-1 if the local asset uuid is different than that in the test_stand_dev record change it
                                            ' this variable asset_uuid is set to the local db asset_uuid
                                            ' this arises if the asset on the network is missing and
                                            ' the asset has different uuid locally and on the network for the same card
                                            ' and just replace the null with the network asset_uuid so the batch gets synced with the right asset
                                            rows(0)("asset_UUID") = new_asset_row("asset_UUID").ToString

                                            ' 060521-1 end fix

                                            new_asset_row = Nothing

                                        End If


                                        ' ==== repair code end

                                        Application.DoEvents()

                                        ' Getting here without an exception counts as repaired
                                        ' and nothing is reported.
                                        primary_key_error = False

                                    End If


                                Catch ex2 As Exception
                                    primary_key_error = True
                                End Try
                            End If
                        End If

                        If primary_key_error = True Then
                            ' some other reason for transfer failure
                            ' Should log the error
                            If _formSyncprogress.isCancelled = False Then
                                ' A failure that happens after a cancel is not added to the list,
                                ' but the asset is still flagged as an error.
                                err_list.Add(asset_name)
                            End If

                            node_tag_data.errorAsset = True

                            asset_error = True
                            ' delete the network asset be it bad or not we will recreate it via data sync soon
                            ' to avoid corruption problems (e.g. missing surrogate ids )
                            ' our concern with deletion at this point is that transfer files is already done and we asset row is an ZDEL or ZDUP
                            ' in which case the delete is permanent and we do not want to re-trigger the transfer files process on the asset
                            ' due to the zdup/zdel delete
                            ' We once ended up deleting the only copy of an asset and the only copy corrupt - zdup/zdel on the asset and segment
                            ' yet did not display during the next data sync.
                            Try

                                ' make sure the network connection is still available
                                Dim assetcount = _networkPDO.getAssetCount(site_code, asset_uuid)
                                ' A count of zero is read as a lost network connection, and the
                                ' whole sync is cancelled rather than clearing anything.
                                If assetcount = 0 Then
                                    ' pdo connection is down
                                    _formSyncprogress.isCancelled = True
                                Else
                                    ' pdo is active
                                    ' clear the asset if it was being downloaded
                                    ' and failed during down load
                                    ' ensures there are no data problems
                                    ' with only portions of the asset being copied over
                                    If delete_local_asset_if_network_clear = True Then
                                        ' The network copy is cleared so no half-copied asset
                                        ' stays behind; the next data sync recreates it.
                                        clearAsset(_networkPDO, site_code, asset_uuid)

                                    End If
                                End If


                            Catch e3 As Exception
                                ' the network connection is down
                                _formSyncprogress.isCancelled = True
                                MessageBox.Show(MultiLang.Translate("Network connection problem"))
                            End Try

                        End If


                    End Try

                End If

                ' Exit Sub skips the Missing Sites message, but the Finally block still lists
                ' failed assets.
                If _formSyncprogress.isCancelled = True Then

                    Exit Sub

                End If

                ' A single asset stops after one pass unless a repair asked for a retry of the
                ' same index.
                If is_single_asset = True And repeat_loop = False Then
                    Exit For
                End If

                ' After a repair the error flag is left as is, since the same asset is processed
                ' again.
                If node_skip_increment = True Then
                    node_skip_increment = False
                Else
                    ' set the error flag to on if there is an error with the asset
                    If asset_error = False Then
                        node_tag_data.errorAsset = False
                    End If
                    asset_error = False
                End If

                ' A retry asked for on this pass steps h back here, so Next lands on the
                ' same index even when it is the last one.
                If repeat_loop Then
                    h = h - 1
                    repeat_loop = False
                    retry_same_index = True
                End If

            Next

            If err_site_list.Count > 0 Then
                Dim m As String = ""

                For Each err_site As String In err_site_list
                    m = m + err_site + System.Environment.NewLine
                Next
                ' In both messages {0} is the newline-separated site list and {1} is a newline.
                If err_site_list.Count = 1 Then
                    m = MultiLang.TranslateFormat("The site {0} could not be found.{1}All assets on this site ignored for data sync", m, System.Environment.NewLine)

                Else
                    m = MultiLang.TranslateFormat("The following sites could not be found : {1}{0}{1}All assets on these sites ignored for data sync", m, System.Environment.NewLine)

                End If



                MessageBox.Show(m, MultiLang.Translate("Missing Sites"), MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As SqlException
            ' SQL errors are shown and end the upload. Any other exception is rethrown. The
            ' Finally block still reports failed assets either way.
            MessageBox.Show(MultiLang.Translate("Error uploading asset - aborting: ") + vbCrLf + ex.Message + vbCrLf + ex.StackTrace)
        Catch ex As Exception
            Throw ex
        Finally
            If err_list.Count > 0 Then
                Dim m = MultiLang.Translate("Error synchronizing the following assets: ") + System.Environment.NewLine
                If _formSyncprogress.isCancelled = True Then

                    m = MultiLang.Translate("User cancelled Synch. The following assets were not synched properly: ") + System.Environment.NewLine
                End If
                For Each failed_asset As String In err_list
                    m = m + failed_asset + vbLf + vbCr
                Next
                MessageBox.Show(m, MultiLang.Translate("DataSync"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Returns False if clearing any of the three assignment tables throws. Assignment is then
    ''' expected to come only from the server side data sync.
    ''' </summary>
    Protected Function clearLocalAgentAssignment() As Boolean

        ' clear all of the client side assignment data
        ' only want assignment to be done through the server side datasync

        Dim r As Boolean = True
        Try


            ' only want assignment to be done by the server side datasync

            _localPDO.clearAgentAssignmentTables("agent_on_site;agent_on_group;agent_group_on_site")


        Catch ex As Exception
            r = False
        Finally

        End Try
        Return r

    End Function

    ''' <summary>
    ''' Copies every table named by a source_table element, at any depth in the XML, from the
    ''' network to the local database. Returns False on the first failure, and tables already copied
    ''' stay copied. xml_section_name is only used in the progress label.
    ''' </summary>
    Protected Function downySyncDataTablesViaXML(xml_file_path As String, xml_section_name As String, Optional ByRef form_datasync_progress As FormDataSyncProgress = Nothing) As Boolean

        ' pass the xml text file

        Dim r As Boolean = True
        Dim doc As New XmlDocument
        Dim table_nodes As XmlNodeList
        Dim table_name As String
        ' n counts from 1 for the "n of total" label.
        Dim n As Integer = 1
        _currentSyncMode = syncMode.downsync

        Try

            doc.Load(xml_file_path)
            Debug.Info("XML file loc = " & xml_file_path)

            ' Get the table elements of the xml file
            table_nodes = doc.GetElementsByTagName("source_table")

            If form_datasync_progress IsNot Nothing Then
                form_datasync_progress.TaskProgressBar.Maximum = table_nodes.Count
                form_datasync_progress.TaskProgressBar.Value = 0
            End If

            For Each table_element As XmlElement In table_nodes

                If form_datasync_progress IsNot Nothing Then
                    form_datasync_progress.LabelTask.Text = MultiLang.TranslateFormat("Synchronizing {0} Data... {1} of {2}", xml_section_name, n, table_nodes.Count)
                End If
                Application.DoEvents()

                ' get the table name from the xml element
                table_name = table_element.Attributes("table_name").Value

                ' sync the table
                transferTableData(_networkPDO, _localPDO, table_name)

                ' increment task progress bar
                If form_datasync_progress IsNot Nothing Then
                    If form_datasync_progress.TaskProgressBar.Value < form_datasync_progress.TaskProgressBar.Maximum Then
                        form_datasync_progress.TaskProgressBar.Value += 1
                    End If
                    Application.DoEvents()
                End If

                n = n + 1

            Next

            If form_datasync_progress IsNot Nothing Then
                ' The bar is forced to full even if some increments were skipped.
                form_datasync_progress.TaskProgressBar.Value = form_datasync_progress.TaskProgressBar.Maximum
                Application.DoEvents()
            End If


        Catch ex As Exception
            Debug.DisplayError(ex, "Sync error")
            r = False

        Finally


        End Try


        Return r

    End Function
    ''' <summary>
    ''' Adds to _downSyncSiteList and _agentFilterList from the network test events of each asset in
    ''' the given date range. The lists are appended to and never cleared, and each value is added
    ''' only once.
    ''' </summary>
    Sub appendSiteFilterViaTests(Optional ByVal begin_test_gmt As String = "", Optional ByVal end_test_gmt As String = "", Optional ByVal baseline_only As Boolean = False)
        ' get the tests and from those test get the site list

        Dim site_code As String = ""
        Dim asset_uuid As String = ""
        Dim node_tag_Data As NodeTagData

        For n = 0 To _dataSyncAssetList.Count - 1

            If _formSyncprogress.isCancelled Then
                Exit Sub
            End If
            Application.DoEvents()

            node_tag_Data = _dataSyncAssetList(n)
            ' Assets pending deletion and assets without a uuid add nothing to the filters.
            If node_tag_Data.deletePending = False Then
                site_code = node_tag_Data.siteCode
                asset_uuid = node_tag_Data.Id

                If asset_uuid <> "" Then
                    Try

                        Dim all_test_ds As New DataSet

                        ' Web service connections use a different call, the only one that can
                        ' limit to baseline tests.
                        If _networkPDO.connectToken.IsWebServices Then
                            all_test_ds = _networkPDO.getTestEventsByAssetForWSDataSync(site_code, asset_uuid, begin_test_gmt, end_test_gmt, "", "", "", "", baseline_only)
                        Else

                            all_test_ds = _networkPDO.getTestEventsByAssetForDataSync(site_code, asset_uuid, begin_test_gmt, end_test_gmt)
                        End If

                        ' Only the first table of the result is read.
                        If all_test_ds.Tables(0).Rows.Count > 0 Then

                            Dim cur_site_code As String

                            For Each r As DataRow In all_test_ds.Tables(0).Rows

                                If _formSyncprogress.isCancelled Then
                                    Exit Sub
                                End If
                                Application.DoEvents()
                                ' Both the site the test's agent belongs to and the site that last
                                ' updated it are needed for down sync. A blank value, once
                                ' trimmed, is still added as an empty code.
                                cur_site_code = r("org_agent_site").ToString.Trim
                                If _downSyncSiteList.Contains(cur_site_code) = False Then

                                    ' add site to ds sync list
                                    _downSyncSiteList.Add(cur_site_code)

                                End If
                                ' cur_site_code holds an agent uuid here, not a site.
                                cur_site_code = r("agent_uuid").ToString.Trim
                                If _agentFilterList.Contains(cur_site_code) = False Then

                                    ' add agent to agent filter list
                                    _agentFilterList.Add(cur_site_code)

                                End If
                                cur_site_code = r("last_upd_db_site").ToString.Trim
                                If _downSyncSiteList.Contains(cur_site_code) = False Then

                                    ' add site to ds sync list
                                    _downSyncSiteList.Add(cur_site_code)

                                End If
                                Application.DoEvents()
                            Next


                        End If
                    Catch ex As Exception

                    End Try

                End If
            End If

            Application.DoEvents()
        Next


    End Sub

End Class
End Namespace
