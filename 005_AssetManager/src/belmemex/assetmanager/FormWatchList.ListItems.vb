' Adds the current asset selection to the selected watch list, removes selected grid rows from it,
' renumbers what is left, and turns a grid selection into the application's multi-select
' selection. AddListItems works out the site of the selection and checks it against the list's
' site. It then calls the single-asset or the multi-asset adder. Both adders append rows to the
' "item" table of _selectedWatchlistItemsDS with the next ordering_seq, set _selectedWLItemsAdded
' and call WatchList_AddNewItems to refresh the tree. DeleteListItems deletes the rows that match
' the grid selection, renumbers the rest through Update_dsListItemsOrderingSequence, then calls
' WatchList_RemoveItems; UpdateMultiSelectDataSet and loadWatchListXSD stand apart from that flow.
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports Newtonsoft.Json
Imports belmemex.data
Imports belmemex.util
Imports belteDor
Imports zenroLin
Imports ProcessLayerDef
Imports ScottPlot.Drawing.Colormaps
Imports System.Data.SqlClient

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm


    ''' <summary>
    ''' Entry point for adding the current selection to the watch list picked in the left tree; it
    ''' checks that something is selected, that the sites match and that a MyList node is chosen
    ''' before it delegates.
    ''' </summary>
    Public Sub AddListItems()

        Cursor.Current = Cursors.WaitCursor
        ' A selection with no selection mode counts as nothing selected, so the user is only asked
        ' to pick an asset.
        If Me.UI.activeSelection.UISelectionMode Is Nothing Then
            MessageBox.Show(MultiLang.Translate("Please Select an asset."))
        Else
            Dim selectedNodeTag As WatchListTreeViewTag = Nothing
            ' selectedNodeTag stays Nothing when no tree node is selected.
            If TreeViewLeft.SelectedNode IsNot Nothing Then selectedNodeTag = TreeViewLeft.SelectedNode.Tag
            Dim selectedAssetSiteCode As String = ""
            Try
                ' In multi-select mode the site is read from the first selected row only:
                ' asset_segmentsite, or asset_org_site when that column is DBNull. If the table is
                ' missing or empty, the site stays Nothing.
                If Me.UI.activeSelection.isMultiSelectMode Then
                    '--- multi-select mode...
                    selectedAssetSiteCode = Nothing
                    If Me.UI.activeSelection.UIMultiSelectionDataSet IsNot Nothing Then
                        If Me.UI.activeSelection.UIMultiSelectionDataSet.Tables.Contains("item") Then
                            If Me.UI.activeSelection.UIMultiSelectionDataSet.Tables("item").Rows.Count > 0 Then
                                If Me.UI.activeSelection.UIMultiSelectionDataSet.Tables("item").Rows(0).Item("asset_segmentsite") Is DBNull.Value Then
                                    selectedAssetSiteCode = Me.UI.activeSelection.UIMultiSelectionDataSet.Tables("item").Rows(0).Item("asset_org_site")
                                Else
                                    selectedAssetSiteCode = Me.UI.activeSelection.UIMultiSelectionDataSet.Tables("item").Rows(0).Item("asset_segmentsite")
                                End If
                            End If
                        End If
                    End If
                Else
                    ' In single-select mode the site depends on the node type; any node type other
                    ' than these three leaves the site as an empty string.
                    Select Case Me.UI.activeSelection.nodeType.ToString
                        Case "asset"
                            selectedAssetSiteCode = ActiveAsset.asset_segmentsite
                        Case "site"
                            selectedAssetSiteCode = Me.UI.activeSelection.site.site_code
                        Case "segment"
                            selectedAssetSiteCode = Me.UI.activeSelection.segment.segment_site
                    End Select
                End If
                ' The list accepts the selection only when its site matches the selection's site,
                ' or when the list's site code equals BELMEMEX_SITE_CODE, which lets that list take
                ' assets from any site.
                If _selectedWLTreeViewTag.row("site_code") <> selectedAssetSiteCode And _selectedWLTreeViewTag.row("site_code") <> BELMEMEX_SITE_CODE Then
                    MessageBox.Show(MultiLang.TranslateFormat("The item(s) you are trying to add do not belong to the selected list site.{0}Please select an asset from the correct site or choose another list.", Environment.NewLine), MultiLang.Translate("Invalid Site Selection"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
                ' Only a tree node of type MyList accepts new items; any other node type gets a
                ' prompt to pick a watch list.
                If selectedNodeTag.treetype = selectedTreeItemTypes.MyList Then
                    If Me.UI.activeSelection.isMultiSelectMode Then
                        If Not AddMultipleAssetsToList() Then MessageBox.Show(MultiLang.Translate("A failure occurred while adding asset(s) to the list."), MultiLang.Translate("Add assets to list"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ElseIf Me.UI.activeSelection.isSingleSelectMode Then
                        ' A site or segment selection can pass the site check above but is refused
                        ' here, because only an asset node can be added singly.
                        If Not Me.UI.activeSelection.nodeType = "asset" Then
                            MessageBox.Show(MultiLang.Translate("Please Select an Asset."), MultiLang.Translate("Add asset to list"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            If Not AddSingleAssetToList() Then MessageBox.Show(MultiLang.Translate("A failure occurred while adding an asset to the list."), MultiLang.Translate("Add asset to list"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Please Select a WatchList."))
                End If
            Catch ex As Exception
                Debug.DisplayError(ex, "Add Items to Watchlist")
                MessageBox.Show(MultiLang.TranslateFormat("An error occurred while trying to add an asset to the watchlist.{0}Please try again.", Environment.NewLine))
            End Try
        End If

        ' The cursor is set back after the normal path; the early Return on a site mismatch leaves
        ' this method before this line.
        Cursor.Current = Cursors.AppStarting

    End Sub
    ''' <summary>
    ''' Appends every multi-selected asset that is not yet in the list, numbering new rows from the
    ''' current highest ordering_seq. For example, existing items 0001 to 0003 give _orderseq 3, and
    ''' two new assets get 0004 and 0005. It returns False on any exception, and AddListItems then
    ''' shows the failure message.
    ''' </summary>
    Private Function AddMultipleAssetsToList() As Boolean
        Try
            Dim da As DataRow
            'Multi Select
            Dim drn As DataRow
            Dim da1() As DataRow
            _orderseq = 0
            da1 = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")
            ' The rows are sorted ascending, so the last element holds the highest sequence; an
            ' empty list keeps _orderseq at 0, and the first new row becomes 0001.
            If da1.Length > 0 Then _orderseq = da1(da1.GetUpperBound(0)).Item("ordering_seq")

            For Each drn In Me.UI.activeSelection.UIMultiSelectionDataSet.Tables("item").Rows
                'for each multiselect selected row...
                Dim daF() As DataRow = _selectedWatchlistItemsDS.Tables("item").Select("asset_UUID = '" & drn("asset_UUID").ToString & "'")
                If daF.Length < 1 Then 'check and skip if one already present
                    _orderseq = _orderseq + 1

                    da = _selectedWatchlistItemsDS.Tables("item").NewRow
                    da.Item("ordering_seq") = Format$(_orderseq, "0000")
                    da.Item("asset_org_site") = drn("asset_org_site")
                    da.Item("asset_UUID") = drn("asset_UUID").ToString
                    da.Item("name") = drn("name")
                    ' If the selection row lacks these columns, reading them throws, and the three
                    ' values are taken from ActiveAsset instead.
                    Try
                        da.Item("as_db_site") = drn("as_db_site")
                        da.Item("as_db_id") = drn("as_db_id")
                        da.Item("as_type_code") = drn("as_type_code")
                    Catch ex As Exception
                        da.Item("as_db_site") = Me.ActiveAsset.as_db_site
                        da.Item("as_db_id") = Me.ActiveAsset.as_db_id
                        da.Item("as_type_code") = Me.ActiveAsset.as_type_code
                    End Try

                    _selectedWatchlistItemsDS.Tables("item").Rows.Add(da)
                End If
            Next

            '--- set modified flag so we'll reload from the database 
            _selectedWLItemsAdded = True
            ' AcceptChanges marks the added rows as unchanged in the dataset, once all of them are
            ' in.
            _selectedWatchlistItemsDS.AcceptChanges()
            '--- update the treenodes for watchlist and add all assets (the current well/childnode)
            WatchList_AddNewItems()
            AddMultipleAssetsToList = True
        Catch ex As Exception
            AddMultipleAssetsToList = False
        End Try

    End Function
    ''' <summary>
    ''' Adds ActiveAsset to the list unless a row with the same org site and UUID is already there.
    ''' It returns True when the asset was added, when it was already present, and also when the
    ''' selection is not in single-select mode. It returns False only when an exception occurs.
    ''' </summary>
    Private Function AddSingleAssetToList() As Boolean
        Try
            'Single Select
            Dim dn As DataRow
            Dim da() As DataRow
            AddSingleAssetToList = False
            If Me.UI.activeSelection.isSingleSelectMode Then

                '--- set orderseq to zero, in case it's the first item added
                _orderseq = 0
                Dim daF() As DataRow
                'get next available row index if any rows are present
                da = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")
                ' The next sequence number is taken the same way as in the multi-asset adder: the
                ' last row of an ascending sort on ordering_seq.
                If da.Length > 0 Then _orderseq = da(da.GetUpperBound(0)).Item("ordering_seq")

                '--- does it exist in the list already?
                daF = _selectedWatchlistItemsDS.Tables("item").Select("asset_org_site = '" & ActiveAsset.asset_org_site & "' AND asset_UUID = '" & ActiveAsset.asset_UUID & "'")
                ' Only exactly one match counts as already present; with no match a new row is
                ' added.
                If daF.Length = 1 Then
                    '--- already exists in the list, so just show a message...
                    MessageBox.Show(MultiLang.Translate("Asset already present in the Watch List"))
                    Cursor.Current = Cursors.AppStarting
                Else
                    '--- add a new item.
                    dn = _selectedWatchlistItemsDS.Tables("item").NewRow
                    _orderseq = _orderseq + 1
                    ' The sequence is stored zero-padded to four digits, so 7 becomes "0007".
                    dn.Item("ordering_seq") = Format$(_orderseq, "0000")
                    dn.Item("asset_org_site") = ActiveAsset.asset_org_site
                    dn.Item("asset_UUID") = ActiveAsset.asset_UUID
                    dn.Item("name") = ActiveAsset.name
                    dn.Item("as_db_site") = ActiveAsset.as_db_site
                    dn.Item("as_db_id") = ActiveAsset.as_db_id
                    dn.Item("as_type_code") = ActiveAsset.as_type_code
                    _selectedWatchlistItemsDS.Tables("item").Rows.Add(dn)
                    _selectedWatchListDS.AcceptChanges()

                    '--- set modified flag so we'll reload from the database 
                    _selectedWLItemsAdded = True
                    '--- update the treenodes for watchlist and add all assets (the current well/childnode)
                    WatchList_AddNewItems()
                End If
            End If
            AddSingleAssetToList = True
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' Removes every watch list item that matches a row in the grid's selected ranges. Each
    ''' matching tag is marked Deleted and listChanged(True) is raised, then the remaining items are
    ''' renumbered and the tree is updated once at the end.
    ''' </summary>
    Public Sub DeleteListItems()

        Dim dr As DataRow
        Dim drs() As DataRow
        Dim ac_UUID As String
        Dim ac_org As String


        Try
            Dim cr() As CellRange
            cr = _sheetView.GetSelections
            Dim arr(_sheetView.SelectionCount) As Integer
            Dim c As Short
            Dim rn As Integer
            For Each ce As CellRange In cr
                ' Each range covers rows ce.Row to ce.Row + RowCount - 1; for example, a range
                ' that starts at row 4 with 3 rows visits rows 4, 5 and 6.
                For c = 0 To ce.RowCount - 1
                    rn = ce.Row + c
                    _selectedWatchListAssetTag = getActiveTagFromRow(rn)
                    ' Grid rows that have no asset tag are skipped.
                    If _selectedWatchListAssetTag Is Nothing Then Continue For
                    ac_org = _selectedWatchListAssetTag.asset_org_site
                    ac_UUID = _selectedWatchListAssetTag.asset_UUID
                    drs = _selectedWatchlistItemsDS.Tables("item").Select("asset_UUID = '" & ac_UUID & "'")
                    ' A row is deleted only when exactly one item carries that UUID; zero or
                    ' several matches leave the items untouched.
                    If drs.Length = 1 Then
                        drs(0).Delete()
                        _selectedWatchListDS.AcceptChanges()
                        _selectedWatchListAssetTag.rowStatus = TagDataTreeList.AssetRowStatus.Deleted
                        listChanged(True)
                    End If

                Next
            Next
            ' Renumbering runs before AcceptChanges on the item dataset, and Select returns only
            ' current rows, so the rows deleted above are not renumbered.
            Update_dsListItemsOrderingSequence()

            ' On the item dataset, AcceptChanges drops the rows marked Deleted, and only then is
            ' the tree told to remove them.
            If _selectedWatchlistItemsDS.Tables.Count > 0 Then
                _selectedWatchlistItemsDS.AcceptChanges()
                WatchList_RemoveItems()
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "Delete Items from Watchlist")
            MessageBox.Show(MultiLang.Translate("An error occurred while deleting items from the watchlist."))
        End Try

    End Sub
    ''' <summary>
    ''' Rewrites ordering_seq as 0001, 0002 and so on in the current ascending order, so gaps left
    ''' by deletions close; for example, 0001, 0003, 0004 become 0001, 0002, 0003. Errors are
    ''' swallowed and the counter is a 16-bit integer.
    ''' </summary>
    Private Sub Update_dsListItemsOrderingSequence()
        Dim drs() As DataRow
        Dim dr As DataRow
        Dim c As Int16
        Try
            drs = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")
            c = 1
            For Each dr In drs
                dr.Item("ordering_seq") = Format$(c, "0000")
                c = c + 1
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a multi-select dataset from the selected grid rows. When it has at least one row, it
    ''' becomes the application's selection, with the watch list's site as the active site.
    ''' </summary>
    Private Sub UpdateMultiSelectDataSet()
        'labels muliple selection list box item
        Dim al As New ArrayList
        al = getFpListSelectedItemsCurrentRows()
        ' A Nothing result from the grid means no selected rows, so the current selection is left
        ' as it is.
        If al Is Nothing Then Exit Sub

        Dim ds As New DataSet
        ' The existing multi-selection dataset, or a template when there is none, is copied only
        ' to get its schema; its first table is then emptied.
        ds = If(Me.UI.activeSelection.UIMultiSelectionDataSet, BelmemexDataset.GetMultiSelectDataset()).Copy
        ds.Tables(0).Clear()
        'add a new item.
        Dim dr As DataRow
        Try
            For c As Int16 = 0 To al.Count - 1
                _selectedWatchListAssetTag = getActiveTagFromRow(al(c))
                ' For strings, comparing with Nothing also matches an empty string, so tags whose
                ' as_type_code is Nothing or empty are both skipped.
                If _selectedWatchListAssetTag.as_type_code <> Nothing Then
                    dr = ds.Tables("item").NewRow
                    dr.Item("asset_org_site") = _selectedWatchListAssetTag.asset_org_site
                    dr.Item("asset_UUID") = _selectedWatchListAssetTag.asset_UUID
                    dr.Item("name") = _selectedWatchListAssetTag.name
                    dr.Item("circuit") = _selectedWatchListAssetTag.circuit
                    dr.Item("lc_user_as_tag") = _selectedWatchListAssetTag.lc_user_as_tag
                    dr.Item("lc_model_created") = _selectedWatchListAssetTag.lc_model_created
                    dr.Item("asset_segmentsite") = _selectedWatchListAssetTag.asset_segmentsite
                    dr.Item("asset_segment_uuid") = _selectedWatchListAssetTag.asset_segment_uuid
                    dr.Item("lc_health_level_id") = _selectedWatchListAssetTag.lc_health_level_id
                    dr.Item("belmemex_health_name") = _selectedWatchListAssetTag.belmemex_health_name
                    dr.Item("lc_color_code") = _selectedWatchListAssetTag.lc_color_code
                    dr.Item("lc_aa_tmp_id") = _selectedWatchListAssetTag.lc_aa_tmp_id
                    dr.Item("lc_aa_local_as") = _selectedWatchListAssetTag.lc_aa_local_as
                    dr.Item("belmemex_as_type_id") = _selectedWatchListAssetTag.belmemex_as_type_id

                    ' If any one of the three database fields is Nothing, all three are taken from
                    ' ActiveAsset, so they are never mixed from two sources.
                    If _selectedWatchListAssetTag.as_db_site Is Nothing Or _selectedWatchListAssetTag.as_db_id Is Nothing Or _selectedWatchListAssetTag.as_type_code Is Nothing Then
                        dr.Item("as_db_site") = Me.ActiveAsset.as_db_site
                        dr.Item("as_db_id") = Me.ActiveAsset.as_db_id
                        dr.Item("as_type_code") = Me.ActiveAsset.as_type_code
                    Else
                        dr.Item("as_db_site") = _selectedWatchListAssetTag.as_db_site
                        dr.Item("as_db_id") = _selectedWatchListAssetTag.as_db_id
                        dr.Item("as_type_code") = _selectedWatchListAssetTag.as_type_code
                    End If

                    ds.Tables("item").Rows.Add(dr)
                End If
            Next
        Catch ex As Exception
            ' Any error while rows are being copied stops here, before the UI selection is
            ' touched.
            MessageBox.Show(MultiLang.Translate("MultiSelect has Failed!"))
            Exit Sub
        End Try
        Try
            ' An empty result leaves the current UI selection unchanged. Otherwise the dataset is
            ' set before multi-select mode is switched on and before the notification, so
            ' listeners see the new rows.
            If ds.Tables("item").Rows.Count > 0 Then

                Me.UI.activeSelection.site.site_name = _wlSiteName
                Me.UI.activeselection.site.site_code = _wlSiteCode
                Me.UI.activeSelection.UIMultiSelectionDataSet = ds.Copy
                Me.UI.activeSelection.UIMultiSelectionDataSet.AcceptChanges()
                Me.UI.activeSelection.setMultiSelectMode()
                Me.UI.activeSelection.nodeType = "asset"
                Me.UI.AssetSelectionNotification()
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("There is nothing selected for MultiSelect."))
        End Try

    End Sub
    Private Sub loadWatchListXSD()
        ' The schema is read from the Req folder under _assemblyLocation.
        Dim wlXSDFullPath As String = Path.Combine(_assemblyLocation, "Req", "WatchList.xsd")
        Try

            ' When reading fails, a message shows the full path and the dataset keeps whatever
            ' schema it had.
            _selectedWatchListDS.ReadXmlSchema(wlXSDFullPath)
        Catch
            MessageBox.Show(MultiLang.Translate("Error with loading: ") & wlXSDFullPath)
        End Try
    End Sub

End Class
End Namespace
