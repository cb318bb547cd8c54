' Exports the selected watch list to an Excel sheet, and handles the form's menu commands, tree
' refresh and the sort-and-reselect behaviour of the fpList grid. The export reads
' _selectedWatchlistItemsDS and the selected tree tag. It pulls the last health-level changes and
' last test dates for those items from PdO and writes one sheet row per item into a temporary
' FpSpread. Refresh remembers the selected site and watch list, reloads _watchListsListDS and
' rebuilds the tree, then walks the new nodes to select the same place again. Grid sorting works
' as a pair: the sorting event saves the order sequence values of the selected rows, and the
' sorted event restores that selection and decides whether the ordering panel is usable.
Imports belmemex.assetmanager.things
Imports BelmemexBusinessLayer
Imports FarPoint.Win.Spread
Imports Belmemex.SingleListBox
Imports AssetManager.UserInterface
Imports AssetManager.belmemex.ui
Imports belmemex.util


Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm

    'holds information for fpList

    Public Sub toExcel_Click(sender As Object, e As EventArgs)
        ' Works in three phases: guards on selection and empty data, a save dialog for the target
        ' path, then a sheet with translated headers in row 0 and one row per item from row 1. Any
        ' exception, including a missing lookup row for an item, reaches the outer Catch, which
        ' shows a save error and passes the exception to Debug.DisplayError.
        Dim afl_row() As DataRow
        Dim test_date_rows() As DataRow
        Dim children() As DataRow
        Dim wlt_row As DataRow
        Dim site_name As String
        Dim ds_last_emax_change As DataSet = New DataSet
        Dim ds_last_test_date As DataSet = New DataSet

        Try
            Dim count As Integer

            ' Items must be selected
            If Not isWatchListSelected() Then
                MessageBox.Show(MultiLang.Translate("Please select a Watchlist"), MultiLang.Translate("Watch List"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Need asset level latest test dates
            ds_last_test_date = PdO.getAssetLastTestDateByHealthLevel(True, , _selectedWatchlistItemsDS)

            ' Need asset latest 469 change dates
            ds_last_emax_change = PdO.getAssetLastHealthLevelChange(True, , _selectedWatchlistItemsDS)

            ' Check for no watch list(s)
            site_name = _selectedWLTreeViewTag.row("watch_list_name")
            ' Both PdO lookups have already run by this point. These checks only decide whether to
            ' show a message or go on to the dialog.
            If _watchListsListDS.Tables("q_belmemex_watch_list_list").Rows.Count = 0 Then

                MessageBox.Show(MultiLang.Translate("No Watch List available"), MultiLang.Translate("Watch List"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf _selectedWatchlistItemsDS.Tables.Count = 0 Then

                MessageBox.Show(MultiLang.Translate("Watch List empty. Add asset to Watch List"), MultiLang.Translate("Watch List"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else

                ' Create sfd and browse for folder (no file name).
                Dim sfd As SaveFileDialog = New SaveFileDialog
                ' The dialog only picks the path. CheckFileExists is off so that a new name is
                ' accepted. The start folder is the remembered save location, which is updated
                ' after OK so the next export opens in the same folder.
                sfd.DefaultExt = "xls"
                sfd.CheckFileExists = False
                sfd.InitialDirectory = UI.GetFileSaveLocation
                sfd.Filter = "XLS files (*.xls)|*.xls|All files (*.*)|*.*"
                sfd.Title = MultiLang.Translate("Save Data")
                ' The watch list name goes through replaceCharacters before it forms the suggested
                ' name WatchList_<name>.xls.
                Dim safeFilename As String = replaceCharacters(site_name)

                sfd.FileName = "WatchList_" & safeFilename & ".xls"
                If sfd.ShowDialog() = DialogResult.OK Then
                    ' Save the default location
                    UI.UpdateDefaultSaveLocation(sfd.FileName)

                    ' This spread and sheet exist only to produce the file; they are never shown,
                    ' and the sheet is added to fpTemp just before SaveExcel.
                    Dim fpTemp As New FarPoint.Win.Spread.FpSpread
                    Dim shTemp As New FarPoint.Win.Spread.SheetView

                    ' Rows follow ordering_seq ascending from the item table, not the current
                    ' fpList sort. Row 0 holds the headers, so RowCount is items + 1. With 3 items
                    ' the sheet has 4 rows, and item k goes to row k + 1.
                    children = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")

                    count = children.Length
                    shTemp.RowCount = count + 1
                    shTemp.ColumnCount = 8
                    shTemp.SheetName = "WatchList Report"

                    shTemp.Cells(0, 0).Value = MultiLang.Translate("Order")
                    shTemp.Cells(0, 1).Value = MultiLang.Translate("Health Level")
                    shTemp.Cells(0, 2).Value = MultiLang.Translate("Criticality")
                    shTemp.Cells(0, 3).Value = MultiLang.Translate("Name")
                    shTemp.Cells(0, 4).Value = MultiLang.Translate("Type")
                    shTemp.Cells(0, 5).Value = MultiLang.Translate("Last Emax Test Date")
                    shTemp.Cells(0, 6).Value = MultiLang.Translate("Last Mce Test Date")
                    shTemp.Cells(0, 7).Value = MultiLang.Translate("Last Condition Change")

                    ' Create line border
                    Dim lineBorder As FarPoint.Win.LineBorder = New FarPoint.Win.LineBorder(Color.Black)

                    Dim myRow As Integer = 0
                    For Each wlt_row In children
                        ' Get health info for the given asset row
                        afl_row = ds_last_emax_change.Tables("q_belmemex_last_health_level_change").Select("asset_UUID = '" & wlt_row("asset_UUID").ToString & "'")

                        ' Test dates are matched on asset_UUID and belmemex_tech_class_id. Class
                        ' '2' fills the Emax column and class '1' below fills the MCE column. With
                        ' no match, the translated "No Emax" or "No MCE" text is written; with
                        ' several matches, only the first is used.
                        test_date_rows = ds_last_test_date.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & wlt_row("asset_UUID").ToString & "' AND belmemex_tech_class_id = '2'")
                        Dim latestEmaxTestDate As String
                        If (test_date_rows.Length = 0) Then
                            latestEmaxTestDate = MultiLang.Translate("No Emax")
                        Else
                            ' Only the first 19 characters are passed to the time-zone conversion.
                            ' A shorter value makes Substring throw, and the export ends in the
                            ' outer Catch.
                            latestEmaxTestDate = test_date_rows(0).Item("Latest_Test_Date").Substring(0, 19)
                            latestEmaxTestDate = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(latestEmaxTestDate)
                        End If
                        test_date_rows = ds_last_test_date.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & wlt_row("asset_UUID").ToString & "' AND belmemex_tech_class_id = '1'")
                        Dim latestMceTestDate As String
                        If (test_date_rows.Length = 0) Then
                            latestMceTestDate = MultiLang.Translate("No MCE")
                        Else
                            latestMceTestDate = test_date_rows(0).Item("Latest_Test_Date").Substring(0, 19)
                            latestMceTestDate = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(latestMceTestDate)
                        End If

                        Dim asset_criticality As String
                        ' Precondition: each item must have at least one last-health-level-change
                        ' row, because afl_row(0) is read for several columns. A DBNull
                        ' criticality or change date falls back to NOT_ASSIGNED.
                        If afl_row(0)("criticality") IsNot DBNull.Value Then
                            asset_criticality = afl_row(0)("criticality")
                        Else
                            asset_criticality = NOT_ASSIGNED
                        End If

                        Dim last_change_in_e469 As String
                        If afl_row(0)("lc_gmt_last_health_level_chg") IsNot DBNull.Value Then
                            ' The change date is trimmed to 19 characters and converted for
                            ' display the same way as the test dates.
                            last_change_in_e469 = afl_row(0)("lc_gmt_last_health_level_chg").Substring(0, 19)
                            last_change_in_e469 = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(last_change_in_e469)
                        Else
                            last_change_in_e469 = NOT_ASSIGNED
                        End If

                        ' BEWARE belmemex_health_score or belmemex_health_name
                        Dim health_name As String = afl_row(0)("belmemex_health_name")

                        ' Fill the row of the sheet
                        Dim asset_order As Integer = wlt_row("ordering_seq")
                        shTemp.Cells(myRow + 1, 0).Value = asset_order
                        shTemp.Cells(myRow + 1, 0).HorizontalAlignment = CellHorizontalAlignment.Center

                        shTemp.Cells(myRow + 1, 1).Value = health_name
                        shTemp.Cells(myRow + 1, 1).HorizontalAlignment = CellHorizontalAlignment.Center

                        shTemp.Cells(myRow + 1, 2).Value = asset_criticality
                        shTemp.Cells(myRow + 1, 2).HorizontalAlignment = CellHorizontalAlignment.Right

                        shTemp.Cells(myRow + 1, 3).Value = afl_row(0)("user_tag_ident")
                        shTemp.Cells(myRow + 1, 3).HorizontalAlignment = CellHorizontalAlignment.Right
                        shTemp.Cells(myRow + 1, 4).Value = afl_row(0)("belmemex_as_type_name")
                        shTemp.Cells(myRow + 1, 4).HorizontalAlignment = CellHorizontalAlignment.Right

                        shTemp.Cells(myRow + 1, 5).Value = latestEmaxTestDate
                        shTemp.Cells(myRow + 1, 5).HorizontalAlignment = CellHorizontalAlignment.Right

                        shTemp.Cells(myRow + 1, 6).Value = latestMceTestDate
                        shTemp.Cells(myRow + 1, 6).HorizontalAlignment = CellHorizontalAlignment.Right

                        shTemp.Cells(myRow + 1, 7).Value = last_change_in_e469
                        shTemp.Cells(myRow + 1, 7).HorizontalAlignment = CellHorizontalAlignment.Right

                        ' lc_color_code is a comma-separated R,G,B string that colours the health
                        ' cell. For example, "0,128,0" splits into 0, 128 and 0, giving
                        ' Color.FromArgb(0,128,0). Fewer than three parts, non-numeric parts, or
                        ' values outside 0-255 throw and abort the export.
                        Dim leColorCode As String = afl_row(0)("lc_color_code")

                        Dim leColorCodeArray As String() = leColorCode.Split(",")

                        Dim r = Integer.Parse(leColorCodeArray(0))
                        Dim g = Integer.Parse(leColorCodeArray(1))
                        Dim b = Integer.Parse(leColorCodeArray(2))

                        With shTemp.Cells(myRow + 1, 1)
                            .BackColor = Color.FromArgb(r, g, b)
                            .Border = lineBorder
                        End With

                        ' myRow counts the items written so far, so the next item always lands on
                        ' row myRow + 1.
                        myRow += 1
                    Next

                    With shTemp

                        ' Set Border for all cells
                        Dim row As Integer = 0
                        ' After the data loop, every cell gets a border, headers included, so the
                        ' health cells receive the same border a second time.
                        For col As Integer = 0 To (.ColumnCount - 1)
                            For row = 0 To .RowCount - 1 Step 1
                                .Cells(row, col).Border = lineBorder
                            Next
                        Next

                        ' All columns get one width: the largest preferred width among them,
                        ' measured after the header font is made bold, plus 25. Preferred widths
                        ' of 60, 90 and 120 make every column 145. If measuring throws partway,
                        ' the largest width found so far is used.
                        Dim maxWidth As Integer = 0
                        Try
                            For col As Integer = 0 To (.ColumnCount - 1)

                                With shTemp.Cells(0, col)
                                    .Font = New Font("MS Sans Serif", 10, FontStyle.Bold)
                                    If maxWidth < shTemp.Columns(col).GetPreferredWidth Then
                                        maxWidth = shTemp.Columns(col).GetPreferredWidth
                                    End If
                                End With
                            Next
                        Catch ex As Exception
                            maxWidth = maxWidth
                        End Try

                        For col As Integer = 0 To (.ColumnCount - 1)
                            .Columns(col).Width = maxWidth + 25
                        Next

                        .Protect = False : ' never lock in an export
                    End With
                    fpTemp.Sheets.Add(shTemp)

                    ' The Boolean result of SaveExcel picks between the error message and a
                    ' confirmation that shows the chosen path.
                    If Not fpTemp.SaveExcel(sfd.FileName) Then
                        MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"))
                    Else
                        MessageBox.Show(MultiLang.TranslateFormat("File saved to - {0}", sfd.FileName), MultiLang.Translate("Save Successful"))
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("An error occurred while attempting to save to excel"), MultiLang.Translate("Watch List"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Global.belmemex.util.Debug.DisplayError(ex, "Excel Save Error")
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the selected tag has a row from a table other than "site", so the
    ''' root (no row) and site nodes give False. Any exception while reading the tag, such as a tag
    ''' that is Nothing, also gives False.
    ''' </summary>
    Private Function isWatchListSelected() As Boolean
        Dim bRet As Boolean = False
        Try
            If _selectedWLTreeViewTag.row IsNot Nothing Then
                If _selectedWLTreeViewTag.row.Table.TableName <> "site" Then
                    bRet = True
                End If
            End If
        Catch ex As Exception
            bRet = False
        End Try


        Return bRet
    End Function
    Private Sub showInClipBoardMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Close and Close All both close only this form.
    ''' </summary>
    Private Sub closeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub closeAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Private Sub refresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Rebuilding the tree discards the old nodes, so the current node is first reduced to a
        ' site_code and watch_list_name that can be found again. siteSelected stays empty when
        ' nothing is selected or the row is from another table. It becomes -1 for the root and
        ' takes the site code for site and watch list nodes.
        Dim siteSelected = ""
        Dim watchListSelected = ""
        Try
            If TreeViewLeft.SelectedNode IsNot Nothing Then
                If TreeViewLeft.SelectedNode.Tag.row Is Nothing Then
                    'root
                    siteSelected = "-1"
                ElseIf TreeViewLeft.SelectedNode.Tag.row.table.TableName = "site" Then
                    siteSelected = TreeViewLeft.SelectedNode.Tag.row.item("site_code")
                ElseIf TreeViewLeft.SelectedNode.Tag.row.table.TableName = "q_belmemex_watch_list_list" Then
                    siteSelected = TreeViewLeft.SelectedNode.Tag.row.item("site_code")
                    watchListSelected = TreeViewLeft.SelectedNode.Tag.row.item("watch_list_name")
                End If
            End If

            ' Steps in order: fetch the lists, purge off-site lists, add site names, then rebuild
            ' the tree. The tree is rebuilt only when the set has at least one table.
            _watchListsListDS = PdO.getWatchlistlist
            purgeOffSiteWatchLists()
            addSiteNameToWatchListDataSet(_watchListsListDS)
            If _watchListsListDS.Tables.Count > 0 Then
                loadTreeViewWatchLists()
            End If

            ' The empty and -1 cases both select and expand the first top-level node. Only the
            ' empty case sets SelectedNode to Nothing, when the tree has no nodes.
            If siteSelected = "" Then
                'select root node
                Dim firstNode As TreeNode = Nothing
                If TreeViewLeft.Nodes.Count > 0 Then
                    firstNode = TreeViewLeft.Nodes(0)
                    firstNode.Expand()
                End If
                TreeViewLeft.SelectedNode = firstNode
            ElseIf siteSelected = "-1" Then
                If TreeViewLeft.Nodes.Count > 0 Then
                    TreeViewLeft.SelectedNode = TreeViewLeft.Nodes(0)
                    TreeViewLeft.Nodes(0).Expand()
                End If
            Else
                ' Searches the root's direct children for the saved site_code, then that site's
                ' children for the saved watch list name. firstNode moves only on a match, so a
                ' vanished site leaves the root selected and a vanished watch list leaves its site
                ' selected.
                If TreeViewLeft.Nodes.Count > 0 Then
                    Dim firstNode As TreeNode = TreeViewLeft.Nodes(0)
                    Dim i As Integer
                    If firstNode.FirstNode IsNot Nothing Then
                        For i = 0 To firstNode.GetNodeCount(False) - 1
                            If firstNode.Nodes(i).Tag.row.item("site_code") = siteSelected Then
                                firstNode = firstNode.Nodes(i)
                                firstNode.Expand()
                                If watchListSelected <> "" Then
                                    For j As Integer = 0 To firstNode.GetNodeCount(False) - 1
                                        If firstNode.Nodes(j).Tag.row.item("watch_list_name") = watchListSelected Then
                                            firstNode = firstNode.Nodes(j)
                                            firstNode.Expand()
                                            Exit For
                                        End If
                                    Next
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    TreeViewLeft.SelectedNode = firstNode
                End If
            End If
        Catch ex As Exception
            Global.belmemex.util.Debug.DisplayError(ex, "Watch List Refresh Error")
        End Try
    End Sub

    ''' <summary>
    ''' The Save menu item only forwards to UpdateSelectedList.
    ''' </summary>
    Private Sub SaveData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        UpdateSelectedList()
    End Sub

#Region "FpList"
    ''' <summary>
    ''' Wires the grid, button, text box and tree events to their handlers. The drag events go
    ''' through the Control cast to reach the standard WinForms drag events. AddHandler does not
    ''' check for existing links, so calling this twice runs each handler twice.
    ''' </summary>
    Private Sub InitAddHandlers()
        AddHandler fpList.AutoSortedColumn, AddressOf fpList_AutoSortedColumn
        AddHandler fpList.AutoSortingColumn, AddressOf fpList_AutoSortingColumn
        AddHandler fpList.CellClick, AddressOf fpList_CellClick
        AddHandler fpList.SelectionChanged, AddressOf fpList_SelectionChanged
        AddHandler fpList.SelectionChanging, AddressOf fpList_SelectionChanging
        AddHandler CType(fpList, Control).DragEnter, AddressOf fpList_DragEnter
        AddHandler CType(fpList, Control).DragOver, AddressOf fpList_DragOver
        AddHandler CType(fpList, Control).DragLeave, AddressOf fpList_DragLeave
        AddHandler fpList.DragFillBlock, AddressOf fpList_DragFillBlock
        AddHandler fpList.RowDragMove, AddressOf fpList_RowDragMove
        AddHandler fpList.RowDragMoveCompleted, AddressOf fpList_RowDragMoveCompleted

        AddHandler btnAddItem.Click, AddressOf btnAddItem_click
        AddHandler btnRemoveItem.Click, AddressOf btnRemoveItem_click
        AddHandler btnAddList.Click, AddressOf btnAddList_click
        AddHandler btnRemoveList.Click, AddressOf btnRemoveList_click
        AddHandler btnUpdateList.Click, AddressOf btnUpdateList_click
        AddHandler btnItemDown.Click, AddressOf btnItemDown_click
        AddHandler btnItemUp.Click, AddressOf btnItemUp_click
        AddHandler btnAcceptOrderChange.Click, AddressOf btnAcceptOrderChange_Click
        AddHandler ButtonSelectAll.Click, AddressOf ButtonSelectAll_Click
        AddHandler txtOrder.KeyDown, AddressOf txtOrder_KeyDown
        AddHandler TreeViewLeft.AfterSelect, AddressOf TreeViewLeft_AfterSelect
        AddHandler TreeViewLeft.BeforeSelect, AddressOf TreeViewLeft_BeforeSelect
        AddHandler TreeViewLeft.NodeMouseHover, AddressOf TreeViewLeft_NodeMouseHover

        AddHandler TreeViewLeft.DragEnter, AddressOf TreeViewLeft_DragEnter
        AddHandler TreeViewLeft.DragLeave, AddressOf TreeViewLeft_DragLeave
        AddHandler TreeViewLeft.DragOver, AddressOf TreeViewLeft_DragOver
        AddHandler TreeViewLeft.DragDrop, AddressOf TreeViewLeft_DragDrop
    End Sub

    ''' <summary>
    ''' Runs after the grid sorts a column. A sort on the health image column is redirected to
    ''' _colHealthImageIndex. The rows are re-sorted on that column in the direction opposite to the
    ''' indicator left on the image column, and that column and direction are recorded. For any
    ''' other column, its indicator is recorded as is.
    ''' </summary>
    Private Sub fpList_AutoSortedColumn(ByVal sender As Object, ByVal e As AutoSortedColumnEventArgs)
        ' Exceptions are swallowed. The sort stays applied, but the panel state and the
        ' reselection may not be updated.
        Try
            _colLastSortedColumn = _sheetView.ColumnAutoSorted

            If _colHealthImage = _colLastSortedColumn Then
                Dim sortInfos() As SortInfo
                Dim alSort As New ArrayList()
                If _sheetView.Columns(_colHealthImage).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending Then
                    alSort.Add(New SortInfo(_colHealthImageIndex, False))
                    _lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Descending
                Else
                    alSort.Add(New SortInfo(_colHealthImageIndex, True))
                    _lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                End If

                sortInfos = CType(alSort.ToArray(GetType(SortInfo)), SortInfo())
                _sheetView.SortRows(0, _sheetView.RowCount, sortInfos)
                _colLastSortedColumn = _colHealthImageIndex
            Else
                _lastSortedDirection = _sheetView.Columns(_colLastSortedColumn).SortIndicator
            End If

            ' The ordering panel is enabled only while the order sequence column is the last
            ' sorted column, in ascending order. Otherwise a tooltip asks for an ascending sort;
            ' it is cleared when the panel is enabled.
            PanelOrder.Enabled = _colOrderSeq = _colLastSortedColumn And _lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending

            If Not PanelOrder.Enabled Then
                ToolTip1.SetToolTip(PanelOrder, MultiLang.Translate("List must be sorted by ascending order"))
            Else
                ToolTip1.SetToolTip(PanelOrder, "")
            End If

            'Try to re-select all the items
            selectByOrderSeqIds()
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the selection saved before sorting by order sequence values, because sorting moves
    ''' rows to new indexes. Each row whose order sequence cell equals a saved value is selected
    ''' across all columns. For example, with saved values 3 and 5, whichever rows now hold 3 and 5
    ''' are selected. The grid takes focus first.
    ''' </summary>
    Private Sub selectByOrderSeqIds()
        Try
            Dim selections As FarPoint.Win.Spread.Model.DefaultSheetSelectionModel = CType(_sheetView.Models.Selection, FarPoint.Win.Spread.Model.DefaultSheetSelectionModel)

            _sheetView.ClearSelection()
            CType(fpList, Control).Select()
            If _lastSelectedItems IsNot Nothing Then
                Dim c As Short, i As Short
                For c = 0 To _sheetView.RowCount - 1
                    For i = 0 To _lastSelectedItems.Count - 1
                        If _sheetView.Cells(c, _colOrderSeq).Value = _lastSelectedItems(i) Then
                            _sheetView.AddSelection(c, -1, 1, -1)
                        End If
                    Next
                Next
            End If
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fires before the sort, while the selected rows are still the ones the user chose. A Nothing
    ''' result means nothing is reselected afterwards.
    ''' </summary>
    Private Sub fpList_AutoSortingColumn(ByVal sender As Object, ByVal e As AutoSortingColumnEventArgs)
        Try
            _lastSelectedItems = getFpListSelectedItemsOrderSeqIDS()
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Flattens every selected cell range into the order sequence values of its rows. Ranges
    ''' starting at row 2 with 3 rows and at row 7 with 1 row give the values of rows 2, 3, 4 and 7;
    ''' overlapping ranges repeat values. Returns Nothing when nothing is selected or on any
    ''' exception.
    ''' </summary>
    Private Function getFpListSelectedItemsOrderSeqIDS() As ArrayList
        Try
            If _sheetView.SelectionCount = 0 Then
                Return Nothing
            End If

            Dim selections As FarPoint.Win.Spread.Model.CellRange() = _sheetView.GetSelections()
            Dim nSelectItems As New ArrayList
            Dim c As Short, n As Short, r As Short

            For c = 0 To selections.GetUpperBound(0)
                r = selections(c).Row

                For n = 0 To selections(c).RowCount - 1
                    nSelectItems.Add(_sheetView.Cells(r, _colOrderSeq).Value)
                    r += 1
                Next
            Next

            Return nSelectItems
        Catch ex As System.Exception
            Return Nothing
        End Try
    End Function
#End Region
End Class
End Namespace
