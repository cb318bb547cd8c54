' Handles row selection in the watch-list spreadsheet and builds the left-hand tree of watch
' lists, along with helpers that add, remove or save list items. When one row of an available
' asset is selected, its tag is stored in _selectedWatchListAssetTag, and its segment, site and
' asset selections are pushed into the shared UI.activeselection through _assetInterface; other
' selections take the multi-select path. The tree loader reads _watchListsListDS and tags every
' node with a WatchListTreeViewTag. The add, remove and save helpers check that tag's treetype
' before acting. Loading the tree also leaves _firstWLNode, _newlyAddedWLNode and _myListTreeNode
' pointing at nodes of the rebuilt tree.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm

#Region "Main"

    ''' <summary>
    ''' Reacts to a change of selection in _sheetView. A single one-row range is resolved to an
    ''' asset tag: an available asset becomes the active asset, while an unavailable or missing one
    ''' only sets the node type to "Inactive_Asset". Several ranges, or one range covering several
    ''' rows, go to UpdateMultiSelectDataSet. Exceptions are swallowed.
    ''' </summary>
    Private Sub WatchList_SelectionChanged()
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim rangeArray As CellRange() = _sheetView.GetSelections
            ' For a single one-row range, the previous asset's org site and UUID are cleared
            ' first, so nothing of the old asset remains if the new row turns out to be inactive.
            If rangeArray.Length = 1 And rangeArray(0).RowCount = 1 Then
                UI.activeSelection.setSingleSelectMode()
                ActiveAsset.asset_org_site = Nothing
                ActiveAsset.asset_UUID = Nothing
            End If

            If rangeArray.Length > 1 Then
                UpdateMultiSelectDataSet()
            Else
                ' Example: one range over rows 4 to 6 has RowCount 3 and falls to Case Else, which
                ' is the same multi-select path as two separate ranges.
                Select Case rangeArray(0).RowCount
                    Case 1
                        _selectedWatchListAssetTag = getActiveTagFromRow(rangeArray(0).Row)
                        If _selectedWatchListAssetTag IsNot Nothing Then
                            UI.activeSelection.setSingleSelectMode()
                            ' Only an available asset updates the shared selection and raises
                            ' AssetChange; the two inactive branches change nodeType only.
                            If _selectedWatchListAssetTag.asset_available Then
                                UpdateUIActiveSelection()
                                _assetInterface.AssetChange(tree_form_type.none)
                            Else
                                UI.activeSelection.nodeType = "Inactive_Asset"
                            End If
                        Else
                            UI.activeSelection.nodeType = "Inactive_Asset"
                        End If
                    Case Else
                        UpdateMultiSelectDataSet()
                End Select
            End If

        Catch ex As Exception

        End Try
        ' Sits after the Try block, so the wait cursor is replaced even when an exception was
        ' swallowed.
        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Copies the selected watch-list asset into the application's active selection and refreshes
    ''' rights and menus when the site changes. Errors are ignored.
    ''' </summary>
    Private Sub UpdateUIActiveSelection()
        Try
            ' The segment and site updates read UI.activeselection.asset as it stands on entry;
            ' the asset taken from _selectedWatchListAssetTag is applied only afterwards, by
            ' updateAssetActiveSelections.
            _assetInterface.updateSegmentActiveSelections(UI.activeselection.asset.asset_segmentsite, UI.activeselection.asset.asset_segment_uuid)

            Dim need_refresh = False
            ' The comparison runs before updateSiteActiveSelections, so _wlSiteCode is checked
            ' against the site that was active before this call. When they differ, agent rights
            ' are reloaded for _wlSiteCode and the menu items are refreshed.
            If Not (_wlSiteCode = UI.activeselection.site.site_code) Then
                need_refresh = True
            End If

            _assetInterface.updateSiteActiveSelections(UI.activeselection.asset.asset_segmentsite, Nothing, False, tree_form_type.none)
            _assetInterface.updateAssetActiveSelections(_selectedWatchListAssetTag.asset_org_site, _selectedWatchListAssetTag.asset_UUID, True, tree_form_type.none, "", "")
            If need_refresh Then
                UI.activeselection.agentrights.updateRights(_wlSiteCode)
                UI.updateMenuItems()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the asset summary only when clsFormRef.AssetSummary is set; any error is ignored.
    ''' </summary>
    Private Sub UpdateAssetSuumary()
        Try
            If clsFormRef.AssetSummary IsNot Nothing Then
                _assetInterface.assetSummary(False, False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the display path of the asset in the given sheet row, built by
    ''' General.GetPathForDisplay from its segment site and segment UUID. As a side effect it
    ''' overwrites _selectedWatchListAssetTag with that row's tag, even when the tag is Nothing. It
    ''' returns an empty string when the row has no tag or when anything fails.
    ''' </summary>
    Private Function getAssetLocation(row_index As Int16) As String
        Try
            _selectedWatchListAssetTag = getActiveTagFromRow(row_index)
            If _selectedWatchListAssetTag IsNot Nothing Then
                Return General.GetPathForDisplay(Me.PdO, _selectedWatchListAssetTag.asset_segmentsite, _selectedWatchListAssetTag.asset_segment_uuid)
            Else
                Return ""
            End If
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region "Watch List"

    ''' <summary>
    ''' Rebuilds TreeViewLeft from _watchListsListDS. The roots, in order, are an optional
    ''' GlobalList, then MyList, then one node per other user with shared lists. Each root holds
    ''' site nodes (image 0), which hold list nodes (image 1). On error a message is shown and the
    ''' part of the tree already built is left in place.
    ''' </summary>
    Public Sub loadTreeViewWatchLists()
        Cursor.Current = Cursors.WaitCursor
        TreeViewLeft.Nodes.Clear()

        Dim wl_rows As DataRow()
        Dim mywl_rows As DataRow()
        Dim myotherwl_rows As DataRow()
        Dim otherUserwl_rows As DataRow()

        Dim myOtherWatchListRow As DataRow
        Dim myNewTreeNode As TreeNode
        Dim mysiteTreeNode As TreeNode
        Dim myOtherSiteTreeNode As TreeNode
        Dim myWatchListTreeNode As TreeNode
        Dim myListSiteDS As DataSet
        Dim firstNode As Boolean = True
        Dim wlName As String
        ' A String set from -1, so it holds "-1". It serves as a "no site yet" marker, so the
        ' first row always starts a new site node.
        Dim lastSitecode As String = -1
        Try

            ' The GlobalList root is tagged MyName, its site node MySite and its lists MyList.
            ' These are the same types as the caller's own lists, so the add and remove helpers
            ' accept them too.
            If enterpriseOverride.isIDAEnterpriseOverride(UI.licensing.EnterpriseID) Then
                Dim siteRow As DataRow = Nothing
                lastSitecode = BELMEMEX_SITE_CODE
                myNewTreeNode = New TreeNode("GlobalList")
                Dim WatchListTreeView As New WatchListTreeViewTag
                WatchListTreeView.row = Nothing
                WatchListTreeView.treetype = selectedTreeItemTypes.MyName

                myNewTreeNode.Tag = WatchListTreeView
                myNewTreeNode.ImageIndex = 2
                myNewTreeNode.SelectedImageIndex = 2

                TreeViewLeft.Nodes.Add(myNewTreeNode)
                _myListTreeNode = myNewTreeNode

                myListSiteDS = PdO.getSitesList(lastSitecode)
                If myListSiteDS.Tables("site").Rows.Count > 0 Then
                    siteRow = myListSiteDS.Tables("site").Rows(0)
                    mysiteTreeNode = New TreeNode((siteRow("user_tag_ident")).Trim)
                    Dim siteId As String = CStr(siteRow("site_id"))
                Else
                    mysiteTreeNode = New TreeNode("unknown site")
                End If
                WatchListTreeView = New WatchListTreeViewTag
                WatchListTreeView.row = siteRow
                WatchListTreeView.treetype = selectedTreeItemTypes.MySite

                mysiteTreeNode.Tag = WatchListTreeView
                mysiteTreeNode.ImageIndex = 0
                mysiteTreeNode.SelectedImageIndex = 0

                myNewTreeNode.Nodes.Add(mysiteTreeNode)

                ' Every row here has the one site code, so all these lists hang under the single
                ' site node built above.
                mywl_rows = _watchListsListDS.Tables("q_belmemex_watch_list_list").Select("site_code='" & BELMEMEX_SITE_CODE & "'")

                For Each myOtherWatchListRow In mywl_rows
                    myWatchListTreeNode = New TreeNode(myOtherWatchListRow("watch_list_name").Trim)
                    WatchListTreeView = New WatchListTreeViewTag
                    WatchListTreeView.row = myOtherWatchListRow
                    WatchListTreeView.treetype = selectedTreeItemTypes.MyList

                    myWatchListTreeNode.Tag = WatchListTreeView
                    myWatchListTreeNode.ImageIndex = 1
                    myWatchListTreeNode.SelectedImageIndex = 1

                    mysiteTreeNode.Nodes.Add(myWatchListTreeNode)
                    ' _firstWLNode gets the first list node created anywhere in the tree: a
                    ' GlobalList list when the override applies, otherwise the first list under
                    ' MyList.
                    If firstNode Then
                        _firstWLNode = myWatchListTreeNode
                        firstNode = False
                    End If
                    wlName = myOtherWatchListRow("watch_list_name")
                    ' Names are matched after trimming. If several lists carry the new name, the
                    ' last one added wins, and a match under MyList replaces one under GlobalList.
                    If wlName.Trim = _newWatchListName Then
                        _newlyAddedWLNode = myWatchListTreeNode
                    End If
                Next
            End If

            'add my name 
            lastSitecode = -1 'reset search
            myNewTreeNode = New TreeNode("MyList")
            Dim WatchListCTreeView As New WatchListTreeViewTag
            WatchListCTreeView.row = Nothing
            WatchListCTreeView.treetype = selectedTreeItemTypes.MyName

            myNewTreeNode.Tag = WatchListCTreeView
            myNewTreeNode.ImageIndex = 3
            myNewTreeNode.SelectedImageIndex = 3

            TreeViewLeft.Nodes.Add(myNewTreeNode)
            ' Replaces the GlobalList assignment above, so _myListTreeNode ends up holding the
            ' MyList root.
            _myListTreeNode = myNewTreeNode

            ' Sorting by site_name and then site_code keeps each site's lists together, which the
            ' change test below relies on. For example, rows with site codes A, A, B produce two
            ' site nodes: A holding two lists and B holding one.
            wl_rows = _watchListsListDS.Tables("q_belmemex_watch_list_list").Select("belmemex_agent_uuid = '" & UI.activeselection.agent.agent_uuid & "'", "site_name ASC, site_code ASC")

            For Each mywlRow As DataRow In wl_rows
                ' Lists for BELMEMEX_SITE_CODE never go under MyList. They appear only under
                ' GlobalList when the enterprise override applies.
                If mywlRow("site_code") <> BELMEMEX_SITE_CODE Then
                    If lastSitecode <> mywlRow("site_code") Then
                        lastSitecode = mywlRow("site_code")
                        ' The site node label is user_tag_ident from the first row returned by
                        ' getSitesList, or "unknown site" when no row comes back.
                        myListSiteDS = PdO.getSitesList(lastSitecode)
                        Dim siteRow As DataRow = Nothing
                        If myListSiteDS.Tables("site").Rows.Count > 0 Then
                            siteRow = myListSiteDS.Tables("site").Rows(0)
                            mysiteTreeNode = New TreeNode((siteRow("user_tag_ident")).Trim)
                        Else
                            mysiteTreeNode = New TreeNode("unknown site")
                        End If
                        WatchListCTreeView = New WatchListTreeViewTag
                        WatchListCTreeView.row = siteRow
                        WatchListCTreeView.treetype = selectedTreeItemTypes.MySite

                        mysiteTreeNode.Tag = WatchListCTreeView
                        mysiteTreeNode.ImageIndex = 0
                        mysiteTreeNode.SelectedImageIndex = 0

                        myNewTreeNode.Nodes.Add(mysiteTreeNode)
                    End If
                    myWatchListTreeNode = New TreeNode(mywlRow("watch_list_name").Trim)
                    WatchListCTreeView = New WatchListTreeViewTag
                    WatchListCTreeView.row = mywlRow
                    WatchListCTreeView.treetype = selectedTreeItemTypes.MyList

                    myWatchListTreeNode.Tag = WatchListCTreeView
                    myWatchListTreeNode.ImageIndex = 1
                    myWatchListTreeNode.SelectedImageIndex = 1

                    mysiteTreeNode.Nodes.Add(myWatchListTreeNode)
                    If firstNode Then
                        _firstWLNode = myWatchListTreeNode
                        firstNode = False
                    End If
                    wlName = mywlRow("watch_list_name")
                    If wlName.Trim = _newWatchListName Then
                        _newlyAddedWLNode = myWatchListTreeNode
                    End If
                End If
            Next


            ' Selects other agents' shared lists, ordered by logon so that each user's rows come
            ' together.
            myotherwl_rows = _watchListsListDS.Tables("q_belmemex_watch_list_list").Select("belmemex_agent_uuid <> '" & UI.activeselection.agent.agent_uuid & "' AND is_shared = true", "logon ASC")

            Dim lastUserWatchList = "-1"
            For Each othermywlRow As DataRow In myotherwl_rows
                If othermywlRow("site_code") <> BELMEMEX_SITE_CODE Then
                    ' Reset for every row, so the inner loop for a new user always starts a fresh
                    ' site node.
                    lastSitecode = -1
                    ' The user node and all of that user's shared lists are built from that user's
                    ' first qualifying row; later rows of the same user fail this test and add
                    ' nothing. Because the triggering row must be outside BELMEMEX_SITE_CODE, a
                    ' user whose shared lists are all in that site gets no node.
                    If lastUserWatchList <> othermywlRow("belmemex_agent_uuid").ToString Then
                        lastUserWatchList = othermywlRow("belmemex_agent_uuid").ToString
                        myNewTreeNode = New TreeNode(othermywlRow("logon"))
                        Dim WatchListCTreeView2 As New WatchListTreeViewTag
                        WatchListCTreeView2.row = Nothing
                        WatchListCTreeView2.treetype = selectedTreeItemTypes.OtherName

                        myNewTreeNode.Tag = WatchListCTreeView2
                        myNewTreeNode.ImageIndex = 3
                        myNewTreeNode.SelectedImageIndex = 3

                        TreeViewLeft.Nodes.Add(myNewTreeNode)

                        ' This query filters only on owner and sharing, so it returns every shared
                        ' list of that user, grouped by site in the same way as MyList.
                        otherUserwl_rows = _watchListsListDS.Tables("q_belmemex_watch_list_list").Select("belmemex_agent_uuid = '" & lastUserWatchList & "' AND is_shared = true", "site_name ASC, site_code ASC")

                        For Each myOtherWatchListsRow As DataRow In otherUserwl_rows

                            If lastSitecode <> myOtherWatchListsRow("site_code") Then
                                lastSitecode = myOtherWatchListsRow("site_code")
                                myListSiteDS = PdO.getSitesList(lastSitecode)
                                Dim siteRow As DataRow = Nothing
                                If myListSiteDS.Tables("site").Rows.Count > 0 Then
                                    siteRow = myListSiteDS.Tables("site").Rows(0)
                                    myOtherSiteTreeNode = New TreeNode((siteRow("user_tag_ident")).Trim)
                                Else
                                    myOtherSiteTreeNode = New TreeNode(MultiLang.Translate("unknown site"))
                                End If
                                WatchListCTreeView = New WatchListTreeViewTag
                                WatchListCTreeView.row = siteRow
                                WatchListCTreeView.treetype = selectedTreeItemTypes.OtherSite

                                myOtherSiteTreeNode.Tag = WatchListCTreeView
                                myOtherSiteTreeNode.ImageIndex = 0
                                myOtherSiteTreeNode.SelectedImageIndex = 0

                                myNewTreeNode.Nodes.Add(myOtherSiteTreeNode)
                            End If

                            myWatchListTreeNode = New TreeNode(myOtherWatchListsRow("watch_list_name").Trim)
                            WatchListCTreeView = New WatchListTreeViewTag
                            WatchListCTreeView.row = myOtherWatchListsRow
                            ' OtherSite and OtherList nodes are rejected by the add and remove
                            ' helpers.
                            WatchListCTreeView.treetype = selectedTreeItemTypes.OtherList

                            myWatchListTreeNode.Tag = WatchListCTreeView
                            myWatchListTreeNode.ImageIndex = 1
                            myWatchListTreeNode.SelectedImageIndex = 1

                            myOtherSiteTreeNode.Nodes.Add(myWatchListTreeNode)
                        Next
                    End If
                End If
            Next


        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("The watch lists could not be loaded.") & " " & ex.Message)
        End Try
        Cursor.Current = Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Adds a site_name column to the first table if it is missing, and fills it with
    ''' user_tag_ident from the _sitesDS row whose site_code matches the trimmed site_code. Rows
    ''' with no match keep an empty value. AcceptChanges at the end commits these writes so they are
    ''' not reported as pending edits. Errors are ignored. The tree loader sorts watch-list rows by
    ''' site_name.
    ''' </summary>
    Private Sub addSiteNameToWatchListDataSet(ByRef watchlist_dataset As DataSet)
        Try
            If Not watchlist_dataset.Tables(0).Columns.Contains("site_name") Then
                watchlist_dataset.Tables(0).Columns.Add("site_name")
            End If
            For c As Integer = 0 To watchlist_dataset.Tables(0).Rows.Count - 1
                Dim sr() As DataRow = _sitesDS.Tables(0).Select("site_code='" & watchlist_dataset.Tables(0).Rows(c)("site_code").ToString.Trim & "'")
                If sr.Length > 0 Then
                    watchlist_dataset.Tables(0).Rows(c)("site_name") = sr(0)("user_tag_ident")
                End If
            Next
            watchlist_dataset.AcceptChanges()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Calls AddListItems when the selected node is a MyName, MySite or MyList node, that is,
    ''' anywhere under GlobalList or MyList; otherwise it shows a message. It returns True in both
    ''' cases and False only when an exception occurs, for instance when no node is selected and
    ''' SelectedNode is Nothing.
    ''' </summary>
    Private Function AddAssetToSelectedList() As Boolean
        Try
            Dim selectedItem As WatchListTreeViewTag = TreeViewLeft.SelectedNode.Tag
            If selectedItem.treetype = selectedTreeItemTypes.MyName Or selectedItem.treetype = selectedTreeItemTypes.MySite Or selectedItem.treetype = selectedTreeItemTypes.MyList Then
                AddListItems()
            Else
                MessageBox.Show(MultiLang.Translate("Please Select a list in My List."))
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stricter than adding: only a list node (MyList) qualifies, not a root or a site node. It
    ''' returns False only on an exception.
    ''' </summary>
    Private Function RemoveSelectedAssetFromList() As Boolean
        Try
            Dim selectedItem As WatchListTreeViewTag = TreeViewLeft.SelectedNode.Tag
            If selectedItem.treetype = selectedTreeItemTypes.MyList Then
                DeleteListItems()
            Else
                MessageBox.Show(MultiLang.Translate("Please Select a list in My List."))
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Saves list items only when the owner recorded in the first row of _selectedWatchListDS is
    ''' the current agent; otherwise the agent is told they may not save. An empty table makes
    ''' Rows(0) throw, and the function then returns False.
    ''' </summary>
    Private Function UpdateSelectedList() As Boolean
        Try
            If _selectedWatchListDS.Tables(0).Rows(0).Item("belmemex_agent_uuid") = UI.activeSelection.Agent.agent_uuid Then
                WatchList_DB_UpdateListItems()
            Else
                MessageBox.Show(MultiLang.TranslateFormat("{0} is not authorized to Save an item to the WatchList.", UI.activeSelection.agent.agent_name))
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region


End Class
End Namespace
