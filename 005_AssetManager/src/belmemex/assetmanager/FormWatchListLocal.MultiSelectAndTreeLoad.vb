Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports FarPoint.Win.Spread.Model
Imports belmemex.util
Imports System.Linq
Imports System.Data.DataTableExtensions
Imports ScottPlot
Imports C1.C1Excel
Imports System.Xml
Imports belmemex


Namespace belmemex.assetmanager
Partial Public Class FormWatchListLocal
    Inherits Global.belmemex.util.BelmemexForm


    ' we need a local copy of the tree structure variables


    ' the Sheetview of the first selected watchlist

    ' holds all cached watchlist dataset - these items will be not reloaded when a watchlist was selected

    ' set while the tree is being built; a load requested meanwhile runs once the current one ends
    Private _treeLoading As Boolean = False
    Private _treeReloadPending As Boolean = False

#Region "Multiselect Functions for Local WatchList"
    'MultiSelect in Local WatchList
    'Sub is called by MultiSelect Button from Asset Ribbon Bar
    'Use the multi-select functions to fill "ActiveSelection.UIMultiSelectionDataSet with the proper data.
    Private Sub UpdateMultiSelectDataSet()
        'Get Selected Rows
        Dim selectedRows As ArrayList = New ArrayList

        selectedRows = getFpListSelectedItemsCurrentRows()

        ' With no rows, the current multi-selection and mode are left unchanged.
        If selectedRows Is Nothing Then

            Return

        Else
            'Get Multi-Select Dataset
            Dim multiSelectDS As DataSet
            ' The copy keeps the "item" table schema of the current multi-selection. It is cleared
            ' and refilled, and it replaces the live dataset only if at least one row was added.
            ' An empty result leaves the previous multi-selection as it was.
            multiSelectDS = If(UI.activeSelection.UIMultiSelectionDataSet, BelmemexDataset.GetMultiSelectDataset()).Copy

            'Clear Dataset
            multiSelectDS.Tables(0).Clear()
            'Add Selected Rows to Dataset.
            Try
                ' _activeTag is a form field, so after this loop it holds the tag of the last
                ' selected row, not of the asset chosen earlier.
                For i As Int16 = 0 To selectedRows.Count - 1
                    'get tag information from ListView
                    _activeTag = getActiveTagFromRow(selectedRows(i))
                    ' "= Nothing" on a String also matches "", so rows with a null or empty
                    ' as_type_code are skipped. The fallback below therefore fires only for a
                    ' missing as_db_site or as_db_id. When it does, all three values come from
                    ' ActiveAsset together.
                    If _activeTag Is Nothing OrElse _activeTag.as_type_code = Nothing Then Continue For ' in some cases there is no info, goto next row

                    'Else continue and put info into dataset        
                    Dim row As DataRow = multiSelectDS.Tables("item").NewRow()

                    row("asset_org_site") = _activeTag.asset_org_site
                    row("asset_UUID") = _activeTag.asset_UUID
                    row("name") = _activeTag.name
                    row("asset_segmentsite") = _activeTag.asset_segmentsite
                    row("asset_segment_uuid") = _activeTag.asset_segment_uuid
                    row("lc_health_level_id") = _activeTag.lc_health_level_id
                    row("belmemex_health_name") = _activeTag.belmemex_health_name
                    row("lc_color_code") = _activeTag.lc_color_code
                    row("lc_aa_tmp_id") = _activeTag.lc_aa_tmp_id
                    row("lc_aa_local_as") = _activeTag.lc_aa_local_as
                    row("belmemex_as_type_id") = _activeTag.belmemex_as_type_id

                    ' when MultiSelect switched between fp and result list for getting 'as' information
                    If _activeTag.as_db_site Is Nothing Or _activeTag.as_db_id Is Nothing Or _activeTag.as_type_code Is Nothing Then
                        row("as_db_site") = ActiveAsset.as_db_site
                        row("as_db_id") = ActiveAsset.as_db_id
                        row("as_type_code") = ActiveAsset.as_type_code
                    Else
                        row("as_db_site") = _activeTag.as_db_site
                        row("as_db_id") = _activeTag.as_db_id
                        row("as_type_code") = _activeTag.as_type_code
                    End If
                    multiSelectDS.Tables("item").Rows.Add(row)
                Next
            Catch ex As Exception
                Debug.DisplayError(ex, "Local WatchList update MultiSelect")
                MessageBox.Show(MultiLang.Translate("MultiSelect has Failed!"))
                Return
            End Try

            'Load UI.UIMultiSelectDataSet with the MultiSelect Dataset                  
            Try

                If multiSelectDS.Tables("item").Rows.Count > 0 Then

                    ' The site comes from the last single selection (see _wlSiteCode), not from
                    ' the selected rows. Rows from another site are published under that site.
                    UI.activeSelection.site.site_name = _wlSiteName 'ActiveAsset.site_name
                    UI.activeselection.site.site_code = _wlSiteCode 'ActiveAsset.site_code
                    ' The dataset is assigned and its changes accepted before the mode switch and
                    ' the notification, so listeners see the new rows as Unchanged.
                    UI.activeSelection.UIMultiSelectionDataSet = multiSelectDS.Copy
                    UI.activeSelection.UIMultiSelectionDataSet.AcceptChanges()
                    UI.activeSelection.setMultiSelectMode()
                    UI.activeSelection.nodeType = "asset"
                    UI.AssetSelectionNotification()
                End If



            Catch ex As Exception
                ' Any failure while publishing ends up here and shows this message, whatever the
                ' cause.
                MessageBox.Show(MultiLang.Translate("There is nothing selected for MultiSelect."))

            End Try

        End If
    End Sub
#End Region
    Private Function loadWatchListXSD(ByRef watchList_template_dataset As DataSet) As Boolean

        ' Returns True only if the schema was read from Req\WatchList.xsd next to the assembly.
        ' The dataset passed in must already exist.
        loadWatchListXSD = False
        Dim watchListXsdPath As String = System.IO.Path.Combine(_assemblyLocation, "Req", "WatchList.xsd")

        Try
            watchList_template_dataset.ReadXmlSchema(watchListXsdPath)
            loadWatchListXSD = True
        Catch ex As Exception
            MessageBox.Show(MultiLang.TranslateFormat("Error with loading File : {0}", watchListXsdPath), MultiLang.Translate("XSD Error"))
            loadWatchListXSD = False
        End Try
    End Function

    Public Sub AssetSelectionNotificationHandler()
        watchList_SelectionChanged()
    End Sub

    ''' <summary>
    ''' fired if the selection inside the WatchList FarPoint was changed...
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub watchList_SelectionChanged()
        Try
            Cursor.Current = Cursors.WaitCursor

            Dim selRanges() As CellRange = _sheetView.GetSelections
            ' Exit Sub inside Try still runs Finally, so the pointer is restored.
            If selRanges.Length = 0 Then Exit Sub ' nothing selected...

            ' check selection length/rows/count
            If selRanges.Length = 1 AndAlso selRanges(0).RowCount = 1 Then ' single asset is selected
                'handles multi-select when only one item selected
                UI.activeSelection.setSingleSelectMode()
                'HandlingMultiSelect, clean up previously selected as_id that could disable graph on change in selection.
                ActiveAsset.asset_org_site = Nothing
                ' Both keys are cleared before the new tag is looked up. If the row turns out to
                ' be inactive, they stay empty.
                ActiveAsset.asset_UUID = Nothing
            End If

            'If user selects one item then asset info is updated into activeSelection through asset Form
            'else there is no asset information in activeSelection

            If selRanges.Length > 1 Then

                ' Several ranges go to multi-select even if each range is a single row.
                UpdateMultiSelectDataSet()

            Else

                Select Case selRanges(0).RowCount
                    Case Is = 1
                        ' Row is the first row index of the range.
                        _activeTag = getActiveTagFromRow(selRanges(0).Row)
                        If _activeTag Is Nothing = False Then
                            UI.activeSelection.setSingleSelectMode()
                            If _activeTag.asset_available Then
                                'updateSiteInfo
                                UI.activeselection.site.site_code = _activeTag.site_code
                                UI.activeselection.site.site_name = _activeTag.site_name
                                UI.activeselection.site.site_name_for_search_form = _activeTag.site_name
                                UpdateUIActiveSelection()
                                ' The panel is loaded from ActiveAsset, not from _activeTag, so it
                                ' runs after the selection update.
                                LoadSelectionInfoPanelForAsset(ActiveAsset.asset_org_site, ActiveAsset.asset_UUID)

                                ' Kept so a later multi-selection is published under this site.
                                _wlSiteCode = _activeTag.site_code
                                _wlSiteName = _activeTag.site_name
                            Else
                                ' Site fields are left as they were for an unavailable asset.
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
            Debug.DisplayError(ex, "")
        Finally
            ' restore normal pointer    
            Cursor.Current = Cursors.AppStarting
        End Try
    End Sub

    ''' <summary>
    ''' Updates the UI with the current values from the active tag
    ''' </summary>
    Private Sub UpdateUIActiveSelection()
        Try
            ' Errors are swallowed, so the selection may stay on the previous asset without
            ' notice.
            _assetInterface.updateAssetActiveSelections(_activeTag.asset_org_site, _activeTag.asset_UUID, True, tree_form_type.none, "", "")
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' create a dataset object with the defined table on order to fill nodes and subnodes
    ''' </summary>
    ''' <param name="watchlist_tree_dataset"></param>
    ''' <remarks></remarks>
    Public Sub createWLTreeTable(ByRef watchlist_tree_dataset As DataSet)
        ' create structure to hold the items of the treeview
        ' item - cross process can put any UUID here
        Dim tabItem As New DataTable("item") ' --> child of belmemex_firstGen table

        ' All columns are strings with an empty expression, i.e. plain data columns.
        ' fillWLTreeTable writes every column except asset_id.
        tabItem.Columns.Add(New DataColumn("asset_org_site", Type.GetType("System.String"), ""))
        tabItem.Columns.Add(New DataColumn("asset_id", Type.GetType("System.String"), ""))
        tabItem.Columns.Add(New DataColumn("asset_UUID", Type.GetType("System.String"), ""))
        tabItem.Columns.Add(New DataColumn("name", Type.GetType("System.String"), ""))
        tabItem.Columns.Add(New DataColumn("ordering_seq", Type.GetType("System.String"), ""))
        tabItem.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
        tabItem.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
        tabItem.Columns.Add(New DataColumn("watch_list_id", Type.GetType("System.String"), ""))

        ' Adding a second table named "item" to the same dataset throws, so call this once per
        ' dataset.
        watchlist_tree_dataset.Tables.Add(tabItem)

    End Sub

    ''' <summary>
    ''' add all items of the watchlist to the treeview
    ''' </summary>
    ''' <param name="assets_and_watchlists_dataset"></param>
    ''' <param name="watchlist_items_dataset"></param>
    ''' <param name="watchlist_id"></param>
    ''' <remarks></remarks>
    Public Sub fillWLTreeTable(ByRef assets_and_watchlists_dataset As DataSet, watchlist_items_dataset As DataSet, watchlist_id As String, is_visible_watchlist As Boolean)

        ' if dataset is empty return... no watch list was found for this item
        If watchlist_items_dataset.Tables.Count = 0 Then Exit Sub

        Dim is_used_table As Boolean = True

        ' Any failure stops the loop silently. Rows added so far stay in place, and AcceptChanges
        ' is then not called on either dataset.
        Try
            'fill dataset 
            For row_counter As Integer = 0 To watchlist_items_dataset.Tables("item").Rows.Count - 1

                Dim watchlist_row As DataRow = watchlist_items_dataset.Tables("item").Rows(row_counter)

                ' validate if the child does exist in the tree of the 2-cousin-2-gen
                Dim checkExistenceOfChild As DataRow()
                ' Looks for the asset's UUID among the rows of as_and_sg_child that are still
                ' left.
                checkExistenceOfChild = _localAssetListForFilteringDS.Tables("as_and_sg_child").Select("child_id=" & "'" & watchlist_row("asset_UUID").ToString & "'")

                If checkExistenceOfChild.Length > 0 Then
                    is_used_table = False
                End If

                Dim asset_row As DataRow = assets_and_watchlists_dataset.Tables("item").NewRow


                asset_row("asset_org_site") = watchlist_row("asset_org_site")
                asset_row("asset_UUID") = watchlist_row("asset_UUID").ToString
                asset_row("name") = watchlist_row("name")
                asset_row("ordering_seq") = watchlist_row("ordering_seq")
                asset_row("as_db_site") = watchlist_row("as_db_site")
                asset_row("as_type_code") = watchlist_row("as_type_code")
                ' Each row is stamped with its list id, so items of several lists can share one
                ' table.
                asset_row("watch_list_id") = watchlist_id
                assets_and_watchlists_dataset.Tables("item").Rows.Add(asset_row)
                'if its not shared, remove it from the localASlist
                If is_visible_watchlist = True And checkExistenceOfChild.Length > 0 Then
                    ' Only lists marked visible remove the asset from the filtering set, and only
                    ' the first matching row is removed. After all visible lists are filled, the
                    ' set holds the assets that no visible list contains.
                    _localAssetListForFilteringDS.Tables("as_and_sg_child").Rows.Remove(checkExistenceOfChild(0)) 'remove it from the dataset
                End If
                watchlist_row = Nothing
            Next
            _localAssetListForFilteringDS.AcceptChanges()
            assets_and_watchlists_dataset.AcceptChanges()


        Catch ex As Exception
        End Try

    End Sub

    ' get the watchlist asset content from the given watchlist_tag
    ' either from file or from database
    ' create a dataset and fill the itemsi
    Private Sub readWLDatasetDatatValue(watchlist_datarow As DataRow, ByRef watchlist_items_dataset As DataSet)
        Dim watchList_ds As DataSet
        Dim wlID As String = CType(watchlist_datarow("watch_list_id"), String)

        watchList_ds = getWatchListFromCache(wlID)

        ' is there already a cached element
        If watchList_ds Is Nothing Then

            Dim data_Value_xml_doc As XmlDocument = New XmlDocument
            Dim cacheObject As New cacheDSObject

            watchList_ds = New DataSet
            ' This empty dataset is always replaced at the end by a copy of watchList_ds. The
            ' caller never holds the instance that was read or cached.
            watchlist_items_dataset = New DataSet

            ' data_value must be well-formed XML. No Try here, so a parse error goes to the caller
            ' and nothing is cached.
            data_Value_xml_doc.LoadXml(watchlist_datarow("data_value"))

            'get dataset for items > as in xsd
            watchList_ds.ReadXml(New XmlTextReader(data_Value_xml_doc.InnerXml, XmlNodeType.Document, Nothing))

            cacheObject.watchListID = wlID
            ' Two separate copies are cached: one to work on and one that keeps the content as
            ' loaded.
            cacheObject.watchListDS = watchList_ds.Copy
            cacheObject.originalWatchListDS = watchList_ds.Copy
            ' Only an exact name match with UNASSIGNED_ASSETS marks the cache entry.
            If watchlist_datarow("watch_list_name") = UNASSIGNED_ASSETS Then cacheObject.isUnassignedAssetsWL = True

            _cacheWLObjects.Add(cacheObject)
        End If

        ' return the value...
        watchlist_items_dataset = watchList_ds.Copy
    End Sub


    ''' <summary>
    ''' filter the treeview if checkbox is set
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cbFilterWLCLick(sender As Object, e As EventArgs) Handles cbFilterWL.CheckedChanged
        ' Every toggle clears and rebuilds the whole tree, so expand and selection state is lost.
        treeView_Load()
    End Sub




    ''' <summary>
    ''' Populates watchlist treeview in view
    ''' </summary>
    Public Sub treeView_Load()

        If _treeLoading Then
            _treeReloadPending = True
            Exit Sub
        End If

        Cursor.Current = Cursors.WaitCursor

        ' Also removes the shared folder and site nodes, which sit at the root.
        TreeViewLeft.Nodes.Clear()
        Dim my_node As TreeNode
        Dim tag_object As WatchListTreeViewTag

        Dim _myUserAgentUUID As String = UI.activeSelection.agent.agent_uuid

        _treeLoading = True
        Try
            '===============================
            'CREATE Watchlist/Folder Structure
            my_node = New TreeNode("MyList")

            tag_object = New WatchListTreeViewTag With {
                .row = Nothing,
                .treetype = selectedTreeItemTypes.MyName
            }
            my_node.Tag = tag_object
            my_node.ImageIndex = 2
            my_node.SelectedImageIndex = 2



            ' MyList is added first, so it is Nodes(0), the only node that is expanded at the end.
            ' Shared site nodes stay collapsed.
            TreeViewLeft.Nodes.Add(my_node)

            'MyList Treenode is fixed
            _myListTreeNode = my_node

            'Add first level of watchlists
            addWLToTreeView(_myListTreeNode, "belmemex_agent_uuid = '" & _myUserAgentUUID & "'", False)

            'Update treeView with shares
            addSharedWLToTreeView()

        Catch ex As Exception
        Finally
            _treeLoading = False
        End Try

        '=and expand everything:
        TreeViewLeft.Nodes(0).ExpandAll()
        Cursor.Current = Cursors.AppStarting

        If _treeReloadPending Then
            _treeReloadPending = False
            treeView_Load()
        End If

    End Sub

    Private Sub addWLToTreeView(ByRef my_list_node As TreeNode, watchlist_filter As String, adding_shared_watchlist As Boolean)

        Dim site_node As TreeNode = Nothing
        Dim watchlist_node As TreeNode
        Dim parent_node As TreeNode

        Dim tag_object As WatchListTreeViewTag
        Dim watchlist_rows() As DataRow
        Dim watchlist_row As DataRow = Nothing

        Dim is_empty As Boolean
        ' The String "-1" is a starting marker, so the first row always opens a site node. That is
        ' why site_node is never Nothing when the first watchlist node is added below, unless a
        ' site_code is itself "-1".
        Dim last_site_code As String = -1
        Dim first_watchlist_not_selected As Boolean = True

        parent_node = my_list_node

        ' Rows are sorted by site_name, but a new site node starts whenever site_code changes
        ' between neighbouring rows. Lists of one site are grouped only if their rows are adjacent
        ' in this order; two site codes that share a site_name and interleave get several site
        ' nodes.
        watchlist_rows = _localWatchListsListDS.Tables("q_belmemex_watch_list").Select(watchlist_filter, "site_name DESC")

        For Each watchlist_row In watchlist_rows
            is_empty = False

            'add condition for checkbox
            If cbFilterWL.Checked = True Then
                ' Any non-zero is_empty counts as empty. The value is only checked while the
                ' filter box is ticked.
                If Not watchlist_row("is_empty") = 0 Then
                    is_empty = True
                Else
                    is_empty = False
                End If
            Else
                is_empty = False
            End If

            If (cbFilterWL.Checked = True And is_empty = False) Or cbFilterWL.Checked = False Then

                ' If it is an Other WatchList create folder
                If adding_shared_watchlist Then
                    ' Every shared row opens a new root folder named after its logon. Later rows
                    ' keep using the last folder as parent.
                    If watchlist_row("is_shared").ToString.ToLower = "true" Then
                        Dim folder_node As New TreeNode(watchlist_row("logon"))
                        tag_object = New WatchListTreeViewTag With {
                            .row = Nothing,
                            .treetype = selectedTreeItemTypes.OtherName
                        }
                        folder_node.Tag = tag_object
                        folder_node.ImageIndex = 2
                        folder_node.SelectedImageIndex = 2
                        TreeViewLeft.Nodes.Add(folder_node)
                        parent_node = folder_node
                    End If
                End If

                If last_site_code <> watchlist_row("site_code") Then
                    last_site_code = watchlist_row("site_code")

                    ' One site lookup per change of site_code, not per watchlist. If the site is
                    ' not found, the node gets a null row in its tag.
                    Dim dataset_from_site As DataSet = PdO.getSitesList(last_site_code)
                    Dim row_example As DataRow = Nothing

                    If dataset_from_site.Tables("site").Rows.Count > 0 Then
                        row_example = dataset_from_site.Tables("site").Rows(0)
                        site_node = New TreeNode(row_example("user_tag_ident").Trim)
                    Else
                        site_node = New TreeNode(Multilang.Translate("unknown site"))
                        row_example = Nothing
                    End If


                    tag_object = New WatchListTreeViewTag With {
                        .row = row_example,
                        .treetype = selectedTreeItemTypes.MySite
                    }
                    site_node.Tag = tag_object
                    site_node.ImageIndex = 0
                    site_node.SelectedImageIndex = 0
                    parent_node.Nodes.Add(site_node)

                End If

                tag_object = New WatchListTreeViewTag With {
                    .row = watchlist_row,
                    .treetype = selectedTreeItemTypes.MyList
                }
                watchlist_node = New TreeNode(watchlist_row("watch_list_name").Trim)

                watchlist_node.Tag = tag_object
                watchlist_node.ImageIndex = 1
                watchlist_node.SelectedImageIndex = 1


                watchlist_node.ToolTipText = "."
                site_node.Nodes.Add(watchlist_node)

                ' we can automatically set the first valid watchlist as active
                ' dont set active if data came from a shared list
                If first_watchlist_not_selected And Not is_empty And Not adding_shared_watchlist Then
                    _firstWLNode = watchlist_node
                    first_watchlist_not_selected = False
                End If
            End If
        Next 'add all the watchlists to the treeView
    End Sub

    ''' <summary>
    ''' Add watchlists that have been shared to this user
    ''' </summary>
    Private Sub addSharedWLToTreeView()
        Dim site_node As TreeNode = Nothing
        Dim watchlist_node As TreeNode
        Dim tag_object As WatchListTreeViewTag
        Dim watchlist_rows() As DataRow
        Dim watchlist_row As DataRow = Nothing

        Dim is_empty As Boolean
        Dim first_watchlist_not_selected As Boolean = True

        Dim copyWatchListsDS As New DataSet 'Dataset with all the watchLists from different users
        Dim sitesFromWL As New DataSet 'Dataset with all the info from the different sites
        Dim siteRowsFromDataSet() As DataRow 'Ordered Dataset with all the info from the different sites

        Dim myListKeyArray As New List(Of String)
        Dim sqlKeysForSites As String = ""

        copyWatchListsDS = _localWatchListsListDS.Copy
        'fist we need to remove all the other watchLists and make a bigger list of sites
        watchlist_rows = copyWatchListsDS.Tables("q_belmemex_watch_list").Select("belmemex_agent_uuid = '" &
                                                                             UI.ActiveSelection.agent.agent_uuid & "' or is_shared='False'",
                                                                             "site_code DESC")
        For Each watchlist_row In watchlist_rows
            copyWatchListsDS.Tables("q_belmemex_watch_list").Rows.Remove(watchlist_row)
            ' DoEvents lets other UI events, for example the filter checkbox, run while the loop
            ' is still going.
            System.Windows.Forms.Application.DoEvents()
        Next

        ' now there is only a sharedWatchlist dataset
        If copyWatchListsDS.Tables("q_belmemex_watch_list").Rows.Count > 0 Then

            ' Example: shared lists at site codes A, A and B give "where site_code in('A','B')".
            ' Codes are trimmed, de-duplicated and single quotes are doubled.
            sqlKeysForSites = "where site_code in("

            'now with the clean WL dataset we make a id list for the sites
            watchlist_rows = copyWatchListsDS.Tables("q_belmemex_watch_list").Select("", "site_code DESC")
            For Each watchlist_row In watchlist_rows
                If Not myListKeyArray.Contains(watchlist_row("site_code").ToString.Trim) Then
                    myListKeyArray.Add(watchlist_row("site_code").ToString.Trim)
                    sqlKeysForSites = sqlKeysForSites & "'" & watchlist_row("site_code").ToString.Trim.Replace("'", "''") & "',"
                End If
                System.Windows.Forms.Application.DoEvents()
            Next
            ' Drops the trailing comma before closing the list. The outer Count check guarantees
            ' at least one code.
            sqlKeysForSites = sqlKeysForSites.TrimEnd(", ") & ")"

            'Once we have the id list we compose a new dataset for the sites
            sitesFromWL = PdO.getTableDataList("site", False, sqlKeysForSites)

            'And order the site dataset in a row array with the site in alphabetical order
            siteRowsFromDataSet = sitesFromWL.Tables(0).Select("", "user_tag_ident asc")

            'Finally we can add the watchlists to the treeView in user_tag_ident order
            For Each row As DataRow In siteRowsFromDataSet 'for each site we take it info and we put it first before adding the WL to the tree
                site_node = New TreeNode(row("user_tag_ident").Trim)
                tag_object = New WatchListTreeViewTag With {
                    .row = row,
                    .treetype = selectedTreeItemTypes.OtherSite
                }
                site_node.Tag = tag_object
                site_node.ImageIndex = 0
                site_node.SelectedImageIndex = 0

                'After the site, we get all the WatchLists listed in alphabetically order
                watchlist_rows = copyWatchListsDS.Tables("q_belmemex_watch_list").Select("site_code='" &
                                                                                     row("site_code").ToString.Trim &
                                                                                     "'", "watch_list_name asc")
                For Each watchlist_row In watchlist_rows
                    is_empty = False
                    If cbFilterWL.Checked = True Then
                        If Not watchlist_row("is_empty") = 0 Then
                            is_empty = True
                        Else
                            is_empty = False
                        End If
                    Else
                        is_empty = False
                    End If

                    If (cbFilterWL.Checked = True And is_empty = False) Or cbFilterWL.Checked = False Then

                        'the add the watchlist name to the siteNode
                        tag_object = New WatchListTreeViewTag With {
                            .row = watchlist_row,
                            .treetype = selectedTreeItemTypes.OtherList
                        }
                        watchlist_node = New TreeNode(watchlist_row("watch_list_name").Trim)
                        watchlist_node.Tag = tag_object
                        watchlist_node.ImageIndex = 1
                        watchlist_node.SelectedImageIndex = 1
                        watchlist_node.ToolTipText = "."
                        site_node.Nodes.Add(watchlist_node)
                    End If
                Next
                ' A site node is added only if a list survived the filter, so sites whose shared
                ' lists are all empty vanish while filtering. Shared site nodes sit at the root,
                ' after MyList.
                If site_node.Nodes.Count > 0 Then
                    TreeViewLeft.Nodes.Add(site_node)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' the treeView is clicked but the new node is not set yet. All selections which need to be done
    ''' before switching the node comes here.
    ''' Saves the filtered data in the DS and current changes of the FP.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub treeviewBeforeItemSelected()
        Try
            ' wait pointer    
            Cursor.Current = Cursors.WaitCursor

            ' The tag is that of the node being left. Only list nodes clear the grid; site and
            ' folder nodes change nothing here.
            Select Case _wlActiveTreeViewTag.treetype
                Case selectedTreeItemTypes.MyList, selectedTreeItemTypes.OtherList

                    ' This flag stays set after this method; it marks that the grid contents are
                    ' being replaced.
                    _isFPlistChanging = True

                    _sheetView.DataSource = Nothing
                    _sheetView.Rows.Count = 0
                    ' Tables("item") returns Nothing when the table is missing, so an unloaded
                    ' dataset is skipped.
                    If _selectedWatchlistItemsDS.Tables("item") Is Nothing = False Then
                        _selectedWatchlistItemsDS.Tables("item").Rows.Clear()
                    End If

            End Select
        Catch ex As Exception

        Finally
            ' This runs on every path. It resets the pointer to Default, not AppStarting, and
            ' clears _runningActivity even after an error.
            Cursor = Cursors.Default    ' normal pointer
            _runningActivity = False
        End Try

    End Sub

    Private Sub UpdateAssetCount()
        ' Counts sheet rows, so it shows 0 right after the grid is cleared.
        LabelAssetCount.Text = MultiLang.TranslateFormat("{0} Assets", _sheetView.Rows.Count)
    End Sub


End Class
End Namespace
