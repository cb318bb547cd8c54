' Builds the item list in the lower spreadsheet from the node selected in the left tree view, and
' keeps the selection count, order label, order panel and form caption in step with it.
' cbFilterClick and treeviewAfterItemSelected both empty the grid and read the node's tag. An id
' of 0 goes through buildDsUnassignedWatchListItems, which collects the site's unlisted assets via
' buildUnassignedWatchListDS and buildItemsSharedDS; any other id goes through
' buildAndSetSelectedWatchListAssets. Both paths write _wlSiteCode, _wlSiteName,
' _wlCreatorAgentUUID and _selectedWatchlistItemsDS, then call
' fillWatchListDSWithSelectedWatchListAssets and loadSpreadWithSelectedWatchlistAssets. The
' summary, focus, order panel and caption are refreshed afterwards.
Imports System.Data.SqlClient
Imports eaCollectLib
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util
Imports ZenroLin
Namespace belmemex.assetmanager
    Partial Public Class FormWatchListLocal
        Inherits BelmemexForm

        ''' <summary>
        ''' Set from the active agent when the unlisted assets are shown, or from the list's
        ''' belmemex_agent_uuid when a saved list is loaded.
        ''' </summary>
        Private _wlCreatorAgentUUID As String
        ''' <summary>
        ''' Its "item" table is searched by asset_UUID to decide whether a site asset already
        ''' belongs to some watch list. It is read here but never assigned.
        ''' </summary>
        Private _allAssetsAndWatchListIDDS As DataSet
        ''' <summary>
        ''' Assigned only by treeView_VerifyNodeSelection, so the filter checkbox path leaves it
        ''' unchanged.
        ''' </summary>
        Private _activeTreeViewTagDR As DataRow
        ''' <summary>
        ''' Used by every grid routine below without a null check; only listChanged tests it for
        ''' Nothing.
        ''' </summary>
        Private _sheetView As SheetView

        '******************************************************************
        'Spreadsheet routine to update multi-select variables
        Private Sub UpdateSelectedAssetCount()
            ' Any error is swallowed silently, so the label keeps its previous text.
            Try
                Dim selections As CellRange() = _sheetView.GetSelections()
                Dim mScount As Integer = 0
                If selections.Length > 0 Then
                    Dim SelArea As CellRange
                    Dim rowSet As New System.Collections.Generic.HashSet(Of Integer)
                    For Each SelArea In selections
                        ' Each selected row is counted once, even when ranges overlap.
                        For r As Integer = SelArea.Row To SelArea.Row + SelArea.RowCount - 1
                            rowSet.Add(r)
                        Next
                    Next
                    ' Example: ranges covering rows 2-4 and 3-6 give the set {2,3,4,5,6}, so the
                    ' label shows 5 and not 7.
                    mScount = rowSet.Count
                End If

                Me.LabelSelectedCount.Text = MultiLang.TranslateFormat("{0} Selected", mScount)

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Delegates to the select-all routine so the button and any other caller share one code
        ''' path.
        ''' </summary>
        Private Sub btnSelectAll_Click(sender As Object, e As EventArgs)
            fpsSegmentsAndAssets_SelectAll()
        End Sub

        '******************************************************************
        'Spreadsheet routine to select all rows
        Private Sub fpsSegmentsAndAssets_SelectAll()
            'Select all Rows
            Dim OrderSeqMax As Int16 = CType(_sheetView.Rows.Count, Int16)
            ' Clearing first makes the new selection replace the old one instead of adding to it;
            ' the clear also refreshes the count once before the final refresh below.
            ssAssetList_ClearSelection()
            ' Starts at row 0 and spans the grid's full row count; column -1 with count -1 selects
            ' every column.
            _sheetView.AddSelection(0, -1, OrderSeqMax, -1)
            ' The dataset update runs before the label refresh, so both reflect the same full
            ' selection.
            UpdateMultiSelectDataSet()
            UpdateSelectedAssetCount()

        End Sub

        '******************************************************************
        'Spreadsheet routine to clear any selected rows
        Private Sub ssAssetList_ClearSelection()
            _sheetView.ClearSelection()
            _sheetView.Models.Selection.ClearSelection()
            UpdateSelectedAssetCount()
        End Sub

        Private Sub cbFilterClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFilterAssets.CheckedChanged
            Try
                ' Row dragging is offered only while the filter checkbox is unchecked.
                fpList.AllowRowMove = Not cbFilterAssets.Checked ' Note: AllowRowMove doesn't work when datasource is set. 
                Me.Cursor = Cursors.WaitCursor
                ' Flags that a rebuild is in progress; it is cleared after the Try block whatever
                ' happens.
                _runningActivity = True
                ' The grid is emptied before the rebuild, so if an exception occurs below,
                ' no rows from the previous list stay visible.
                _sheetView.DataSource = Nothing
                _sheetView.Rows.Count = 0

                '  Use the selected treeview item to drive the update of the list
                If TreeViewLeft.SelectedNode IsNot Nothing Then
                    ' The cast throws if the tag is not a WatchListTreeViewTag; the Catch below
                    ' reports it.
                    _wlActiveTreeViewTag = CType(TreeViewLeft.SelectedNode.Tag, WatchListTreeViewTag)
                    If _wlActiveTreeViewTag.row IsNot Nothing Then
                        ' An id of 0 stands for the site's assets that are on no watch list.
                        If _wlActiveTreeViewTag.row.Table.Columns.Contains("watch_list_id") Then
                            If _wlActiveTreeViewTag.row("watch_list_id") = 0 Then
                                buildDsUnassignedWatchListItems()
                            Else
                                ' Unlike the tree selection path, this path skips
                                ' treeView_VerifyNodeSelection, so _activeTreeViewTagDR is not
                                ' refreshed here.
                                buildAndSetSelectedWatchListAssets()
                            End If
                        End If
                    End If
                End If
                ' The summary, focus, order panel and caption are refreshed even when no node is
                ' selected or the node has no watch_list_id.
                getRTFSummaryForList(rtfSummary, Nothing)

                fpList.Select()
                ' Called with its default of False, so the unsaved-changes flag is cleared and the
                ' order panel is re-evaluated for the new rows.
                listChanged()
                setFormCaption()
            Catch ex As Exception
                Debug.DisplayError(ex, "WL Filter Change - cbFilterClick")
            End Try
            ' These resets sit after the Try block, so the cursor and activity flag are restored
            ' even when an exception was caught.
            _isFPlistChanging = False
            Me.Cursor = Cursors.Default
            _runningActivity = False
        End Sub

        Private Sub treeviewAfterItemSelected()
            ' Unlike cbFilterClick, the summary, focus and caption are refreshed only when the
            ' node carries a row with a watch_list_id column.
            Try
                Me.Cursor = Cursors.WaitCursor
                _runningActivity = True
                _sheetView.DataSource = Nothing
                _sheetView.Rows.Count = 0
                '  Use the selected treeview item to drive the update of the list
                If TreeViewLeft.SelectedNode IsNot Nothing Then
                    _wlActiveTreeViewTag = CType(TreeViewLeft.SelectedNode.Tag, WatchListTreeViewTag)
                    If _wlActiveTreeViewTag.row IsNot Nothing Then
                        If _wlActiveTreeViewTag.row.Table.Columns.Contains("watch_list_id") Then
                            If _wlActiveTreeViewTag.row("watch_list_id") = 0 Then
                                buildDsUnassignedWatchListItems()

                            Else
                                ' Verification returns False for site, name and other non-list
                                ' nodes, so the grid stays empty for them.
                                If treeView_VerifyNodeSelection() Then buildAndSetSelectedWatchListAssets()

                            End If
                            getRTFSummaryForList(rtfSummary, Nothing)

                            fpList.Select()
                            listChanged()
                            setFormCaption()
                        End If
                    End If
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "WL Tree Selection - treeviewAfterItemSelected")
            End Try
            ' Resets sit after the Try block so they run even when an error was reported.
            _isFPlistChanging = False
            _runningActivity = False
            Me.Cursor = Cursors.Default
        End Sub

        Private Function buildDsUnassignedWatchListItems() As Boolean
            'Set watch list site if not set
            'Creator is the agent_uuid
            If UI.activeSelection.site.site_code = Nothing Then
                Dim siteNode As TreeNode = TreeViewLeft.SelectedNode.Parent
                _wlSiteCode = CType(siteNode.Tag.row.item(0), String)
                _wlSiteName = CType(siteNode.Tag.row.item(6), String)
            Else
                _wlSiteCode = UI.activeSelection.site.site_code
                _wlSiteName = UI.activeSelection.site.site_name
            End If
            ' For unlisted assets, the creator is always the current agent.
            _wlCreatorAgentUUID = UI.activeSelection.Agent.agent_uuid
            '*******************************************************************

            buildUnassignedWatchListDS()
            ' Without an "item" table there are no items to show, so the else branch just empties
            ' the grid.
            If _selectedWatchlistItemsDS.Tables.Contains("item") Then
                If fillWatchListDSWithSelectedWatchListAssets() Then
                    loadSpreadWithSelectedWatchlistAssets()
                End If
            Else
                If _sheetView.Rows.Count > 0 Then
                    _sheetView.RemoveRows(0, _sheetView.Rows.Count)
                End If
            End If
            ' Always returns True; errors surface as exceptions to the caller's Catch.
            Return True
        End Function


        ''' <summary>
        ''' Get the assets of the site that are not in any watch list
        ''' Save these in the watchlist ds to show in the lower spreadsheet
        ''' </summary>
        ''' <returns> Nothing </returns>
        ''' <remarks></remarks>
        Private Function buildUnassignedWatchListDS() As DataSet
            ' Numbers the appended rows from 1 in the order they come back from the site query.
            Dim OrderSeq As Integer = 0
            '  This code will get a dataset of all assets in the selected site
            Dim PDOResult As DataSet = PdO.getSiteAssetAndSegment
            Dim rows() As DataRow = PDOResult.Tables("as_and_sg_child").Select("type='A' and parent_site='" + _wlSiteCode + "'")
            Dim row As DataRow
            For Each row In rows
                'If not in the watchlist dataset add it to the list. 
                If _allAssetsAndWatchListIDDS.Tables("item").Select("asset_UUID='" & row("child_id") & "'").Length = 0 Then
                    Dim l_assetDS = CType(PdO.getAssetsList(row("child_site"), row("child_id")), DataSet)
                    ' The asset is added only when the lookup returns exactly one asset row; zero
                    ' or several rows skip it.
                    If l_assetDS.Tables("asset").Rows.Count = 1 Then
                        'If the dataset has no table yet then create it
                        If _selectedWatchlistItemsDS.Tables.Count = 0 Then
                            buildItemsSharedDS()
                        End If
                        Dim newRow As DataRow = _selectedWatchlistItemsDS.Tables("item").NewRow
                        OrderSeq = OrderSeq + 1
                        Dim OrderSeqString = OrderSeq.ToString
                        ' Pads to four digits so text order matches numeric order: 7 becomes
                        ' "0007" and 12 becomes "0012"; 10000 stays five characters.
                        While OrderSeqString.Length < 4
                            OrderSeqString = "0" & OrderSeqString
                        End While
                        newRow("asset_org_site") = l_assetDS.Tables("asset").Rows(0)("asset_org_site")
                        newRow("asset_UUID") = l_assetDS.Tables("asset").Rows(0)("asset_UUID").ToString
                        newRow("name") = l_assetDS.Tables("asset").Rows(0)("asset_name")
                        newRow("ordering_seq") = OrderSeqString
                        newRow("as_db_site") = l_assetDS.Tables("asset").Rows(0)("as_db_site")
                        newRow("as_db_id") = l_assetDS.Tables("asset").Rows(0)("as_db_id")
                        newRow("as_type_code") = l_assetDS.Tables("asset").Rows(0)("as_type_code")

                        _selectedWatchlistItemsDS.Tables("item").Rows.Add(newRow)

                    End If

                End If
            Next
            ' The result lives in _selectedWatchlistItemsDS; the caller ignores the return value.
            Return Nothing
        End Function


        ''' <summary>
        ''' Plan for 1 item table for the _selectedWatchlistItemsDS dataset
        ''' </summary>
        Public Sub buildItemsSharedDS()
            'Plan for 1 item dataset
            Dim item_shared_DT As New DataTable
            ' "item" is the table name every other routine here looks up. All columns are strings,
            ' and the empty third argument leaves each one a plain, non-computed column.
            item_shared_DT.TableName = "item"
            item_shared_DT.Columns.Add(New DataColumn("asset_org_site", Type.GetType("System.String"), ""))
            item_shared_DT.Columns.Add(New DataColumn("asset_id", Type.GetType("System.String"), ""))
            item_shared_DT.Columns.Add(New DataColumn("asset_UUID", Type.GetType("System.String"), ""))
            item_shared_DT.Columns.Add(New DataColumn("name", Type.GetType("System.String"), ""))
            item_shared_DT.Columns.Add(New DataColumn("ordering_seq", Type.GetType("System.String"), ""))
            item_shared_DT.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
            item_shared_DT.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
            item_shared_DT.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))

            ' Adding a second table named "item" would throw, which is why the only caller checks
            ' that the dataset has no tables first.
            _selectedWatchlistItemsDS.Tables.Add(item_shared_DT)
        End Sub


        Private Sub FpList_SelectionChanged_UpdateOrderLabel()
            ' The label shows a 1-based position only when the selection is a single range of one
            ' row. For example, row index 4 shows "5"; any other selection leaves it blank.
            Try
                Dim mLastCellSelected As CellRange() = _sheetView.GetSelections()
                lblCurrentOrder.Text = ""
                If mLastCellSelected.Length = 1 Then
                    If mLastCellSelected(0).RowCount = 1 Then lblCurrentOrder.Text = mLastCellSelected(0).Row + 1
                End If

            Catch ex As Exception
                Debug.DisplayError(ex, "WL Item Change - FpList_SelectionChanged_UpdateOrderLabel")
            End Try
            ' Runs even after an error, processing pending messages so the label repaints at once.
            Application.DoEvents()
        End Sub

        Private Function treeView_VerifyNodeSelection() As Boolean
            ' Only list nodes pass. A list node without a row is marked Invalid but still returns
            ' True, which sets _activeTreeViewTagDR to Nothing.
            If _wlActiveTreeViewTag.treetype = selectedTreeItemTypes.MyList Or
                _wlActiveTreeViewTag.treetype = selectedTreeItemTypes.OtherList Then
                If _wlActiveTreeViewTag.row Is Nothing Then
                    _wlActiveTreeViewTag.treetype = selectedTreeItemTypes.Invalid
                End If

            Else
                ' Site, name and other nodes clear the site fields and restore the cursor here,
                ' because the callers' own cleanup would otherwise be the only reset.
                _wlSiteCode = ""
                _wlSiteName = ""
                Cursor = Cursors.Default
                _runningActivity = False
                If _wlActiveTreeViewTag.row Is Nothing Then TreeViewLeft.Focus()
                Return False
            End If

            '   Use the selected treeview item to drive the update of the list
            _activeTreeViewTagDR = _wlActiveTreeViewTag.row

            Return True
        End Function


        Private Sub setFormCaption()
            ' The caption is built by walking up the tree. A list node gives "Watch List |
            ' grandparent | parent | node", a site node gives two parts and a name node gives one.
            Dim _headerCaptionText As String = MultiLang.Translate("Watch List | ")

            ' header catption:   where is list located 
            Select Case _wlActiveTreeViewTag.treetype
                Case selectedTreeItemTypes.MyList, selectedTreeItemTypes.OtherList
                    _headerCaptionText += TreeViewLeft.SelectedNode.Parent.Parent.Text & " | " & TreeViewLeft.SelectedNode.Parent.Text & " | " & TreeViewLeft.SelectedNode.Text
                Case selectedTreeItemTypes.MySite, selectedTreeItemTypes.OtherSite
                    _headerCaptionText += TreeViewLeft.SelectedNode.Parent.Text & " | " & TreeViewLeft.SelectedNode.Text
                Case selectedTreeItemTypes.MyName, selectedTreeItemTypes.OtherName
                    _headerCaptionText += TreeViewLeft.SelectedNode.Text
                Case Else
                    '       This will be when All agents, sites and lists are selected
                    _headerCaptionText = MultiLang.Translate("Watch List")
            End Select

            Text = _headerCaptionText
        End Sub

        Public Sub createWLTreeDS(ByRef assetsAndWatchListsDS As DataSet, watchListsListDS As DataSet)
            ' ByRef lets this replace the caller's dataset with a new one, which createWLTreeTable
            ' prepares before any list is added.
            assetsAndWatchListsDS = New DataSet
            createWLTreeTable(assetsAndWatchListsDS)
            For rowCounter As Integer = 0 To watchListsListDS.Tables("q_belmemex_watch_list").Rows.Count - 1
                Dim isShared As Boolean = False
                Dim watchListDS As New DataSet
                Dim watchListDR As DataRow
                watchListDR = watchListsListDS.Tables("q_belmemex_watch_list").Rows(rowCounter)
                ' Each list row is read into its own dataset, which fillWLTreeTable receives along
                ' with the list id and the shared flag.
                readWLDatasetDatatValue(watchListsListDS.Tables("q_belmemex_watch_list").Rows(rowCounter), watchListDS)
                'verify if watch list is shared
                If watchListDR("is_shared") = "true" Or watchListDR("belmemex_agent_uuid").ToString = UI.activeselection.agent.agent_uuid Then
                    isShared = True
                End If
                fillWLTreeTable(assetsAndWatchListsDS, watchListDS, watchListDR("watch_list_id"), isShared)
                watchListDR = Nothing
            Next
        End Sub

        Private Function buildAndSetSelectedWatchListAssets() As Boolean
            Dim WLcreatedDate As String
            ' Rows(0) assumes the id exists. If there is no row, this throws and the caller's
            ' Catch reports it and leaves the grid cleared.
            _selectedWatchListDS = PdO.getWatchList(_wlActiveTreeViewTag.row("watch_list_id"))
            ' Marks the loaded rows as unchanged, so later change tracking starts from the stored
            ' state.
            _selectedWatchListDS.AcceptChanges()

            With _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows(0)
                '    Filling watch list properties in
                WLcreatedDate = .Item("gmt_created")
                _wlSiteCode = .Item("site_code")
                _wlCreatorAgentUUID = .Item("belmemex_agent_uuid").ToString
            End With

            '    Fill site_name for WL ds
            If _wlSiteCode = UI.activeSelection.site.site_code Then
                _wlSiteName = UI.activeSelection.site.site_name
            Else
                Dim siteDS = PdO.getSitesList(_wlSiteCode)
                If siteDS.Tables("site").Rows.Count > 0 Then
                    _wlSiteName = siteDS.Tables("site").Rows(0)("user_tag_ident")
                Else
                    _wlSiteCode = ""
                    _wlSiteName = UNKNOWN
                End If
            End If

            '    fill _selectedWatchlistDS   
            readWLDatasetDatatValue(_selectedWatchListDS.Tables("q_belmemex_watch_list").Rows(0), _selectedWatchlistItemsDS)

            If _selectedWatchlistItemsDS.Tables.Contains("item") Then
                If fillWatchListDSWithSelectedWatchListAssets() Then
                    loadSpreadWithSelectedWatchlistAssets()
                End If

                ' Select All is enabled only when the grid ended up with rows; in the else branch
                ' below its state is left as it was.
                If _sheetView.Rows.Count > 0 Then
                    ButtonSelectAll.Enabled = True
                Else
                    ButtonSelectAll.Enabled = False
                End If
            Else
                '  if the list doesn't contain any items and rows are present in sheetView, remove them
                If _sheetView.Rows.Count > 0 Then
                    _sheetView.RemoveRows(0, _sheetView.Rows.Count)
                End If

            End If
            Return True
        End Function

        Private Function getActiveTagFromRow(current_row_index As Int16) As TagDataTreeList
            ' Returns Nothing for an index at or past the row count and for any exception, such as
            ' a cell value that cannot be cast to TagDataTreeList.
            Try
                If current_row_index < _sheetView.RowCount Then
                    Return CType(_sheetView.Cells(CInt(current_row_index), CInt(_colTag)).Value, TagDataTreeList)
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        Private Sub listChanged(Optional is_changed As Boolean = False)
            ' Records whether the list has unsaved edits; only a True value rebuilds the summary
            ' here.
            _isWLItemsChanged = is_changed
            If is_changed Then getRTFSummaryForList(rtfSummary, Nothing)
            If _sheetView IsNot Nothing Then
                Dim enable As Boolean = (_sheetView.RowCount > 0)
                ' Reordering is allowed only while the grid is sorted ascending on the order
                ' column and has rows, since positions in any other view would not match the
                ' sequence.
                If _colOrderSeq = _colLastSortedColumn And _lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending Then
                    PanelOrder.Enabled = enable
                Else
                    PanelOrder.Enabled = False
                End If
                If Not PanelOrder.Enabled Then
                    ToolTip1.SetToolTip(PanelOrder, MultiLang.Translate("List must be sorted by ascending order"))
                Else
                    ToolTip1.SetToolTip(PanelOrder, "")
                End If

            End If

        End Sub

        '******************************************************************
        'Update the ordering sequence of the items dataset from the spreadsheet
        Private Function Update_OrderSeqInDataset(ByVal watchlist_items_dataset As DataSet) As Boolean
            ' Walks the grid's bound rows, matches each tag's asset_UUID in the item table and
            ' writes OrderSeq as four digits, so 3 becomes "0003".
            Try
                For Each row As DataRow In _sheetView.DataSource.rows
                    Dim tag As TagDataTreeList = row("tag")
                    Dim dr() As DataRow = watchlist_items_dataset.Tables("item").Select("asset_UUID='" & tag.asset_UUID & "'")
                    'update
                    If dr.Length > 0 Then
                        dr(0)("ordering_seq") = Format(row("OrderSeq"), "0000")
                    End If
                Next
                Return True
            Catch ex As Exception
                ' Returns False on any exception; rows already updated before the failure keep
                ' their new values.
                Return False
            End Try
        End Function


    End Class
End Namespace
