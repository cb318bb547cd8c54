' Keeps the site navigator's asset list spreadsheet and the application's active-selection state
' in step. The Spread control's selection-changing and selection-changed handlers allow a
' selection to hold either one segment row or any number of asset rows. They then pass the
' selected cell ranges to the segment or asset update routines. Those routines read each row's
' TagDataTreeList from the tag column. They either fill the single-selection fields on
' UI.activeSelection and ActiveAsset, or build a multi-selection DataSet that
' UpdateMultiSelectDataSet copies into UI.activeSelection before raising an asset selection
' notification. Drag events only switch between single and multi mode based on the selection
' count.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator : Inherits BelmemexForm

    ''' <summary>
    ''' Publishes a filled multi-selection DataSet as the UI's active selection. It warns and does
    ''' nothing when the asset list has no selection.
    ''' </summary>
    Private Sub UpdateMultiSelectDataSet(multi_asset_dataset As DataSet)
        Try
            If _ssAssetList.SelectionCount < 1 Then
                MessageBox.Show(MultiLang.Translate("No assets selected from the ListView to save to UI."), MultiLang.Translate("ListView Selected Item Error"), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' This copy and clear are replaced on the next line by a copy of the argument, so only
            ' the argument's rows reach the UI.
            _dsMultiSelect = UI.activeSelection.UIMultiSelectionDataSet.copy()
            _dsMultiSelect.Tables(0).Clear()
            ' The UI is given its own copy, so clearing the argument and _dsUpdateUIMultiselect
            ' afterwards leaves the published selection intact.
            _dsMultiSelect = multi_asset_dataset.Copy()
            UI.activeSelection.UIMultiSelectionDataSet = _dsMultiSelect
            UI.activeSelection.UIMultiSelectionDataSet.AcceptChanges()
            UI.activeSelection.setMultiSelectMode()
            UI.activeSelection.nodeType = "asset"
            UI.AssetSelectionNotification()
            ' The caller passes _dsUpdateUIMultiselect itself, so both clears empty the working
            ' buffer that the next multi-selection rebuilds from scratch.
            multi_asset_dataset.Tables(0).Clear()
            _dsUpdateUIMultiselect.Tables(0).Clear()
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' After a drag-fill the selection mode is recomputed from the new selection count.
    ''' </summary>
    Private Sub fpsSegmentsAndAssets_Event_DragFill(ByVal sender As Object, ByVal e As DragFillBlockEventArgs)
        Try
            updateActiveDataBasedOnItemsDragged()
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub fpsSegmentsAndAssets_Event_DragDropBlock(ByVal sender As Object, ByVal e As DragDropBlockEventArgs)
        Try
            updateActiveDataBasedOnItemsDragged()
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Starts a drag of the current asset list selection, carrying only the marker string
    ''' "assetlist". The drop target is expected to read the actual rows from the active selection.
    ''' </summary>
    Private Sub ButtonDragSelectedItems_MouseDown(sender As Object, e As MouseEventArgs)
        Try
            If _ssAssetList.SelectionCount > 0 Then
                ButtonDragSelectedItems.BackColor = Color.WhiteSmoke
                ' DoDragDrop does not return until the drag ends, so the cursor is reset only
                ' after the drop finishes.
                ButtonDragSelectedItems.DoDragDrop("assetlist", DragDropEffects.All)
                ButtonDragSelectedItems.Cursor = Cursors.Arrow
            End If
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs before the Spread control changes the selection. It blocks mixing asset and segment
    ''' rows and limits a segment to a single-row selection.
    ''' </summary>
    Private Sub fpsSegmentsAndAssets_Event_SelectionChanging(sender As Object, e As SelectionChangingEventArgs)
        Try
            Dim selections = _ssAssetList.GetSelections()
            If selections.Length = 0 Then
                Exit Sub
            End If
            ' The item type of the first existing selection is compared with the type of the row
            ' the user is moving to.
            Dim current_tag = getActiveTagFromRow(selections(0).Row)
            Dim selected_tag = getActiveTagFromRow(e.CurrentRow)

            ' When there is no tag on either row, for example an index past the last row, the
            ' change is allowed unchanged.
            If current_tag Is Nothing Or selected_tag Is Nothing Then Exit Sub
            ' Extending an asset selection onto a segment row, or the reverse, is cancelled
            ' outright.
            If current_tag.itemtype <> selected_tag.itemtype Then
                e.Cancel = True
            ElseIf selected_tag.itemtype = TagDataTreeList.itemTypes.segment Then
                e.Cancel = True
                clearAssetListSelection()
                selectAssetsInList(e.CurrentRow, 1)
                updateSelectionCount()
            End If

        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    Private Sub ButtonSelectAll_Click(sender As Object, e As EventArgs)
        selectAllInAssetList()
    End Sub

    ''' <summary>
    ''' Runs after the selection settles. It removes segment rows from multi-row selections, then
    ''' updates the active data from whatever remains.
    ''' </summary>
    Private Sub fpsSegmentsAndAssets_Event_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            Dim cell_ranges = _ssAssetList.GetSelections()
            ' Only selections covering more than one row are filtered. Example: one range with
            ' Row=3 and RowCount=4 checks rows 3 to 6 and removes any segment rows among them.
            If cell_ranges.Length > 1 OrElse (cell_ranges.Length = 1 AndAlso cell_ranges(0).RowCount > 1) Then
                Dim current_tag As TagDataTreeList
                Dim i As Integer
                For Each cell_range In cell_ranges
                    For i = 0 To cell_range.RowCount - 1
                        current_tag = getActiveTagFromRow(cell_range.Row + i)
                        If current_tag.itemtype = TagDataTreeList.itemTypes.segment Then
                            _ssAssetList.RemoveSelection(cell_range.Row + i, -1, 1, _ssAssetList.ColumnCount)
                        End If
                    Next
                Next
            End If
            ' The selections are read again because the removals above may have split or emptied
            ' the ranges.
            cell_ranges = _ssAssetList.GetSelections()
            ' An empty selection goes through the asset routine's empty branch, which resets to
            ' single-select mode and clears the active asset.
            If cell_ranges.Length = 0 Then
                updateActiveDataBasedOnSelectedAsset(cell_ranges)
                updateSelectionCount()
                UI.updateMenuItems()
                Exit Sub
            End If
            ' Only the first row's type decides the branch. The filtering above means a multi-row
            ' selection here contains only assets.
            Dim current_asset_tag As TagDataTreeList = getActiveTagFromRow(cell_ranges(0).Row)
            Select Case current_asset_tag.itemtype
                Case TagDataTreeList.itemTypes.asset
                    updateActiveDataBasedOnSelectedAsset(cell_ranges)
                Case TagDataTreeList.itemTypes.segment
                    updateActiveDataBasedOnSelectedSegment(cell_ranges)
            End Select
            updateSelectionCount()
            UI.updateMenuItems()
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sums the row counts of all selected ranges into the label. Example: ranges of 3 rows and 2
    ''' rows show "5 Selected".
    ''' </summary>
    Private Sub updateSelectionCount()
        Try
            Dim cell_ranges = _ssAssetList.GetSelections()
            Dim cell_range As CellRange
            Dim selected_count As Short = 0
            If cell_ranges.Length > 0 Then
                For Each cell_range In cell_ranges
                    selected_count += cell_range.RowCount
                Next
            End If
            LabelSelectedCount.Text = MultiLang.TranslateFormat("{0} Selected", selected_count)
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Clears both the sheet's selection and its selection model, then refreshes the count label to
    ''' 0.
    ''' </summary>
    Private Sub clearAssetListSelection()
        _ssAssetList.ClearSelection()
        _ssAssetList.Models.Selection.ClearSelection()
        updateSelectionCount()
    End Sub
    ''' <summary>
    ''' Adds a selection block without clearing the existing one. The -1 defaults follow the Spread
    ''' convention of spanning every column.
    ''' </summary>
    Private Sub selectAssetsInList(row_selection_start_index As Integer, amount_of_rows_to_select As Integer, Optional column As Integer = -1, Optional column_count As Integer = -1)
        _ssAssetList.AddSelection(row_selection_start_index, column, amount_of_rows_to_select, column_count)
    End Sub

    ''' <summary>
    ''' Only the selection mode and node type change here. The active asset data is not rebuilt from
    ''' the dragged rows.
    ''' </summary>
    Private Sub updateActiveDataBasedOnItemsDragged()
        ' Sets single or multi select mode in the UI depending on the number of selected items
        Try
            Dim selectCount = _ssAssetList.SelectionCount
            Select Case selectCount
                Case 0
                    UI.activeSelection.setSingleSelectMode()
                    ActiveAsset.asset_org_site = Nothing
                Case 1
                    UI.activeSelection.setSingleSelectMode()
                    UI.activeSelection.nodeType = "asset"
                Case Is > 1
                    UI.activeSelection.setMultiSelectMode()
                    UI.activeSelection.nodeType = "asset"
            End Select
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Selects only the first contiguous run of rows whose item-type cell text is "2", not every
    ''' row in the list.
    ''' </summary>
    Private Sub selectAllInAssetList()
        Try
            Dim selected_begin_index As Short = -1
            Dim selected_slice_amount As Short = -1
            Dim i As Short
            ' The loop stops at the first non-matching row after the run starts, leaving i one
            ' past the run's end.
            For i = 0 To _ssAssetList.RowCount - 1
                If _ssAssetList.Cells(i, _colItemType).Text = "2" Then
                    If selected_begin_index = -1 Then
                        selected_begin_index = i
                    End If
                Else
                    If selected_begin_index <> -1 Then
                        Exit For
                    End If
                End If
            Next
            If selected_begin_index = -1 Then Exit Sub
            ' Example: rows 2 to 5 match and row 6 does not, so i=6 and the amount is 6-2=4. If
            ' the run reaches the last row, i ends at RowCount.
            If selected_slice_amount = -1 Then selected_slice_amount = i - selected_begin_index
            clearAssetListSelection()
            selectAssetsInList(selected_begin_index, selected_slice_amount)
            updateActiveDataBasedOnSelectedAsset(_ssAssetList.GetSelections())
            updateSelectionCount()
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Makes a single selected segment row the active segment, or clears the segment state when the
    ''' selection is empty. Multi-row input changes nothing.
    ''' </summary>
    Private Sub updateActiveDataBasedOnSelectedSegment(cell_range_array As CellRange())
        Try
            ' The non-short-circuit And evaluates cell_range_array(0) even when the array is
            ' empty.
            If cell_range_array.Length <= 1 And cell_range_array(0).RowCount = 0 Then
                UI.activeSelection.setSingleSelectMode()
                ActiveAsset.asset_org_site = Nothing
                UI.activeSelection.segment.segment_uuid() = Nothing
                UI.activeSelection.segment.segment_site() = Nothing
                _activeTag = Nothing
                clearAssetListSelection()
            ElseIf cell_range_array.Length = 1 And cell_range_array(0).RowCount = 1 Then
                _activeTag = getActiveTagFromRow(cell_range_array(0).Row)
                UI.activeSelection.setSingleSelectMode()
                ActiveAsset.asset_org_site = Nothing
                UI.activeSelection.segment.segment_site() = _activeTag.segment_site
                UI.activeSelection.segment.segment_uuid() = _activeTag.segment_uuid
                UI.activeSelection.segment.name() = _activeTag.segment_name
                UI.activeSelection.nodeType = "segment"
                UI.activeSelection.segment.sg_db_site = _activeTag.sg_db_site
                UI.activeSelection.segment.sg_db_id = _activeTag.sg_db_id
                UI.activeSelection.segment.sg_type_code = _activeTag.sg_type_code
                UI.activeSelection.Site.targetSegmentSite = _activeTag.segment_site
                UI.activeSelection.Site.targetSegmentUUID = _activeTag.segment_uuid
                ' The location bar is reset before SegmentChange notifies other forms, so they see
                ' the new segment state.
                setLocationBar(OptionsLocationBar.UseString, "")
                _assetInterface.SegmentChange(tree_form_type.frmSiteNavigator, "")
            End If
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub


    ''' <summary>
    ''' Handles three cases: an empty selection clears the active asset; a single row becomes the
    ''' active asset after a database check; several rows are packed into the multi-selection
    ''' DataSet.
    ''' </summary>
    Private Sub updateActiveDataBasedOnSelectedAsset(cell_range_array As CellRange())
        Try
            If cell_range_array.Length = 0 OrElse (cell_range_array.Length = 1 AndAlso cell_range_array(0).RowCount = 0) Then
                UI.activeSelection.setSingleSelectMode()
                ActiveAsset.asset_org_site = Nothing
                ActiveAsset.asset_UUID = Nothing
                clearAssetListSelection()
            ElseIf cell_range_array.Length = 1 And cell_range_array(0).RowCount = 1 Then
                UI.activeSelection.setSingleSelectMode()
                _activeTag = getActiveTagFromRow(cell_range_array(0).Row)
                _assetInterface.updateAssetActiveSelections(_activeTag.asset_org_site, _activeTag.asset_UUID, True, tree_form_type.frmSiteNavigator, TreeViewSegment.SelectedNode.FullPath, TreeViewRS.SelectedNode.FullPath)
                Try
                    If clsFormRef.FormWatchList IsNot Nothing Then
                    End If
                Catch ex As System.Exception
                    Debug.DisplayError(ex, "")
                End Try
                ' The site and UUID are read back from ActiveAsset after
                ' updateAssetActiveSelections, not taken from the tag directly.
                Dim currentSite As String = ActiveAsset.asset_org_site
                Dim currentUUID As String = ActiveAsset.asset_UUID
                Try

                    ' If either value is missing, the user is warned and the site is reloaded
                    ' around the tag's asset instead of announcing an asset change.
                    If currentUUID Is Nothing Or currentSite Is Nothing Then
                        Try

                            MessageBox.Show(MultiLang.Translate("Error with selecting asset."), MultiLang.Translate("Select Asset"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            refreshSite(_activeTag.asset_org_site, _activeTag.asset_UUID)
                        Catch ex As Exception
                            Debug.DisplayError(ex, "")
                        End Try

                        Exit Sub
                    End If

                    ' AssetChange is raised only when the database still reports the asset. A
                    ' count of 0 reloads the site instead.
                    Dim AssetCount As Integer = PdO.getAssetCount(currentSite, currentUUID)
                    If AssetCount > 0 Then
                        _assetInterface.AssetChange(tree_form_type.frmSiteNavigator)
                    Else
                        refreshSite(_activeTag.asset_org_site, _activeTag.asset_UUID)
                    End If
                Catch ex As Exception
                    ' Any failure during the check also falls back to reloading the site for the
                    ' tag's asset.
                    Debug.DisplayError(ex, "")
                    refreshSite(_activeTag.asset_org_site, _activeTag.asset_UUID)

                End Try
            Else
                ' Copying the UI's multi-selection DataSet gives the working buffer its structure,
                ' and its rows are then cleared.
                _dsUpdateUIMultiselect = UI.activeSelection.UIMultiSelectionDataSet.copy()
                _dsUpdateUIMultiselect.Tables(0).Clear()
                Dim row_size As Short
                Dim asset_counter As Short
                Dim current_row As DataRow
                For Each cell_range As CellRange In cell_range_array
                    row_size = cell_range.RowCount
                    For asset_counter = 1 To row_size
                        ' The counter runs from 1, so the row index is Row + counter - 1. Example:
                        ' Row=4 with RowCount=3 reads rows 4, 5 and 6.
                        Dim current_tag As TagDataTreeList = getActiveTagFromRow(cell_range.Row + asset_counter - 1)
                        current_row = _dsUpdateUIMultiselect.Tables("item").NewRow()
                        current_row.Item("asset_org_site") = current_tag.asset_org_site
                        current_row.Item("asset_UUID") = current_tag.asset_UUID
                        current_row.Item("name") = current_tag.name
                        current_row.Item("circuit") = current_tag.circuit
                        current_row.Item("lc_user_as_tag") = current_tag.lc_user_as_tag
                        current_row.Item("as_db_site") = current_tag.as_db_site
                        current_row.Item("as_db_id") = current_tag.as_db_id
                        current_row.Item("as_type_code") = current_tag.as_type_code
                        current_row.Item("asset_segmentsite") = current_tag.asset_segmentsite
                        current_row.Item("asset_segment_uuid") = current_tag.asset_segment_uuid
                        current_row.Item("lc_health_level_id") = current_tag.lc_health_level_id
                        current_row.Item("belmemex_health_name") = current_tag.belmemex_health_name
                        current_row.Item("lc_color_code") = current_tag.lc_color_code
                        current_row.Item("lc_aa_tmp_id") = current_tag.lc_aa_tmp_id
                        current_row.Item("lc_aa_local_as") = current_tag.lc_aa_local_as
                        current_row.Item("belmemex_as_type_id") = current_tag.belmemex_as_type_id
                        current_row.Item("lc_model_created") = current_tag.lc_model_created
                        _dsUpdateUIMultiselect.Tables("item").Rows.Add(current_row)
                    Next
                Next
                ' UpdateMultiSelectDataSet switches to multi-select mode and empties this buffer
                ' after publishing its copy.
                UpdateMultiSelectDataSet(_dsUpdateUIMultiselect)
            End If
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the TagDataTreeList stored in the row's tag column. An index past the last row
    ''' returns Nothing, and any exception while reading the cell is reported and also returns
    ''' Nothing.
    ''' </summary>
    Private Function getActiveTagFromRow(current_row_index As Short) As TagDataTreeList
        Try
            If current_row_index < _ssAssetList.RowCount Then
                Return CType(_ssAssetList.Cells(current_row_index, _colTag).Value, TagDataTreeList)
            Else
                Return Nothing
            End If
        Catch ex As System.Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try

    End Function

End Class
End Namespace
