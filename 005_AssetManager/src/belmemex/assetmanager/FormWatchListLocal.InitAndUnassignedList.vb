' Sets up the local watch-list screen: formInitialize loads the agent's sites, assets and watch
' lists through PdO, prepares the spread sheet and tree icons, and builds the tree dataset. After
' that tree dataset exists, createAndSaveUnassignedWatchList visits each site and puts the site's
' assets from the filtering list into that site's unassigned-assets watch list, either extending
' an existing one or creating and posting a new one. If anything was posted, the watch lists and
' the filtering asset list are fetched again and the tree dataset is rebuilt, so the form fields
' these methods share end up matching what was saved. removeSegmentsFromDataSet drops segment rows
' so only assets are considered, and loadWLImageList fixes the icon positions in the tree's image
' list.
Imports System.ComponentModel
Imports System.IO
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchListLocal
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Loads the data, then shows or hides the selection-info panel; on first startup it also
    ''' selects the first watch-list node and initializes the test controls and preview pane.
    ''' </summary>
    Public Sub formInitialize(Optional is_initial_startup As Boolean = False)

        ' These two loads sit outside the Try below, so an exception here leaves this method
        ' without the message box and without resetting the cursor.
        _agentOnSiteDS = PdO.getAgentOnSiteList(, UI.activeselection.agent.agent_org_site, UI.activeselection.agent.agent_uuid)
        _localAssetsListDS = PdO.getAssetsList()
        Me.rtfSummary.Text = ""

        ' The wait cursor is put back to AppStarting on both the failure return and the normal
        ' path.
        Cursor.Current = Cursors.WaitCursor
        listChanged(False)

        _sheetView = Me.fpList.ActiveSheet
        _sheetView.ColumnHeaderVisible = False
        _sheetView.Rows.Count = 0


        ' In Spread, index -1 applies the setting to every row, so no row in the sheet can be
        ' resized.
        _sheetView.Rows(-1).Resizable = False

        'set listImage for Treeview
        loadWLImageList()
        createSelectedWLLayoutDataSet()

        Try
            _sitesDS = PdO.getsiteslist()
            _localAssetListForFilteringDS = PdO.getSiteAssetAndSegment()
            ' Segment rows go before the unassigned pass, so only asset rows can be put into an
            ' unassigned watch list.
            removeSegmentsFromDataSet(_localAssetListForFilteringDS)
            _localWatchListsListDS = PdO.getWatchList
            createAndSetIsEmptyWLColumn(_localWatchListsListDS)
            addSiteNameToWatchListDataSet(_localWatchListsListDS)
            ' Off-site watch lists are purged before the tree dataset is built, so the tree only
            ' holds lists for this agent's sites.
            purgeOffSiteWatchLists()

            ' This must run before createAndSaveUnassignedWatchList, which counts a watch list's
            ' existing items in _allAssetsAndWatchListIDDS to number the new ones.
            createWLTreeDS(_allAssetsAndWatchListIDDS, _localWatchListsListDS)

            createAndSaveUnassignedWatchList()
        Catch ex As Exception
            ' Any failure in the loading chain skips everything after it, including tree focus,
            ' counts, filter checkboxes and panel setup.
            MessageBox.Show(MultiLang.Translate("Unable to load the WatchLists."))
            Cursor.Current = Cursors.AppStarting
            Return
        End Try

        TreeViewLeft.Focus()

        UpdateAssetCount()
        UpdateSelectedAssetCount()

        Me.cbFilterAssets.Checked = True
        Me.cbFilterWL.Checked = True

        Cursor.Current = Cursors.AppStarting
        If is_initial_startup Then
            Try
                ' The flag is set before the node selection changes, so it is already true when
                ' that selection takes effect.
                _externalCallMade = True
                TreeViewLeft.SelectedNode = _firstWLNode
                LastMceTestControl1.Initialize(
                    References,
                    References.ActiveAsset,
                    True,
                    Nothing,
                    False)
                LastEmaxTestControl1.Initialize(
                    References,
                    References.ActiveAsset,
                    True,
                    Nothing,
                    False)
                Me._previewPane = New PreviewPane(References)

                pnlSelectionInfo.Visible = False
                ' The container takes over the hidden panel's width; for example, an 800-wide
                ' container with a 200-wide panel becomes 1000.
                containerSC.Width = containerSC.Width + pnlSelectionInfo.Width

            Catch
                ' If any startup step throws, the remaining steps are skipped and only the
                ' personal-list node is expanded.
                _myListTreeNode.Expand()
            End Try

        Else

            ' Only while hidden: showing an asset's panel (LoadSelectionInfoPanelForAsset) takes it back too.
            If Not pnlSelectionInfo.Visible Then containerSC.Width = containerSC.Width - pnlSelectionInfo.Width
            pnlSelectionInfo.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Image indices follow array order: 0 site, 1 watch list, 2 personal list, 3 to 7 the
    ''' condition icons. Reordering the array shifts every index the tree uses.
    ''' </summary>
    Public Sub loadWLImageList()
        Dim icons As String() = {
            "base_site.ico", "watchlist.ico", "myList.ico",
            "condition_normal.ico", "condition_observe.ico",
            "condition_warning.ico", "condition_severe.ico", "condition_unassigned.ico"
        }


        ImageList1 = New ImageList()
        ImageList1.ImageSize = New Size(16, 16)
        ImageList1.ColorDepth = ColorDepth.Depth32Bit
        ImageList1.Images.Clear()

        ' Each icon is looked for in the assembly's Icons folder, then in the ui component folder,
        ' then replaced by the default icon, so the list always holds eight images and the indices
        ' stay fixed.
        For i = 0 To icons.Length - 1
            Dim iconPath As String = Path.Combine(_assemblyLocation, "Icons", icons(i))
            If False = File.Exists(iconPath) Then
                iconPath = Path.Combine(UI.getcomponentAssemblyLocation("ui"), icons(i))
                If False = File.Exists(iconPath) Then
                    iconPath = UI.returnDefaultIcon()
                End If
            End If
            ' The icon is loaded at 16x16 and disposed after ToBitmap, which gives the image list
            ' its own bitmap.
            Using ico As New Icon(iconPath, ImageList1.ImageSize)
                ImageList1.Images.Add(ico.ToBitmap())
            End Using
        Next

        Me.TreeViewLeft.ImageList = ImageList1
    End Sub

    ''' <summary>
    ''' Only tables that have a "type" column are touched. Rows typed 'S' are removed and all other
    ''' rows are kept.
    ''' </summary>
    Private Sub removeSegmentsFromDataSet(ByVal asset_and_segment_dataset As DataSet)
        For Each dt As DataTable In asset_and_segment_dataset.Tables
            If dt.Columns.Contains("type") Then
                ' Select returns a separate array, so removing those rows inside the loop does not
                ' upset the enumeration.
                Dim drs() As DataRow = dt.Select("type='S'")
                For Each dr In drs
                    dt.Rows.Remove(dr)
                Next
                ' AcceptChanges marks the remaining rows unchanged, so the removals do not show up
                ' as pending edits.
                dt.AcceptChanges()
            End If
        Next
    End Sub

    ''' <summary>
    ''' For each site there are two cases. One: exactly one unassigned watch list exists, and
    ''' missing site assets are appended to it. Two: the site has a virtual segment but no
    ''' unassigned list, and a new list with id "0" is built from all of the site's assets. In both
    ''' cases the site must have rstat_type_code 1 and the active agent must be on the site.
    ''' </summary>
    Private Sub createAndSaveUnassignedWatchList()
        Dim watch_list_entry_select_statement As String = ""
        Dim drWatchListEntries() As DataRow
        Dim has_unassigned_asset_been_assigned_to_WL As Boolean = False
        Dim removed_asset_counter As Integer = 0
        Dim remove_AL As ArrayList

        '-- load unassigned WL template to save for new unassigned WL
        Dim unassigned_wl_ds As New DataSet

        ' unassigned_wl_ds holds the template schema across sites, so it is fetched only once.
        For Each site_dr As DataRow In _sitesDS.Tables("site").Rows

            ' The site code is placed straight into the filter string between single quotes.
            watch_list_entry_select_statement = "site_code='" & site_dr("site_code") & "' AND watch_list_name='" & UNASSIGNED_ASSETS & "'"
            drWatchListEntries = _localWatchListsListDS.Tables("q_belmemex_watch_list").Select(watch_list_entry_select_statement)

            ' The counter starts again for each site, so ordering_seq numbering is per watch list.
            removed_asset_counter = 0
            remove_AL = New ArrayList

            ' VB's And evaluates both sides. Zero or several matching unassigned lists skip this
            ' branch entirely.
            If drWatchListEntries.Length = 1 And site_dr("rstat_type_code") = 1 Then  ' if site is already marked for deletion or wl is marked for deletion. Don't do anything.
                'CHECK LOCAL AGENT TO SEE IF ANY UNASSIGNED ASSETS BELONG TO THIS DB. IF SO, ADD to WL

                Dim ds As DataSet = PdO.getAgentOnSiteList(site_dr("site_code"), , UI.activeselection.agent.agent_uuid)
                If ds.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then


                    With drWatchListEntries(0)

                        ' The starting position is the number of items the tree dataset already
                        ' holds for this watch list, not the count in the parsed XML.
                        Dim last_index_of_asset_in_WL As Integer = _allAssetsAndWatchListIDDS.Tables("item").Select("watch_list_id='" & .Item("watch_list_id") & "'").Length
                        Dim wl_has_changed As Boolean = False
                        Dim dsWL As New DataSet
                        ' A null value and a bare "<WatchList />" are both treated as an empty
                        ' list and get only the schema.
                        If Not .Item("data_value") Is DBNull.Value Then
                            If Not .Item("data_value") = "<WatchList />" Then
                                readWLDatasetDatatValue(drWatchListEntries(0), dsWL)
                            Else
                                loadWatchListXSD(dsWL) 'empty WL
                            End If
                        Else
                            loadWatchListXSD(dsWL) 'empty WL
                        End If
                        Dim aligibleUnassignedAssets() As DataRow = _localAssetListForFilteringDS.Tables("as_and_sg_child").Select("parent_site='" & site_dr("site_code") & "'")

                        For Each asset In aligibleUnassignedAssets
                            ' Assets are matched by UUID, so an asset already in the list is never
                            ' added twice.
                            Dim watchListDR() As DataRow = dsWL.Tables("item").Select("asset_uuid='" & asset("child_id").ToString & "'")
                            '-- if the asset is not already in the watchlist
                            If watchListDR.Length = 0 Then
                                ' add it to the unassigned watchlist
                                Dim dsAsset As DataSet = PdO.getAssetsList("", asset("child_id").ToString())

                                Dim drNewAsset As DataRow = dsWL.Tables("item").NewRow()
                                With dsAsset.Tables("asset").Rows(0)
                                    drNewAsset("asset_org_site") = .Item("asset_org_site")
                                    drNewAsset("asset_UUID") = .Item("asset_UUID").ToString
                                    drNewAsset("name") = .Item("user_tag_ident")

                                    drNewAsset("lc_health_level_id") = .Item("lc_health_level_id")
                                    drNewAsset("belmemex_health_name") = .Item("belmemex_health_name")
                                    drNewAsset("lc_color_code") = .Item("lc_color_code")

                                    drNewAsset("asset_segmentsite") = asset("parent_site")
                                    drNewAsset("asset_segment_uuid") = asset("parent_uuid").ToString

                                    drNewAsset("belmemex_as_type_name") = .Item("belmemex_as_type_name")
                                    ' With 3 items already listed and two new assets, the new rows
                                    ' get 4 and 5.
                                    drNewAsset("ordering_seq") = last_index_of_asset_in_WL + removed_asset_counter + 1
                                    drNewAsset("asset_available") = Boolean.TrueString
                                    drNewAsset("as_db_site") = .Item("as_db_site")
                                    drNewAsset("as_db_id") = .Item("as_db_id")
                                    drNewAsset("as_type_code") = .Item("as_type_code")

                                End With


                                dsWL.Tables("item").Rows.Add(drNewAsset)

                                removed_asset_counter = removed_asset_counter + 1
                                has_unassigned_asset_been_assigned_to_WL = True
                                wl_has_changed = True
                            End If 'end if in watchlist

                            ' Every eligible asset is queued for removal, including those already
                            ' in the list, so the filtering table no longer shows any of this
                            ' site's assets as unassigned.
                            remove_AL.Add(asset)
                        Next 'end for each eligible unassigned asset.

                        '-- now save the dataset
                        loadWatchListXSD(dsWL)

                        ' The removals wait until after the loop, so the filtering table is not
                        ' changed while its assets are still being checked.
                        For i = 0 To remove_AL.Count - 1
                            _localAssetListForFilteringDS.Tables("as_and_sg_child").Rows.Remove(remove_AL(i))
                        Next

                        remove_AL.Clear()

                        If wl_has_changed = True Then

                            dsWL.AcceptChanges()

                            ' The updated list is stored as XML in the watch-list row's
                            ' data_value, the same form it is read from.
                            drWatchListEntries(0)("data_value") = dsWL.GetXml

                            If dsWL.Tables.Count > 0 Then
                                ' The loop runs backward so RemoveAt does not skip the row after
                                ' each one removed. Only unassigned-list rows stay in the dataset
                                ' that gets posted.
                                For I As Integer = _localWatchListsListDS.Tables("q_belmemex_watch_list").Rows.Count - 1 To 0 Step -1
                                    If _localWatchListsListDS.Tables("q_belmemex_watch_list").Rows(I).Item("watch_list_name").trim() <> UNASSIGNED_ASSETS Then
                                        _localWatchListsListDS.Tables("q_belmemex_watch_list").Rows.RemoveAt(I)
                                    End If
                                Next
                            End If

                            removeIsEmptyWLColumn(_localWatchListsListDS)
                            ' The post uses the active selection's site code, not the site_code of
                            ' the site being processed.
                            PdO.PostWatchListChanges(_localWatchListsListDS, UI.activeSelection.site.site_code)

                            updateWatchListInCache(drWatchListEntries(0)("watch_list_id"))

                            has_unassigned_asset_been_assigned_to_WL = True


                        End If

                    End With ' watch list data row
                End If

            ElseIf (Not site_dr.Item("lc_virtual_sg").Equals(DBNull.Value)) And drWatchListEntries.Length = 0 And site_dr("rstat_type_code") = 1 Then

                ' The new list is created only when the active agent is on this site.
                Dim ds As DataSet = PdO.getAgentOnSiteList(site_dr("site_code"), , UI.activeselection.agent.agent_uuid)
                If ds.Tables("q_belmemex_agent_on_site_list").Rows.Count > 0 Then

                    'created new
                    If Not unassigned_wl_ds.Tables.Contains("q_belmemex_watch_list") Then
                        ' Later sites call Clear instead, which empties the rows but keeps the
                        ' template's tables.
                        unassigned_wl_ds = PdO.getWatchListTemplate()
                    Else
                        unassigned_wl_ds.Clear()
                    End If
                    Dim non_registered_wl As New DataSet
                    loadWatchListXSD(non_registered_wl)

                    Dim aligibleUnassignedAssets() As DataRow = _localAssetListForFilteringDS.Tables("as_and_sg_child").Select("parent_site='" & site_dr("site_code") & "'")
                    For Each unassigned_asset In aligibleUnassignedAssets
                        Dim dsAsset As DataSet = PdO.getAssetsList("", unassigned_asset("child_id"))

                        Dim drNewAsset As DataRow = non_registered_wl.Tables("item").NewRow()
                        With dsAsset.Tables("asset").Rows(0)
                            drNewAsset("asset_org_site") = .Item("asset_org_site")
                            drNewAsset("asset_UUID") = .Item("asset_UUID").ToString
                            drNewAsset("name") = .Item("user_tag_ident")

                            drNewAsset("lc_health_level_id") = .Item("lc_health_level_id")
                            drNewAsset("criticality") = .Item("criticality")
                            drNewAsset("belmemex_health_name") = .Item("belmemex_health_name")
                            drNewAsset("lc_color_code") = .Item("lc_color_code")

                            drNewAsset("asset_segmentsite") = unassigned_asset("parent_site")
                            drNewAsset("asset_segment_uuid") = unassigned_asset("parent_uuid")
                            drNewAsset("belmemex_as_type_name") = .Item("belmemex_as_type_name")
                            ' Numbering starts at 1 because there are no earlier items; three
                            ' assets get 1, 2 and 3.
                            drNewAsset("ordering_seq") = removed_asset_counter + 1
                            drNewAsset("asset_available") = Boolean.TrueString
                            drNewAsset("as_db_site") = .Item("as_db_site")
                            drNewAsset("as_db_id") = .Item("as_db_id")
                            drNewAsset("as_type_code") = .Item("as_type_code")

                        End With

                        non_registered_wl.Tables("item").Rows.Add(drNewAsset)

                        removed_asset_counter = removed_asset_counter + 1

                        ' The asset is removed right away. The loop walks the array returned by
                        ' Select, so this is allowed.
                        _localAssetListForFilteringDS.Tables("as_and_sg_child").Rows.Remove(unassigned_asset)
                    Next

                    non_registered_wl.AcceptChanges()


                    Dim tm As DateTime = Now.Date
                    Dim unassigned_wl_dr As DataRow = unassigned_wl_ds.Tables("q_belmemex_watch_list").NewRow()

                    ' Id "0" marks a row that has not yet been registered.
                    unassigned_wl_dr("watch_list_id") = "0"
                    unassigned_wl_dr("belmemex_agent_uuid") = UI.activeSelection.Agent.agent_uuid
                    ' The creation time is today's local midnight converted to UTC, written in
                    ' sortable ISO form such as 2000-01-31T05:00:00.
                    unassigned_wl_dr("gmt_created") = tm.ToUniversalTime.ToString("s")
                    unassigned_wl_dr("name") = UNASSIGNED_ASSETS
                    unassigned_wl_dr("Is_Shared") = False.ToString
                    unassigned_wl_dr("site_code") = site_dr("site_code")

                    unassigned_wl_dr("description") = ""
                    unassigned_wl_dr("data_value") = non_registered_wl.GetXml
                    unassigned_wl_dr("lc_IsPending") = 0

                    unassigned_wl_ds.Tables("q_belmemex_watch_list").Rows.Add(unassigned_wl_dr)
                    has_unassigned_asset_been_assigned_to_WL = True

                    ' Each new list is posted as soon as it is built, one post per qualifying
                    ' site.
                    PdO.PostWatchListChanges(unassigned_wl_ds, UI.activeSelection.site.site_code)

                End If
            End If


        Next ' do for each site 


        ' After any post, the watch lists are fetched again and the purge, IsEmpty and site-name
        ' steps are rerun, because the posted copy of _localWatchListsListDS was cut down to
        ' unassigned rows.
        If has_unassigned_asset_been_assigned_to_WL = True Then

            _localWatchListsListDS = PdO.getWatchList
            purgeOffSiteWatchLists()
            createAndSetIsEmptyWLColumn(_localWatchListsListDS)
            addSiteNameToWatchListDataSet(_localWatchListsListDS)
            _localAssetListForFilteringDS = PdO.getSiteAssetAndSegment()
            ' The tree dataset is cleared first so the rebuild does not append to the old rows.
            _allAssetsAndWatchListIDDS.Clear()
            createWLTreeDS(_allAssetsAndWatchListIDDS, _localWatchListsListDS)
        End If

    End Sub

End Class
End Namespace
