' Drives the site navigator's three panes: the site tree, the segment tree and the Spread grid of
' segments and assets. Loading the site tree selects one node, which raises AfterSelect. That
' loads the chosen site's segment tree from the process layer's site layout and calls
' UpdateSelection to refresh the grid, location bar and info panel. The menu handlers show or hide
' panes through the shared _showSites, _showTree and _showList flags, which decide each panel's
' docking and splitters. Sorting the grid's Installed Time column is redirected to its GMT
' companion column, and lastColumnSortedIndex and lastColumnSortedAscending carry the state
' between clicks.
Imports AssetManager.tagDataBLL
Imports belmemex.fp
Imports eacDefinitions
Imports FarPoint.Win.Spread
Imports belmemex.ns
Imports belmemex.zenroLin
Imports belmemex.beltedor
Imports ProcessLayerDef

Imports System.Runtime.CompilerServices

Namespace belmemex.assetmanager

Partial Public Class FormSiteNavigator
    Inherits Global.belmemex.util.BelmemexForm

#Region "Variables"

#End Region

#Region "Controls"
#End Region

    ''' <summary>
    ''' Runs after the grid auto-sorts a column. A sort on Installed Time is replaced by a sort on
    ''' the matching GMT column, and the direction is tracked here rather than taken from
    ''' e.Ascending.
    ''' </summary>
    Private Sub FPSPostColumnSort(sender As Object, e As AutoSortedColumnEventArgs) Handles fpsSegmentsAndAssets.AutoSortedColumn
        Try
            Dim columnID As Integer = 0
            Dim dt As New DataTable
            dt = New DataTable
            ' The companion column is found by label: the visible label plus " GMT". If no label
            ' matches, columnID stays 0 and column 0 is sorted.
            Dim column As String = sender.activesheet.columns(e.Column).Label & " GMT"
            Dim oldColumn As String = ""
            If sender.activesheet.columns(e.Column).Label = Global.belmemex.util.MultiLang.Translate("Installed Time") Then
                ' The direction cycles per column. Say Installed Time is index 3 and was not the
                ' last column sorted: the first click sorts ascending. A second click (same index,
                ' ascending) sorts descending, and a third (same index, descending) sorts
                ' ascending again.
                If e.Column = lastColumnSortedIndex And lastColumnSortedAscending = False Then
                    lastColumnSortedAscending = True
                Else
                    If e.Column = lastColumnSortedIndex Then
                        lastColumnSortedAscending = False
                    Else
                        lastColumnSortedAscending = True
                    End If
                End If
                lastColumnSortedIndex = e.Column
                For Each col As FarPoint.Win.Spread.Column In sender.activesheet.columns
                    If col.Label = column Then
                        columnID = col.Index
                        Exit For
                    End If
                Next

                ' The sort is applied to the GMT column, while lastColumnSortedIndex keeps
                ' pointing at the visible Installed Time column.
                sender.activesheet.autosortcolumn(columnID, lastColumnSortedAscending)
            Else
                ' When the GMT column is the one reported as sorted, the arrow is drawn on the
                ' column recorded in lastColumnSortedIndex instead, using the tracked direction.
                If sender.activesheet.columns(e.Column).Label = Global.belmemex.util.MultiLang.Translate("Installed Time GMT") Then
                    Dim oldSortI As Integer = sender.activesheet.columns(lastColumnSortedIndex).sortIndicator

                    sender.activesheet.columns(lastColumnSortedIndex).ShowSortIndicator = True
                    If lastColumnSortedAscending Then
                        sender.activesheet.columns(lastColumnSortedIndex).sortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                    Else
                        sender.activesheet.columns(lastColumnSortedIndex).sortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Descending
                    End If
                Else
                    ' Any other column keeps the grid's own direction for its arrow.
                    If e.Ascending = True Then
                        sender.activesheet.columns(e.Column).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                    Else
                        sender.activesheet.columns(e.Column).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Descending
                    End If
                    sender.activesheet.columns(e.Column).ShowSortIndicator = True
                    ' Recording this column as last sorted means the next click on Installed Time
                    ' has a different index, so it starts ascending.
                    lastColumnSortedAscending = True
                    lastColumnSortedIndex = e.Column

                End If
            End If


        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try

    End Sub

#Region "Controls available to other classes"
    ''' <summary>
    ''' Moves the navigator to a site, segment or asset. Unless forced, a repeat of the current
    ''' selection returns early. Otherwise it records the new selection, reloads the segment and
    ''' asset grid, sets the location bar and reloads the info panel. A segment_uuid of "0" denotes
    ''' the site level.
    ''' </summary>
    Public Sub UpdateSelection(ByVal item_type_selected As TagDataTreeList.itemTypes, Optional force_the_refresh As Boolean = False, Optional is_site_selected As Boolean = False,
                         Optional site_code As String = "", Optional segment_uuid As String = "0", Optional asset_org_site As String = "0000000000000000", Optional asset_UUID As String = "",
                         Optional site_name As String = "", Optional segment_name As String = "", Optional segment_full_path As String = "", Optional site_full_path As String = "")

        Try

            'Section assumes that the user only selected one item and the call to UpdateSelection defined that selection
            'this is safe to assume because both menu and doubleclick select only one item.
            clearAssetListSelection()

            ' Each early exit requires the same item type as before, so switching between site,
            ' segment and asset views of the same codes still refreshes.
            If Not force_the_refresh Then
                If _currentSiteCode = site_code And item_type_selected = TagDataTreeList.itemTypes.site And _currentItemType = item_type_selected Then
                    Exit Sub
                End If
                If _currentSiteCode = site_code And _currentSegmentUUID = segment_uuid And item_type_selected = TagDataTreeList.itemTypes.segment And _currentItemType = item_type_selected Then
                    Exit Sub
                End If
                ' The same asset under the same site and segment, requested as an asset or with no
                ' type, only reselects it in the list and skips the reload.
                If _currentSiteCode = site_code And _currentSegmentUUID = segment_uuid And _currentAssetOrgSite = asset_org_site And _currentAssetUUID = asset_UUID _
                And ((_currentItemType = item_type_selected And item_type_selected = TagDataTreeList.itemTypes.asset) Or item_type_selected = TagDataTreeList.itemTypes.none) Then
                    _currentItemType = TagDataTreeList.itemTypes.asset
                    selectCurrentAsset()
                    Exit Sub
                End If
            End If

            UpdateCurrentSelectItems(site_code, segment_uuid, asset_UUID, site_name, segment_name, "")
            ' With no type given, the type is inferred. Site level ("0") or no asset UUID gives a
            ' segment, and both a segment and an asset UUID give an asset.
            If item_type_selected = TagDataTreeList.itemTypes.none Then
                If segment_uuid = "0" Then
                    item_type_selected = TagDataTreeList.itemTypes.segment
                Else
                    If asset_UUID = "" Then
                        item_type_selected = TagDataTreeList.itemTypes.segment
                    Else
                        item_type_selected = TagDataTreeList.itemTypes.asset
                    End If

                End If
            End If

            ' _currentItemType is set before the grid loads, and LoadSelectionsInfoPanel reads
            ' this field rather than the parameter.
            _currentItemType = item_type_selected
            ' The grid is redrawn only when filling the dataset reports success.
            If fillSegmentAndAssetListDataset(site_code, segment_uuid) Then
                loadSegmentAndAssetListDataset()
            End If
            ' The path is site path, a backslash, then segment path. A site-only selection
            ' therefore ends with a trailing backslash.
            setLocationBar(OptionsLocationBar.UseString, site_full_path & "\" & segment_full_path)

            LoadSelectionsInfoPanel(site_code, asset_UUID, _currentItemType)

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


#End Region
#Region "Site panel"
    ''' <summary>
    ''' Wires the View menu items to the pane toggles and to select-all in the asset list.
    ''' </summary>
    Private Sub setMenuEvents()
        AddHandler SitesToolStripMenuItem.Click, AddressOf viewSites
        AddHandler FoldersToolStripMenuItem.Click, AddressOf viewSegments
        AddHandler AssetsToolStripMenuItem.Click, AddressOf viewList
        AddHandler SelectAllToolStripMenuItem.Click, AddressOf selectAll

    End Sub
    ''' <summary>
    ''' A menu click passes a sender, and a call with Nothing applies the saved preference instead.
    ''' In both cases _showSites ends up holding the state ToggleSitePanel will flip away from.
    ''' </summary>
    Protected Sub viewSites(sender As Object, e As EventArgs)
        Dim siteSelectionToggleString As String = ""
        If sender IsNot Nothing Then
            _showSites = Not (sender.checked)
        Else
            _showSites = True
            Try
                If UI.SystemPreferences IsNot Nothing Then
                    Dim originalValues As SystemPreferencesDS = UI.SystemPreferences
                    ' The Boolean is stored as the text "True" or "False" for ToggleSitePanel to
                    ' parse. Trace: ShowAllSites 0 gives "True", which sets _showSites True, so
                    ' the panel is hidden. A value of 1 shows it, and any other value leaves "",
                    ' so _showSites stays True and the panel is hidden.
                    Select Case originalValues.SystemPrefs(0).ShowAllSites
                        Case 0
                            siteSelectionToggleString = True
                        Case 1
                            siteSelectionToggleString = False
                    End Select
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "")
            End Try
        End If
        ToggleSitePanel(siteSelectionToggleString)
    End Sub
    Protected Sub viewSegments(sender As Object, e As EventArgs)
        ToggleTreeFolderPanel()
    End Sub
    Protected Sub viewList(sender As Object, e As EventArgs)
        ToggleListViewPanel()
    End Sub
    Protected Sub selectAll(sender As Object, e As EventArgs)
        selectAllInAssetList()
    End Sub
    ''' <summary>
    ''' Rebuilds the site tree from the logon site list, sorted by user_tag_ident. It selects the
    ''' first site, or the one whose site_code matches site_code_to_load. If the list cannot be
    ''' read, a warning is shown and the tree stays empty.
    ''' </summary>
    Public Sub loadTreeWithSites(Optional site_code_to_load As String = "")
        Dim thisSite As DataRow
        Dim aNode As TreeNode
        Dim oSites As DataSet = Nothing
        Dim oTreeRSNodeData As TreeRSNodeTagData
        Dim foundSiteToLoad As Boolean = False

        TreeViewRS.Nodes.Clear()
        Try
            oSites = UI.activeSelection.belmemexLogonSiteList
        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("Could not gather site information - ") & ex.ToString, Global.belmemex.util.MultiLang.Translate("Error getting sites"),
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End Try
        Try
            Dim sites = oSites.Tables(0).Select("", "user_tag_ident ASC")
            For Each thisSite In sites
                ' Each node is labelled with the site's user_tag_ident, and its tag carries the
                ' site code that later loads the segments.
                aNode = New TreeNode(CType(thisSite("user_tag_ident"), String))
                aNode.ImageIndex = 0
                aNode.SelectedImageIndex = 0
                oTreeRSNodeData = New TreeRSNodeTagData()
                oTreeRSNodeData.nodeType = "site"
                oTreeRSNodeData.name = CType(thisSite("user_tag_ident"), String)
                oTreeRSNodeData.siteCode = CType(thisSite("site_code"), String)
                ' Site nodes use Id "0", the same value used elsewhere for the site level.
                oTreeRSNodeData.Id = "0"
                aNode.Tag = oTreeRSNodeData
                TreeViewRS.Nodes.Add(aNode)
                ' Only the first match is selected. Setting SelectedNode raises AfterSelect, which
                ' loads that site's segments while this loop is still adding nodes.
                If Not foundSiteToLoad Then
                    If site_code_to_load = "" Then
                        foundSiteToLoad = True
                        TreeViewRS.SelectedNode = aNode
                    ElseIf site_code_to_load = thisSite("site_code") Then
                        foundSiteToLoad = True
                        TreeViewRS.SelectedNode = aNode
                    End If
                End If
                aNode.Expand()
            Next

        Catch ex As Exception
            MessageBox.Show(Global.belmemex.util.MultiLang.Translate("There was an error in loading the tree with sites"), Global.belmemex.util.MultiLang.Translate("Loading Tree"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Flips the site panel. A non-empty argument first overrides _showSites as the current state,
    ''' so "True" hides the panel and "False" shows it.
    ''' </summary>
    Private Sub ToggleSitePanel(Optional ByVal site_toggle_pref As String = "")
        If site_toggle_pref IsNot "" Then
            _showSites = Convert.ToBoolean(site_toggle_pref)
        End If
        If _showSites Then
            PanelSites.Visible = False
            Splitter1.Visible = False
            ' Splitter2 is shared with the list pane, so it stays visible while the tree pane is
            ' shown.
            If Not _showTree Then
                Splitter2.Visible = False
            End If
            _showSites = False
            SitesToolStripMenuItem.Checked = False
        Else

            PanelSites.Visible = True
            ' The site panel docks left next to the tree or list when either is visible. Otherwise
            ' it fills the form alone.
            If _showTree Then
                Splitter1.Visible = True
                PanelSites.Dock = DockStyle.Left
            ElseIf _showList Then
                Splitter2.Visible = True
                PanelSites.Dock = DockStyle.Left
            Else
                PanelSites.Dock = DockStyle.Fill
            End If
            _showSites = True
            SitesToolStripMenuItem.Checked = True
        End If

    End Sub
    Private Sub TreeViewRS_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewRS.AfterSelect
        loadSelectedSiteSegments()
    End Sub
    ''' <summary>
    ''' Acts only on nodes tagged "site". Other node types leave the segment tree and grid
    ''' unchanged.
    ''' </summary>
    Private Sub loadSelectedSiteSegments()
        Dim oTreeRSNodeData As TreeRSNodeTagData
        oTreeRSNodeData = TreeViewRS.SelectedNode.Tag
        Select Case oTreeRSNodeData.nodeType
            Case "site"
                loadSegmentTree(oTreeRSNodeData.siteCode)
                ' The integer 0 becomes segment_uuid "0", so the grid opens at the site level with
                ' the site name as both name and path.
                UpdateSelection(TagDataTreeList.itemTypes.segment, False, False, oTreeRSNodeData.siteCode, 0, site_name:=oTreeRSNodeData.name, site_full_path:=oTreeRSNodeData.name)

                If _updateOtherForms Then
                    UpdateSiteActiveSelections(oTreeRSNodeData.siteCode)
                End If
        End Select
    End Sub

#End Region
#Region "Segment Panel"
    ''' <summary>
    ''' Flips the segment tree pane, redocking the site panel and choosing a splitter by which other
    ''' panes are visible.
    ''' </summary>
    Private Sub ToggleTreeFolderPanel()
        If _showTree Then
            PanelTree.Visible = False
            If _showList And _showSites Then
                Splitter1.Visible = False
            ElseIf _showSites Then
                Splitter1.Visible = False
                PanelSites.Dock = DockStyle.Fill
            ElseIf _showList Then
                Splitter2.Visible = False
            End If
            _showTree = False
        Else
            PanelTree.Visible = True
            If _showList And _showSites Then
                Splitter1.Visible = True
                PanelTree.Dock = DockStyle.Left
            ElseIf _showSites Then
                Splitter1.Visible = True
                PanelSites.Dock = DockStyle.Left
                PanelTree.Dock = DockStyle.Fill
            ElseIf _showList Then
                Splitter2.Visible = True
                PanelTree.Dock = DockStyle.Left
            Else
                PanelTree.Dock = DockStyle.Fill
            End If
            _showTree = True
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the segment tree for a site from the process layer component, reached through late
    ''' binding.
    ''' </summary>
    Private Sub loadSegmentTree(ByVal site_code As String)
        Try
            TreeViewSegment.Nodes.Clear()
            Debug.WriteLine("getting process layer in SITENAV")
            Dim pl As Object = UI.getComponentRef("ProcessLayer")

            Dim result = Nothing
            Dim count As Integer = 0
            ' The site layout is fetched at most four times. A thrown error or a Nothing result
            ' triggers another try, and the loop stops at the first non-Nothing layout.
            While result Is Nothing AndAlso count < 4
                Try
                    Debug.WriteLine("retrieved PL in SITENAV")
                    result = pl.SiteLayout
                    Dim pli As Object = pl.SiteLayout_interface
                    Debug.WriteLine("mfinished referencing PL obj")
                    result = pli.getSiteLayout(site_code)
                    Debug.WriteLine("returned from sucessful PL call")
                    count += 1
                Catch ex As Exception
                    Debug.WriteLine("failed to retrieve PL" + ex.ToString)
                    result = Nothing
                    count += 1
                End Try
            End While
            ' If all four tries fail, result is Nothing. The late-bound read of its segments then
            ' throws, and the outer handler displays the error.
            loadVirtualSegmentsChildren(site_code, TreeViewSegment, False, result)
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds, under selected_node, every segment whose SegmentUUID equals segment_uuid. It then
    ''' recurses with each added segment's oChildLink UUID, following the links down level by level
    ''' until a lookup finds no match.
    ''' </summary>
    Private Sub loadAllSegmentsChildrenNodes(ByVal site_code As String, ByVal segment_uuid As String, ByVal selected_node As TreeNode, ByVal is_expanded As Boolean, ByVal site_info As Object)
        Cursor.Current = Cursors.WaitCursor

        Dim childSegments As IEnumerable(Of Object) = site_info.oSegment
        ' Segments sharing a UUID each get their own node under the same parent.
        Dim oStoreTheChosenSeg = (From s In childSegments Where s.SegmentUUID = segment_uuid).ToList
        For Each child In oStoreTheChosenSeg
            If child.SegmentUUID = segment_uuid Then
                loadAllSegmentsChildrenNodes(site_code, child.oChildLink.SegmentUUID, addSegmentChildNode(child, selected_node), is_expanded, site_info)
            End If
        Next
        ' Each nested call sets AppStarting on exit, and the top-level caller then resets the
        ' cursor to Default.
        Cursor.Current = Cursors.AppStarting
    End Sub
    ''' <summary>
    ''' Virtual segments (isVirtualSegment "1") become the top-level nodes. For example, virtual V
    ''' linking to A, which links to B, gives the tree V &gt; A &gt; B.
    ''' </summary>
    Private Sub loadVirtualSegmentsChildren(ByVal site_code As String, ByVal tree_view As TreeView, ByVal is_expanded As Boolean, ByVal site_info As Object)
        Cursor.Current = Cursors.WaitCursor
        For Each child In site_info.oSegment
            If child.isVirtualSegment = "1" Then
                loadAllSegmentsChildrenNodes(site_code, child.oChildLink.SegmentUUID, addSegmentNode(child, tree_view), is_expanded, site_info)
            End If
        Next
        Cursor.Current = Cursors.Default
    End Sub
#End Region


End Class

End Namespace
