' Handles the watch list form's spreadsheet grid, left tree view, menu and refresh flow. Sorting
' any of the three date columns is redirected to its matching " GMT" column, and the direction is
' remembered in _lastColumnSortedIndex and _lastColumnSortedAscending so the indicator can be
' drawn on the clicked column. Tree selection changes run the form's selection logic, then send
' the chosen site to _assetInterface unless _externalCallMade is set. The refresh paths rebuild
' the form with formInitialize and reload the tree. One of them then selects a site's
' unassigned-assets node and, optionally, an asset row, whose grid row is taken as ordering_seq
' minus one.
Option Strict Off
Option Explicit On

Imports FarPoint.Win.Spread
Imports belmemexVBTypes
Imports belmemexVBTypes.belmemexVB
Imports ZenroLin
Imports FarPoint.Win.Spread.Model
Imports BelteDor
Imports belmemex.util
Namespace belmemex.assetmanager
Partial Public Class FormWatchListLocal
    Inherits Global.belmemex.util.BelmemexForm

#Region "FX"
    ''' <summary>
    ''' Runs after the grid has auto-sorted a column; sender is used late-bound, which Option Strict
    ''' Off permits.
    ''' </summary>
    Private Sub WatchListPostColumnSort(sender As Object, e As AutoSortedColumnEventArgs) Handles fpList.AutoSortedColumn

        ' Stays 0 if no column carries the GMT label, so the re-sort then falls back to the first
        ' column.
        Dim columnIndex As Integer = 0
        ' Label of the matching column, for example "Last MCE Test Date" followed by the
        ' translated " GMT".
        Dim vaColumn As String = sender.activesheet.columns(e.Column).Label & MultiLang.Translate(" GMT")

        If (sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Emax Test Date") Or
            sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last MCE Test Date") Or
            sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Health Level Change")) Then

            ' Toggles direction on repeated clicks of the same date column: the first click on a
            ' new column gives ascending, the second descending, the third ascending again.
            If e.Column = _lastColumnSortedIndex And _lastColumnSortedAscending = False Then
                _lastColumnSortedAscending = True
            ElseIf e.Column = _lastColumnSortedIndex Then
                _lastColumnSortedAscending = False
            Else
                _lastColumnSortedAscending = True
            End If

            _lastColumnSortedIndex = e.Column

            ' Linear search by label text; the first matching column wins.
            For Each sheetColumn As Column In sender.activesheet.columns
                If sheetColumn.Label = vaColumn Then
                    columnIndex = sheetColumn.Index
                    Exit For
                End If
            Next sheetColumn

            ' Sorts by the GMT column instead of the displayed one, using the stored direction
            ' rather than e.Ascending.
            sender.activesheet.autosortcolumn(columnIndex, _lastColumnSortedAscending)

        ElseIf (sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Emax Test Date GMT") Or
            sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last MCE Test Date GMT") Or
            sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Health Level Change") & MultiLang.Translate(" GMT")) Then

            sender.activesheet.columns(_lastColumnSortedIndex).ShowSortIndicator = True
            If _lastColumnSortedAscending Then
                sender.activesheet.columns(_lastColumnSortedIndex).sortIndicator = SortIndicator.Ascending
            Else
                sender.activesheet.columns(_lastColumnSortedIndex).sortIndicator = SortIndicator.Descending
            End If
        Else
            ' Ordinary columns keep the grid's own direction, and this column is recorded as the
            ' last one sorted.
            If e.Ascending Then
                sender.activesheet.columns(e.Column).SortIndicator = SortIndicator.Ascending
            Else
                sender.activesheet.columns(e.Column).SortIndicator = SortIndicator.Descending
            End If
            sender.activesheet.columns(e.Column).ShowSortIndicator = True
            _lastColumnSortedAscending = True
            _lastColumnSortedIndex = e.Column
        End If
    End Sub
#End Region

#Region "Spread Events"

    ''' <summary>
    ''' Target of the File &gt; Refresh menu item built in initMenu.
    ''' </summary>
    Private Sub refresh_Click(sender As System.Object, e As System.EventArgs)
        refresh_WatchList()
    End Sub
#End Region

#Region "Spread Methods"

    ''' <summary>
    ''' Syncs the watch list selection, then the order label, then the selected-asset count.
    ''' </summary>
    Private Sub fpList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        watchList_SelectionChanged()
        FpList_SelectionChanged_UpdateOrderLabel()
        UpdateSelectedAssetCount()
    End Sub

#End Region

#Region "Spread Drag Drop"

    Private Sub fpList_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs)
    End Sub
    Private Sub fpList_DragOver(sender As Object, e As System.Windows.Forms.DragEventArgs)
    End Sub
    ''' <summary>
    ''' Cancels every block drag-and-drop on the grid; row moves are handled by the RowDragMove
    ''' handlers wired in InitAddHandlers.
    ''' </summary>
    Private Sub fpList_DragDropBlock(sender As Object, e As DragDropBlockEventArgs)
        e.Cancel = True
    End Sub
#End Region

    Private Sub btnSelectAllItems_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fpsSegmentsAndAssets_SelectAll()
    End Sub

#Region "TreeView"
    Private Sub treeViewLeft_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim local_wl_site_code As String = ""
        Dim local_wl_site_name As String = ""
        ' While an activity is running, the form's selection update and counts are skipped, but
        ' the site update below still happens.
        If Not _runningActivity Then
            Me.treeviewAfterItemSelected()
            UpdateAssetCount()
            UpdateSelectedAssetCount()
        End If
        With _wlActiveTreeViewTag
            ' Shared lists take the site from the node's data row, while My List uses the form's
            ' own site; any other item type returns without a site update.
            Select Case .treetype
                Case selectedTreeItemTypes.PublicList, selectedTreeItemTypes.UserList
                    local_wl_site_code = .row("site_code")
                    local_wl_site_name = .row("user_tag_ident")
                Case selectedTreeItemTypes.MyList
                    local_wl_site_code = _wlSiteCode
                    local_wl_site_name = _wlSiteName
                Case Else
                    Return
            End Select
        End With
        ' Skipped while _externalCallMade is True.
        If _externalCallMade = False Then
            _assetInterface.updateSiteActiveSelections(local_wl_site_code, local_wl_site_name, True, tree_form_type.none)
        End If
    End Sub

    Private Sub treeViewLeft_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        ' Blocks changing nodes during an activity; treeviewBeforeItemSelected still runs even
        ' when the change is cancelled.
        If _runningActivity Then
            e.Cancel = True
        End If
        treeviewBeforeItemSelected()
    End Sub

#End Region

#Region "Menu"
    ''' <summary>
    ''' Builds a File menu (Refresh, separator, Close) and an Edit menu with Select All Items on
    ''' Ctrl+A, then adds _menuBar to the form.
    ''' </summary>
    Private Sub initMenu()
        Dim menuItem As Windows.Forms.ToolStripMenuItem
        Dim dropDownItems As Windows.Forms.ToolStripItemCollection
        Dim dropDown As Windows.Forms.ToolStripMenuItem

        menuItem = _menuBar.Items.Add("&" & MultiLang.Translate("File"))
        Dim menuCloseInst As New Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Close"), Nothing, AddressOf closeMenu_Click)
        Dim menuRefresh As New Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Refresh"), Nothing, AddressOf refresh_Click)
        With menuItem
            dropDownItems = .DropDownItems
            dropDownItems.Add(menuRefresh)
            dropDownItems.Add(New Windows.Forms.ToolStripSeparator())
            dropDownItems.Add(menuCloseInst)
        End With

        menuItem = _menuBar.Items.Add(MultiLang.Translate("Edit"))
        dropDown = New Windows.Forms.ToolStripMenuItem(MultiLang.Translate("Select All Items"), Nothing, New System.EventHandler(AddressOf btnSelectAllItems_click), (Keys.Control Or Keys.A))
        dropDownItems = menuItem.DropDownItems
        dropDownItems.Add(dropDown)

        Controls.Add(_menuBar)
        Me.MainMenuStrip = _menuBar

        MainMenuStrip = New MenuStrip()
    End Sub

#Region "Events"

    ''' <summary>
    ''' Grid, button, panel and tree events are connected only here, so none of their handlers run
    ''' until this is called.
    ''' </summary>
    Private Sub InitAddHandlers()
        AddHandler fpList.SelectionChanged, New SelectionChangedEventHandler(AddressOf fpList_SelectionChanged)
        AddHandler fpList.DragEnter, New System.Windows.Forms.DragEventHandler(AddressOf fpList_DragEnter)
        AddHandler fpList.DragOver, New System.Windows.Forms.DragEventHandler(AddressOf fpList_DragOver)
        AddHandler fpList.RowDragMove, New FarPoint.Win.Spread.DragMoveEventHandler(AddressOf fpList_RowDragMove)
        AddHandler fpList.RowDragMoveCompleted, New FarPoint.Win.Spread.DragMoveCompletedEventHandler(AddressOf fpList_RowDragMoveCompleted)

        AddHandler ButtonSelectAll.Click, AddressOf btnSelectAll_Click

        AddHandler leftPanelSC.Resize, AddressOf panelLeft_Resize

        AddHandler TreeViewLeft.AfterSelect, AddressOf treeViewLeft_AfterSelect
        AddHandler TreeViewLeft.BeforeSelect, AddressOf treeViewLeft_BeforeSelect
        AddHandler TreeViewLeft.NodeMouseHover, AddressOf Me.TreeViewLeft_NodeMouseHover

    End Sub
#End Region
#End Region

#Region "Agent on Site"
    ''' <summary>
    ''' Drops watch lists whose site_code has no row in the agent-on-site list, and those whose
    ''' rstat_type_code is not 1.
    ''' </summary>
    Private Sub purgeOffSiteWatchLists()
        Dim al_list As New ArrayList
        ' Rows are collected first and removed afterwards, because removing rows from the
        ' collection while it is being enumerated would break the For Each.
        For Each watch_list As DataRow In _localWatchListsListDS.Tables("q_belmemex_watch_list").Rows
            If _agentOnSiteDS.Tables("q_belmemex_agent_on_site_list").Select("site_code='" & watch_list("site_code") & "'").Length = 0 Or
            watch_list("rstat_type_code") <> 1 Then 'site is not in the "online list" and not the local site
                al_list.Add(watch_list)
            End If
        Next
        For index As Integer = 0 To al_list.Count - 1
            _localWatchListsListDS.Tables("q_belmemex_watch_list").Rows.Remove(al_list(index))
        Next
        ' Commits the removals so the data set holds no pending changes.
        _localWatchListsListDS.AcceptChanges()
    End Sub
#End Region

#Region "Refresh"
    ''' <summary>
    ''' Rebuilds form state, repaints, reloads the tree, then reruns the selection logic for
    ''' whatever node is now selected.
    ''' </summary>
    Public Sub refresh_WatchList()
        formInitialize(False)
        Me.Refresh()
        treeView_Load()
        treeviewAfterItemSelected()
    End Sub

    Public Sub refreshAndSelectSiteUnassignedWL(ByVal site_code As String, Optional ByVal asset_uuid As String = "")
        formInitialize(False)
        Me.Refresh()
        treeView_Load()
        Try
            ' Looks for the My List child whose tag row has the given site_code, then for its
            ' child node whose text equals UNASSIGNED_ASSETS.
            For siteIndex As Integer = 0 To _myListTreeNode.Nodes.Count - 1
                Dim siteNode As TreeNode = _myListTreeNode.Nodes(siteIndex)
                Dim nodeSiteCode As String = siteNode.Tag.row.item("site_code")
                If nodeSiteCode = site_code Then
                    For childIndex As Integer = 0 To siteNode.Nodes.Count - 1
                        If siteNode.Nodes(childIndex).Text = UNASSIGNED_ASSETS Then
                            Dim unassignedNode As TreeNode = siteNode.Nodes(childIndex)
                            TreeViewLeft.SelectedNode = unassignedNode
                            treeviewAfterItemSelected()
                            buildAndSetSelectedWatchListAssets()
                            If asset_uuid <> "" Then
                                ' Looks up the asset within that site; the first row by
                                ' ordering_seq is used if there are duplicates.
                                Dim foundRows() As DataRow = _selectedWatchlistItemsDS.Tables(0).Select("asset_org_site='" & site_code & "' and asset_UUID='" & asset_uuid & "'", "ordering_seq asc")
                                If foundRows.Length > 0 Then
                                    Dim orderingSeq As Integer = CInt(foundRows(0)("ordering_seq"))
                                    ' Grid rows are zero-based while ordering_seq starts at 1, so
                                    ' sequence 5 selects row 4; a value outside Short range throws
                                    ' in CShort and ends in the Catch.
                                    Dim rowIndex As Integer = orderingSeq - 1
                                    fpList_SelectionManuallyChange(CShort(rowIndex), 1)
                                End If
                            End If
                            ' Stops after the first matching unassigned node; if no site or node
                            ' matches, the tree simply stays as treeView_Load left it.
                            Return
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid, then reselects ActiveAsset by UUID alone, with no site filter; if the
    ''' asset is gone, nothing is selected.
    ''' </summary>
    Private Sub refreshCurrentSheetView()
        Try
            buildAndSetSelectedWatchListAssets()
            Dim foundRows() As DataRow = _selectedWatchlistItemsDS.Tables(0).Select("asset_UUID='" & ActiveAsset.asset_UUID & "'", "ordering_seq asc")
            If foundRows.Length > 0 Then
                Dim orderingSeq As Integer = CInt(foundRows(0)("ordering_seq"))
                Dim rowIndex As Integer = orderingSeq - 1
                fpList_SelectionManuallyChange(CShort(rowIndex), 1)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Expands each selected range into single row indices; for example, ranges starting at row 2
    ''' with 3 rows and at row 7 with 1 row give 2, 3, 4, 7.
    ''' </summary>
    Private Function getFpListSelectedItemsCurrentRows() As ArrayList
        Try
            If _sheetView.SelectionCount = 0 Then
                ' Callers must handle Nothing, which is returned both when nothing is selected and
                ' when an error occurs.
                Return Nothing
            End If
            Dim selections() As CellRange = _sheetView.GetSelections()
            Dim rowList As New ArrayList
            Dim rangeIndex, rowOffset, currentRow As Short
            For rangeIndex = 0 To CShort(selections.GetUpperBound(0))
                currentRow = CShort(selections(rangeIndex).Row)
                For rowOffset = 0 To CShort(selections(rangeIndex).RowCount - 1)
                    rowList.Add(currentRow)
                    currentRow = CShort(currentRow + 1)
                Next
            Next
            Return rowList
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Sub panelLeft_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A left panel collapsed below 25 pixels is restored to 100 pixels high.
        If leftPanelSC.Height < 25 Then leftPanelSC.Height = 100
        If leftPanelSC.Height < 25 Then leftPanelSC.Height = 25
    End Sub

End Class
End Namespace
