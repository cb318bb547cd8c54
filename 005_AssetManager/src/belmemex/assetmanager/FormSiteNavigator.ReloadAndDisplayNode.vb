' Keeps the form's site tree, folder tree and asset grid in step after data changes elsewhere. The
' public entry points usually reload a folder with ReloadFolder and then navigate with
' DisplayNode. DisplayNode selects the site node first, then finds the folder node or asset row,
' and finally sizes the grid and fills the nameplate through LoadSelectionsInfoPanel. The site
' node has to be selected first because FindSegmentInTree reloads the folder tree for whichever
' site is selected. While these selections are made in code, the shared flag _updateOtherForms is
' False, so the helpers that check it do not notify other forms; it is set back to True on both
' the normal path and the error path.
Imports System.Drawing.Printing
Imports System.Linq
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports AssetManager.UIUtilsGen
Imports AssetManager.UserMessageOK
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.tp
Imports belmemex.util
Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits Global.belmemex.util.BelmemexForm

    '-----called from clsUI.getSegmentAndAssettData. tries to find segment node on tree and reselect it
    Public Sub ReloadFolderAndDisplayAsset(ByRef orig_site_code As String, asset_UUID As String,
                                            site_code As String, segment_uuid As String)
        ' The folder is reloaded first so that its child nodes and grid rows reflect the new data
        ' before DisplayNode searches them for the asset.
        Try
            ReloadFolder(site_code, segment_uuid, False)
            ' The three skipped arguments are as_db_site, as_db_id and as_type_code. The asset
            ' UUID becomes node_id, and segment_uuid becomes as_segment_uuid, the folder
            ' DisplayNode selects before it scans the grid rows.
            DisplayNode(site_code, node_type.asset, asset_UUID, orig_site_code, , , , segment_uuid)
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    '-----called from clsUI.getSegmentAndAssettData. tries to find segment node on tree and reselect it
    Public Sub ReloadFolderAndDisplaySegment(site_code As String, segment_uuid As String, parent_segment_uuid As String)
        Try
            ' The parent is reloaded rather than the segment itself, because the segment is one of
            ' the parent's children and must exist in the rebuilt tree before DisplayNode can find
            ' it.
            ReloadFolder(site_code, parent_segment_uuid, False)
            DisplayNode(site_code, node_type.segment, segment_uuid)
            UpdateSelection(TagDataTreeList.itemTypes.segment, False, False, site_code, segment_uuid,
                        "0000000000000000", "", "", "", "", "")

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    '-----reloads getSegmentAndAssetData for current folder and refresh tree/fps
    Public Sub ReloadFolder(site_code As String, segment_uuid As String, Optional is_virtual_folder As Boolean = False)
        Dim new_node As TreeNode

        Try
            new_node = Nothing
            ' A segment_uuid of "0" or a virtual folder means the top level. In that case the
            ' whole folder tree is rebuilt, but only when the site tree's selected node is the
            ' site node for site_code; otherwise nothing is refreshed. Both branches return, so
            ' the single-node path below does not run.
            If segment_uuid = "0" Or is_virtual_folder Then 'refresh full tree by reloading top folder(top level folder)
                Dim selected_node = TreeViewRS.SelectedNode 'get site selected in tree
                Dim tag As TreeRSNodeTagData = selected_node.Tag
                If tag.nodeType = "site" And tag.siteCode = site_code Then 'reload all top folders for current site by reloading segment tree
                    loadSegmentTree(tag.siteCode)
                    UpdateSelection(TagDataTreeList.itemTypes.segment, False, False, tag.siteCode, 0, "0000000000000000", "", "", "", "", "")
                End If
                Return
            Else 'refresh one segment tree node and fps
                ' If the folder is not in the tree (not loaded yet, or belonging to another site),
                ' there is nothing to refresh and the method returns without a message.
                new_node = RecursiveSegmentNodeFind(TreeViewSegment.Nodes, segment_uuid, site_code) 'new node is node to refresh
                If new_node Is Nothing Then Return
            End If

            ' The old children are removed so that loadAllSegmentsChildrenNodes does not add the
            ' reloaded nodes next to stale ones.
            new_node.Nodes.Clear() 'clear folder nodes below the selected one
            Debug.WriteLine("getting process layer in SITENAV 2")
            ' The process layer is held as Object, so its members are resolved at run time. The
            ' layout is first read from SiteLayout, and the inner Try replaces it with
            ' getSiteLayout(site_code) when that call succeeds. A failure there keeps the last
            ' value that was read and only writes to debug output.
            Dim plc As Object = Me.UI.getComponentRef("ProcessLayer")
            Debug.WriteLine("retrieved PL in SITENAV 2")
            Dim layout = plc.SiteLayout
            Try
                Debug.WriteLine("retrieved again PL in SITENAV 2")
                layout = plc.SiteLayout
                Dim PLU = plc.SiteLayout_interface ' make sure this gets evaluated
                Debug.WriteLine("mfinished referencing PL obj")
                layout = PLU.getSiteLayout(site_code)
                Debug.WriteLine("returned from sucessful PL call")
            Catch ex As Exception
                Debug.WriteLine("failed to retrieve PL" + ex.ToString())
            End Try

            loadAllSegmentsChildrenNodes(site_code, segment_uuid, new_node, False, layout)
            ' The paths passed here match what DisplayNode passes for a found folder: the folder
            ' node's full path and the selected site node's full path.
            UpdateSelection(TagDataTreeList.itemTypes.segment, True, False, site_code, segment_uuid, "0000000000000000", "", "", "", new_node.FullPath, TreeViewRS.SelectedNode.FullPath)

        Catch ex As Exception
            Debug.DisplayError(ex)
            ' Any failure in the refresh is shown to the user after it is written to debug output.
            MessageBox.Show(MultiLang.Translate("Error refreshing tree"), MultiLang.Translate("Refresh Folder"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End Try
    End Sub

    ''' <summary>
    ''' Forces the site tree onto the site, reloads the folder tree for that site, and then searches
    ''' it. If the folder is not found, the site node from TreeViewRS is returned instead, so
    ''' callers can receive a node from either tree; on an exception the result is Nothing.
    ''' </summary>
    Private Function FindSegmentInTree(site_code As String, segment_uuid As String) As TreeNode
        Dim new_node As TreeNode

        Try
            Dim site_node As TreeNode = RecursiveSiteNodeFind(TreeViewRS.Nodes, "site", site_code)
            If TreeViewRS.SelectedNode IsNot site_node Then
                TreeViewRS.SelectedNode = site_node
            End If
            ' The site code is read through the late-bound Tag of the node that is now selected.
            loadSegmentTree(TreeViewRS.SelectedNode.Tag.sitecode)

            ' If the first root node in the folder tree belongs to a different site than the one
            ' requested, loadSelectedSiteSegments is called to reload the tree for the selected
            ' site.
            If TreeViewSegment.Nodes.Count > 0 Then
                If (Not TreeViewSegment.Nodes.Item(0).Tag Is Nothing) Then
                    If TreeViewSegment.Nodes.Item(0).Tag.siteCode <> site_node.Tag.siteCode Then
                        loadSelectedSiteSegments() 'reload segment tree if new site selected
                    End If
                End If
            End If
            ' The search also compares site codes, so a folder with the same id under another site
            ' is not matched.
            new_node = RecursiveSegmentNodeFind(TreeViewSegment.Nodes, segment_uuid, site_code)
            If new_node Is Nothing Then
                Return site_node
            Else
                Return new_node
            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Turns any exception into Nothing. Its callers read .Tag on the result straight away.
    ''' </summary>
    Private Function FindSiteInTree(site_code As String) As TreeNode
        Try
            Return RecursiveSiteNodeFind(TreeViewRS.Nodes, "site", site_code)
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Performs a depth-first, pre-order search in which the first match wins. A node whose Tag is
    ''' Nothing is skipped together with its whole subtree, because the recursive call sits inside
    ''' the tag check. For example, with root A holding child B and a search for B's id, A does not
    ''' match, the search recurses into A.Nodes, and B is returned.
    ''' </summary>
    Private Function RecursiveSegmentNodeFind(tree_nodes As TreeNodeCollection, node_id As String,
                                       original_site_code As String) As TreeNode
        Dim tag As TreeSegmentNodeTagData
        Dim child_treenode As TreeNode
        Dim response_treenode As TreeNode = Nothing
        Try
            If tree_nodes Is Nothing Then Return Nothing
            For Each child_treenode In tree_nodes  'Look at child nodes
                tag = child_treenode.Tag  'get info stored in this node
                If Not tag Is Nothing Then
                    ' Uuids compare without case: a new folder's key comes upper case, the tree's ids lower.
                    If String.Equals(tag.Id, node_id, StringComparison.OrdinalIgnoreCase) And tag.siteCode = original_site_code Then
                        response_treenode = child_treenode ' we found it
                    Else 'else look in children nodes
                        response_treenode = RecursiveSegmentNodeFind(child_treenode.Nodes, node_id, original_site_code)
                    End If
                End If
                ' Stopping here matters: without it, the next sibling's search would overwrite a
                ' result that was already found.
                If response_treenode IsNot Nothing Then Exit For
            Next
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return Nothing
        End Try
        Return response_treenode 'function return value (not treenode)
    End Function

    ''' <summary>
    ''' Only the "site" node type produces a result; any other type returns Nothing. Region nodes
    ''' are treated as containers and searched into, while site nodes are matched but never searched
    ''' into.
    ''' </summary>
    Private Function RecursiveSiteNodeFind(tree_nodes As TreeNodeCollection, type_of_node As String,
                                       node_id As String) As TreeNode
        Dim tag As TreeRSNodeTagData
        Dim child_treenode As TreeNode
        Dim response_treenode As TreeNode = Nothing
        Try
            If tree_nodes Is Nothing Then Return Nothing
            Select Case type_of_node
                Case "site"
                    For Each child_treenode In tree_nodes 'Look at child nodes
                        tag = child_treenode.Tag  'get info stored in this node
                        ' For example, with region R holding sites S1 and S2 and a search for S2's
                        ' code, R is recursed into, S1 does not match, and S2 is returned, which
                        ' ends the outer loop.
                        If tag.nodeType = "region" Then 'skip over region nodes in site tree
                            response_treenode = RecursiveSiteNodeFind(child_treenode.Nodes, type_of_node, node_id)
                        ElseIf tag.nodeType = "site" And tag.siteCode = node_id Then
                            response_treenode = child_treenode ' we found it
                        End If
                        If response_treenode IsNot Nothing Then Exit For
                    Next
                Case "region"
                    For Each child_treenode In tree_nodes  'Look at child nodes
                        tag = child_treenode.Tag  'get info stored in this node
                    Next
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex)
            Return Nothing
        End Try
        Return response_treenode 'function return value (not treenode)
    End Function

    ' display node on site and segment tree. displayed in rs tree have siteCode in Tag
    'when displaying user may have selected some other site or region there was an action 
    ' so node on treeview between rs and segmant treeview differ. we display them here.
    ' selecting a tree node will update all selection types, update_selection_interface
    Public Sub DisplayNode(site_code As String, item_type As node_type, Optional node_id As String = "",
        Optional orig_site_code As String = "", Optional as_db_site As String = "", Optional as_db_id As String = "",
        Optional as_type_code As String = "", Optional as_segment_uuid As String = "", Optional update_others_only_at_end As Boolean = True,
        Optional update_info_panel_only As Boolean = False, Optional asset_UUID As String = "")
        ' When update_info_panel_only is True, only the info panel is refreshed and no tree or
        ' grid selection changes. Otherwise the flag is cleared while the selections are made in
        ' code and restored after them, and the catch block also restores it so an error cannot
        ' leave notifications turned off.
        Dim treenode_rs As TreeNode
        Dim new_node As TreeNode
        Dim tag_rs As TreeRSNodeTagData
        Dim flex_row As FarPoint.Win.Spread.Row
        Dim tagX As TagDataTreeList = Nothing

        Try
            If Not update_info_panel_only Then
                _updateOtherForms = False
                treenode_rs = FindSiteInTree(site_code) 'make site node select in rs tree
                tag_rs = treenode_rs.Tag
                If Not treenode_rs.IsSelected Then
                    TreeViewRS.SelectedNode = treenode_rs
                End If

                Select Case item_type
                    Case node_type.site
                        ' Selecting a site resets the folder tree and clears the selection back to
                        ' the top level, using segment id 0 and an empty asset id.
                        loadSegmentTree(tag_rs.sitecode) ' reload segment tree for new segmant selection
                        UpdateSelection(TagDataTreeList.itemTypes.segment, False, False, tag_rs.sitecode, 0, "0000000000000000", "", "", "", "", "")

                        ' Because _updateOtherForms is False here, UpdateSiteActiveSelections only
                        ' refreshes the menus. Other forms learn of the site change through the
                        ' direct SiteChange call below.
                        UpdateSiteActiveSelections(tag_rs.sitecode) '-----enable / disable selection menu item
                        UpdateSelection(TagDataTreeList.itemTypes.segment, False, False, tag_rs.sitecode, 0, "0000000000000000", "", "", "", "", "")
                        _assetInterface.SiteChange(tree_form_type.frmSiteNavigator)

                    Case node_type.segment
                        ' FindSegmentInTree may return the site node instead of a folder node,
                        ' which is why the selection call below checks which tree the node belongs
                        ' to.
                        new_node = FindSegmentInTree(site_code, node_id)
                        If new_node IsNot Nothing Then
                            If Not new_node.IsSelected Then
                                TreeViewSegment.SelectedNode = new_node 'make node in tree treeview selected
                            End If
                        End If
                        ' The folder node found gets its paths, as the folder tree's AfterSelect gives them; the site node or none keeps them empty.
                        Dim found = new_node IsNot Nothing AndAlso new_node.TreeView Is TreeViewSegment
                        UpdateSelection(TagDataTreeList.itemTypes.segment, True, False, site_code, node_id, "0000000000000000", "", "", "", If(found, new_node.FullPath, ""), If(found, TreeViewRS.SelectedNode.FullPath, ""))

                    Case node_type.asset
                        ' The folder that holds the asset is selected first, and then the grid
                        ' rows are scanned. A row must match the asset UUID, the original site and
                        ' the asset item type, so folder rows and the same UUID under another site
                        ' are skipped. The first match is selected alone and scrolled to the top;
                        ' a ShowRow failure is ignored so the selection still stands.
                        new_node = FindSegmentInTree(site_code, as_segment_uuid)
                        If Not new_node.IsSelected Then
                            TreeViewSegment.SelectedNode = new_node 'make site node select in rs tree
                        End If
                        For Each flex_row In _ssAssetList.Rows
                            tagX = getActiveTagFromRow(flex_row.Index)
                            If tagX.asset_UUID = node_id And tagX.asset_org_site = orig_site_code _
                              And tagX.itemtype = TagDataTreeList.itemTypes.asset Then
                                clearAssetListSelection()
                                selectAssetsInList(flex_row.Index, 1, -1, -1)
                                Try
                                    fpsSegmentsAndAssets.ShowRow(0, flex_row.Index, VerticalPosition.Top)
                                Catch ex As Exception
                                End Try
                                Exit For
                            End If
                        Next
                End Select
                _updateOtherForms = True
            End If
            ' The info panel is given orig_site_code rather than site_code, with node_id as the
            ' selected item.
            LoadSelectionsInfoPanel(orig_site_code, node_id, item_type) 'update control info and nameplate
            Return

        Catch ex As Exception
            Debug.DisplayError(ex)
            _updateOtherForms = True
        End Try
    End Sub

    ''' <summary>
    ''' Does the same job as DisplayNode's asset case, but finds the folder from the database
    ''' instead of taking it from the caller. The row match here compares only the UUID and the item
    ''' type, not the site.
    ''' </summary>
    Public Sub SelectAssetByAssetID(site_code As String, asset_UUID As String)
        Dim treenode_rs As TreeNode
        Dim new_node As TreeNode
        Dim tag_rs As TreeRSNodeTagData
        Dim flex_row As FarPoint.Win.Spread.Row
        Dim active_tag As TagDataTreeList
        Dim ds As New DataSet
        Dim uuid_path() As String
        Try
            _updateOtherForms = False
            treenode_rs = FindSiteInTree(site_code) 'make site node select in rs tree
            tag_rs = treenode_rs.Tag
            If Not treenode_rs.IsSelected Then
                TreeViewRS.SelectedNode = treenode_rs
            End If
            ds = PdO.getBelmeMexAssetParentsByAssetList(site_code, asset_UUID)
            ' Only the first row of the first table is used. Its backslash-separated path is split
            ' and the last element is taken as the folder, so "a\b\c" selects folder "c".
            uuid_path = ds.Tables(0).Rows(0)("segment_uuid_path").ToString.Split(New Char() {"\"c})
            new_node = FindSegmentInTree(site_code, uuid_path(uuid_path.Length - 1))
            If Not new_node.IsSelected Then
                TreeViewSegment.SelectedNode = new_node 'make node in tree treeview selected
            End If

            For Each flex_row In _ssAssetList.Rows
                active_tag = getActiveTagFromRow(flex_row.Index)
                If active_tag.asset_UUID = asset_UUID And active_tag.itemtype = TagDataTreeList.itemTypes.asset Then
                    clearAssetListSelection()
                    selectAssetsInList(flex_row.Index, 1, -1, -1)
                    Try
                        fpsSegmentsAndAssets.ShowRow(0, flex_row.Index, VerticalPosition.Top)
                    Catch ex As Exception
                    End Try
                    Exit For
                End If
            Next
            _updateOtherForms = True

        Catch ex As Exception
            Debug.DisplayError(ex)
            _updateOtherForms = True
        End Try
    End Sub

    Private Sub LoadSelectionsInfoPanel(site_code As String, selection_id As String, item_type As node_type)
        Try
            Select Case item_type
                Case node_type.site
                    ' Only assets show the selection panel. The grid then shrinks by the panel's
                    ' width so both fit in PanelFpsControls; for example, a 1000-wide container
                    ' with a 300-wide panel leaves a 700-wide grid.
                    pnlSelectionInfo.Visible = False
                    fpsSegmentsAndAssets.Width = PanelFpsControls.Width
                Case node_type.segment
                    pnlSelectionInfo.Visible = False
                    fpsSegmentsAndAssets.Width = PanelFpsControls.Width
                Case node_type.asset
                    pnlSelectionInfo.Visible = True
                    fpsSegmentsAndAssets.Width = PanelFpsControls.Width - pnlSelectionInfo.Width
                    LoadSelectionInfoPanelForAsset(site_code, selection_id)
                Case Else
                    pnlSelectionInfo.Visible = False
                    fpsSegmentsAndAssets.Width = PanelFpsControls.Width
            End Select

        Catch ex As Exception
            Debug.DisplayError(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Fetches the summary dataset and passes it to the public overload, which callers that already
    ''' hold the dataset can call directly.
    ''' </summary>
    Private Sub LoadSelectionInfoPanelForAsset(site_code As String, selection_id As String)
        Dim ds_AssetsPlot As DataSet = PdO.getBelmeMexAssetSummaryList(site_code, selection_id)
        LoadSelectionInfoPanelForAsset(ds_AssetsPlot, selection_id)

    End Sub
    ''' <summary>
    ''' This overload has no Try, so exceptions go to the caller; LoadSelectionsInfoPanel catches
    ''' them.
    ''' </summary>
    Public Sub LoadSelectionInfoPanelForAsset(asset_summary_dataset As DataSet, selection_id As String)
        Dim nameplate_panel As Panel
        Dim asset_nameplate As Object = Nothing

        nameplate_panel = _previewPane.BuildNameplate(asset_summary_dataset, asset_nameplate)
        ActiveAsset.assetSummaryPanel = asset_nameplate 'store summary panel in active asset tag
        ' The nameplate panel is emptied before the new one is added, so only one nameplate is
        ' shown, and its height is made to match the new one.
        pnlNameplate.Controls.Clear()
        pnlNameplate.Height = nameplate_panel.Height
        pnlNameplate.Controls.Add(nameplate_panel)

        RefreshLastTestTaken(selection_id, asset_summary_dataset, Me.UI)
        SetupTestSetupPanel(asset_summary_dataset)
    End Sub

    ' 1-. tells user interface to update other forms that site selection has changed
    ' 2-. updates user interface menus and toolbar to reflect valid selections (ex enable segment menu item series)
    Private Sub UpdateSiteActiveSelections(site_code As String)
        ' Other forms are told only outside programmatic selection; the menus are refreshed in
        ' every case.
        If _updateOtherForms Then
            _assetInterface.updateSiteActiveSelections(site_code, Nothing, False, tree_form_type.none)
            _assetInterface.SiteChange(tree_form_type.frmSiteNavigator)
        End If

        Me.UI.updateMenuItems() 'set ui available menu selections based on available selections
    End Sub

    Private Sub UpdateSegmentActiveSelections(segment_site As String, segment_uuid As String)
        If _updateOtherForms Then
            _assetInterface.updateSegmentActiveSelections(segment_site, segment_uuid)
            ' The path is made of both trees' paths joined with a backslash; for example, "R\S"
            ' and "F\G" give "R\S\F\G".
            _assetInterface.SegmentChange(tree_form_type.frmSiteNavigator,
                                TreeViewRS.SelectedNode.FullPath + "\" + TreeViewSegment.SelectedNode.FullPath)
        End If

        Me.UI.updateMenuItems()
    End Sub

    '-------called from clsAlarms form when alarm resuolved ( double click). updates asset health row color and image
    Public Sub UpdateAssetHealth(asset_UUID As String, asset_org_site As String, health_name As String,
                                        health_color As String, health_level_id As String)
        Dim flex_row As FarPoint.Win.Spread.Row
        Dim tag As TagDataTreeList
        Try

            ' Only the first asset row with this UUID is updated; the site is not compared.
            For Each flex_row In _ssAssetList.Rows
                tag = getActiveTagFromRow(flex_row.Index)
                If tag.asset_UUID = asset_UUID And tag.itemtype = TagDataTreeList.itemTypes.asset Then
                    tag.ItemImage = getImageForSegmentAndAssetsItem(tag.itemtype, health_level_id)
                    tag.lc_health_level_id = health_level_id
                    With _ssAssetList.Cells(flex_row.Index, _colItemImage)
                        'reset if changing cell type
                        .CellType = New FarPoint.Win.Spread.CellType.GeneralCellType
                        If tag.ItemImage Is Nothing = False Then
                            CType(.CellType, FarPoint.Win.Spread.CellType.GeneralCellType).BackgroundImage = New FarPoint.Win.Picture(tag.ItemImage)
                        End If
                    End With
                    Exit For
                End If
            Next

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    '-----called from clsCreateNewSegment save of new segment / asset assigned to new segment
    Public Sub UpdateAssetName(asset_UUID As String, asset_org_site As String, as_db_site As String,
                   as_db_id As String, as_type_code As String, new_name As String)
        Dim dr() As DataRow
        Try
            ' Single quotes are doubled for the DataTable filter expression. The selected folder
            ' is refreshed, using its own site and id, only when the asset appears in the loaded
            ' asset_on_segment data; new_name is not written anywhere directly.
            dr = _dsAssetsOnSegment.Tables("asset_on_segment").Select("asset_UUID='" + Replace(asset_UUID, "'", "''") + "'")
            If dr.Length > 0 Then 'rerfresh segment if this site contains asset just created
                UpdateSelection(TagDataTreeList.itemTypes.segment, True, False, TreeViewSegment.SelectedNode.Tag.siteCode,
                TreeViewSegment.SelectedNode.Tag.Id, "0000000000000000", "", "", "", "", "")

            End If
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    Public Sub UpdateAssetNamePlate(asset_UUID As String, asset_org_site As String, as_db_site As String,
                    as_db_id As String, as_type_code As String)
        Try
            Dim segment_node = TreeViewSegment.SelectedNode 'get active node by accessing node tag from previously selected user node
            Dim range() As CellRange = _ssAssetList.GetSelections()
            Dim rangecount As Integer = 0
            Dim Rowcount As Integer = 0
            Dim selected_indexes As New ArrayList
            Dim contains_asset As Boolean = False
            Dim active_tag As TagDataTreeList
            ' Collects the tags of every selected row across all ranges; for example, a range with
            ' Row 3 and RowCount 2 covers rows 3 and 4.
            For rangecount = 0 To range.Length - 1
                Dim startRow As Integer = range(rangecount).Row
                Dim endRow As Integer = range(rangecount).Row + range(rangecount).RowCount - 1
                For Rowcount = startRow To endRow
                    active_tag = getActiveTagFromRow(Rowcount)
                    selected_indexes.Add(active_tag)
                    If active_tag.asset_UUID = asset_UUID Then
                        contains_asset = True
                    End If
                Next
            Next
            ' After the refresh, the earlier selection is restored by matching each saved tag's
            ' segment and asset UUIDs against every row, not by the old row indexes.
            If contains_asset Then 'rerfresh segment if this site contains asset just created
                UpdateSelection(TagDataTreeList.itemTypes.segment, True, False, TreeViewSegment.SelectedNode.Tag.siteCode,
                TreeViewSegment.SelectedNode.Tag.Id, "0000000000000000", "", "", "", "", "")
                For rangecount = 0 To selected_indexes.Count - 1
                    For Rowcount = 0 To _ssAssetList.Rows.Count - 1
                        Dim activeTag As TagDataTreeList = _ssAssetList.Cells(Rowcount, _colTag).Value
                        If selected_indexes(rangecount).segment_uuid = activeTag.segment_uuid And selected_indexes(rangecount).asset_UUID = activeTag.asset_UUID Then
                            selectAssetsInList(Rowcount, 1, -1, -1)
                        End If
                    Next
                Next

                ' The nameplate is rebuilt for the changed asset, using its original site.
                LoadSelectionInfoPanelForAsset(asset_org_site, asset_UUID)

            End If

        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
#Region " FORM EVENT HANDLERS  "

    Private Sub FormSiteNavigator_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Try
            ' Activation stores this form in clsFormRef, and Closing clears that reference again.
            clsFormRef.FormSiteNavigator = Me 'set class level reference to this form
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
    Private Sub FormSiteNavigator_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            clsFormRef.FormSiteNavigator = Nothing 'clear class level reference to this form
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub
#End Region

End Class
End Namespace
