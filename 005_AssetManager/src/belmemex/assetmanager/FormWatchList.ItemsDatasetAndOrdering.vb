' Loads the selected watch list from the process-layer component into the form's fields and
' datasets, then keeps the grid's OrderSeq column and the item dataset in step while rows are
' reordered. buildDsWatchListItems fills the _wl* and _tmp* fields, a one-row header table in
' _selectedWatchListDS and the parsed item dataset, then passes control to the grid-filling
' routines. ChangeOrderSequenceBy renumbers OrderSeq cells in place, re-sorts the sheet and calls
' listChanged. listChanged sets the dirty flags and allows reordering only under an ascending
' OrderSeq sort. saveIfChanged asks about saving when either flag is set, and
' Update_OrderSeqInDataset writes the grid's sequence back into the item table.
Imports AssetManager.UserInterface
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports belmemex.util
Imports belmemex.dialog

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits BelmemexForm


#Region "Class variables"


#End Region


#Region "Summary Tab Code"

    ''' <summary>
    ''' Returns True only when a fill object arrived and every later step ran without an exception.
    ''' Any exception yields False, including one raised inside the grid routines, and fields
    ''' already assigned keep their new values.
    ''' </summary>
    Private Function buildDsWatchListItems() As Boolean

        ' Populate Selected Watchlist - Watchlist_ItemsDS Dataset *** Separate from Watchlist Definitions DS ***
        ' Populate Selected Watchlist Data - for both Grid and Map
        ' AND IT NEEDS "_wlID" etc. filled in.

        Dim dsFillWatchListData As New DataSet
        Try

            Debug.WriteLine("getting process layer in Watchlist")

            Dim oUIComponent = UI.getComponentRef("ProcessLayer")
            Dim caughtPLFillWatchlistData As Object = Nothing

            ' Failures here are only logged. What reaches the next step is Nothing if either
            ' call failed.
            Try
                Debug.WriteLine("retrieved PL in Watchlist")
                caughtPLFillWatchlistData = oUIComponent.WatchlistFill()
                Dim oWatchlistInterface = oUIComponent.Watchlist_interface

                Debug.WriteLine("finished referencing PL obj")
                ' This overwrites the result of WatchlistFill(), so only the fill for the selected
                ' tree node's watch_list_id reaches the code below. If WatchlistFill throws, this
                ' call never runs and the result is Nothing.
                caughtPLFillWatchlistData = oWatchlistInterface.getWatchlistFill(_selectedWLTreeViewTag.row("watch_list_id"))
                Debug.WriteLine("returned from sucessful PL call")
            Catch ex As Exception
                Debug.WriteLine("failed to retrieve PL" & ex.ToString())
                caughtPLFillWatchlistData = Nothing
            End Try

            ' This is stored even when it is Nothing, so a failed load clears any previously kept
            ' fill object.
            _plWatchlistFillObj = caughtPLFillWatchlistData

            If Not caughtPLFillWatchlistData Is Nothing Then
                ' Get the Selected Watchlist Description Data
                _wlID = caughtPLFillWatchlistData.oWatchlistBase.ID
                _wlDescription = caughtPLFillWatchlistData.oWatchlistBase.Desc
                _wlIsShared = caughtPLFillWatchlistData.oWatchlistBase.IsShared
                _wlCreatorAgentUUID = caughtPLFillWatchlistData.oWatchlistBase.CreatorAgentID

                ' Stuff from q_belmemex_watch_list buried in the DTO created object
                _wlName = caughtPLFillWatchlistData.oWatchlistBase.Name
                ' gmt_date is converted to local display text, so the gmt_created column below
                ' holds formatted text rather than the raw GMT value.
                _wlDateCreated = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(caughtPLFillWatchlistData.oWatchlistBase.gmt_date))  'pass gmt date slated for  utc to LDT

                _wlSiteCode = caughtPLFillWatchlistData.oWatchlistBase.SiteCode
                _tmpDescription = _wlDescription
                _tmpIsShared = _wlIsShared
                _tmpName = _wlName

                ' ************ first let's build the result set "q_belmemex_watch_list"
                ' ************ then load the _selectedWatchListDS Dataset with this information.
                Dim dtResult As New DataTable("q_belmemex_watch_list")
                dtResult.Columns.Add("watch_list_id")
                dtResult.Columns.Add("description")
                dtResult.Columns.Add("Is_Shared")
                ' Only Is_Shared is given a type. Every other column defaults to String, so the
                ' values added below are stored as their text form.
                dtResult.Columns("Is_Shared").DataType = GetType(System.Boolean)
                dtResult.Columns.Add("belmemex_agent_uuid")
                dtResult.Columns.Add("watch_list_name")
                dtResult.Columns.Add("site_code")
                dtResult.Columns.Add("gmt_created")
                dtResult.Columns.Add("rstat_type_code")
                dtResult.Columns.Add("lc_ispending")
                dtResult.Columns.Add("gmt_last_updated")
                dtResult.Columns.Add("last_upd_db_site")
                dtResult.Columns.Add("last_upd_db_id")
                dtResult.Columns.Add("logon")
                dtResult.Columns.Add("data_value")

                ' The values are positional and must stay in the same order as the columns added
                ' above. This becomes the table's single row.
                dtResult.Rows.Add(New Object() {_wlID _
                                  , _wlDescription _
                                  , _wlIsShared _
                                  , _wlCreatorAgentUUID _
                                  , _wlName _
                                  , _wlSiteCode _
                                  , _wlDateCreated _
                                  , caughtPLFillWatchlistData.oWatchlistBase.rstat_type_code _
                                  , caughtPLFillWatchlistData.oWatchlistBase.lc_isPending _
                                  , caughtPLFillWatchlistData.oWatchlistBase.gmt_last_updated _
                                  , caughtPLFillWatchlistData.oWatchlistBase.last_upd_db_site _
                                  , caughtPLFillWatchlistData.oWatchlistBase.last_upd_db_id _
                                  , caughtPLFillWatchlistData.oWatchlistBase.logon _
                                  , caughtPLFillWatchlistData.oWatchlistBase.data_value _
                                  })
                ' Clearing first leaves _selectedWatchListDS holding exactly this one header
                ' table.
                _selectedWatchListDS.Tables.Clear()
                _selectedWatchListDS.Tables.Add(dtResult)

                _wlCreatorName = caughtPLFillWatchlistData.oWatchlistBase.CreatorName
                ' An empty creator or site name is shown as the translated "unknown" rather than
                ' left blank.
                If _wlCreatorName = "" Then _wlCreatorName = MultiLang.Translate("unknown")

                _wlSiteName = caughtPLFillWatchlistData.oWatchlistBase.SiteName
                If _wlSiteName = "" Then _wlSiteName = MultiLang.Translate("unknown")


                ' ***************  Watchlist_ItemsDS Dataset  *****************
                ' Populate Selected Watchlist - Watchlist_ItemsDS Dataset *** Separate from Watchlist Definitions DS ***
                ' Populate Selected Watchlist Data - for both Grid and Map
                ' AND IT NEEDS "_wlID" etc. to be filled in.
                readWLDatasetDatatValueFromString(caughtPLFillWatchlistData.oWatchlistBase.data_value, dsFillWatchListData)
                ' data_value is parsed into a local dataset and a copy is kept, so the item
                ' dataset does not share tables with the scratch dataset released next.
                _selectedWatchlistItemsDS = dsFillWatchListData.Copy
                dsFillWatchListData = Nothing


                ' Three cases follow. With assets, the grid is filled and, on success, the watch
                ' list is loaded. With no assets and a non-empty sheet, the item table is rebuilt,
                ' layout rows are cleared and sheet rows are removed without reloading. With no
                ' assets and an empty sheet, the table is rebuilt and the watch list is loaded.
                Dim assetList As IEnumerable(Of Object) = caughtPLFillWatchlistData.oAssets
                If assetList.Count() > 0 Then
                    If WatchList_FillWatchList(False) Then
                        WatchList_Load_dsWatchList()
                    End If
                ElseIf _sheetView.Rows.Count > 0 Then
                    createWatchlistItemTable(_selectedWatchlistItemsDS)
                    _selectedWatchListLayoutDataDS.Tables("data").Rows.Clear()
                    _sheetView.RemoveRows(0, _sheetView.Rows.Count)
                ElseIf _sheetView.Rows.Count = 0 Then
                    createWatchlistItemTable(_selectedWatchlistItemsDS)
                    _selectedWatchListLayoutDataDS.Tables("data").Rows.Clear()
                    WatchList_Load_dsWatchList()
                End If

                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Gives the column's value as a String. It returns default_value when the field is DBNull or
    ''' when the lookup throws, for example for a column name the table lacks.
    ''' </summary>
    Private Function getRowValue(ByVal incoming_row As DataRow, ByVal item_name As String, Optional ByVal default_value As String = "") As String
        Try
            If incoming_row(item_name) IsNot DBNull.Value Then

                ' Non-string values are converted to String implicitly on return.
                Return incoming_row(item_name)
            Else
                Return default_value
            End If


        Catch ex As Exception

            Return default_value
        End Try
    End Function

#End Region

#Region "List Methods"


    ''' <summary>
    ''' Reads the TagDataTreeList stored in the tag column of a sheet row. A row at or past RowCount
    ''' yields Nothing, and a negative index throws inside the Try and also yields Nothing.
    ''' </summary>
    Private Function getActiveTagFromRow(ByVal current_row As Int16) As TagDataTreeList

        Try
            If current_row < _sheetView.RowCount Then
                Return _sheetView.Cells(current_row, _colTag).Value
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try

    End Function


    ''' <summary>
    ''' Moves the selected rows as one block by rewriting OrderSeq cells, then re-sorts. It assumes
    ''' the sheet is sorted ascending by OrderSeq, with values 1..RowCount equal to row index + 1;
    ''' listChanged enables the order panel only in that state. start_pos_index is the 0-based
    ''' target of the block's first row, and -1 means one step up or down from the first selected
    ''' row.
    ''' </summary>
    Private Sub ChangeOrderSequenceBy(Optional ByVal is_direction_up As Boolean = True, Optional ByVal start_pos_index As Int16 = -1)
        ' ON Reorder:
        '   Need to find out if the list is in ASCENDING ORDER by the Order Seq
        ' If not, put them in that order, to do whatever reorder look up.

        Dim i, j, selected_count As Int16

        Try

            ' reco the selected range
            Dim selected_rows As Model.CellRange() = _sheetView.GetSelections()

            ' With nothing selected, the first row is selected and moved. An empty sheet returns
            ' with no change.
            If selected_rows.Length = 0 Then
                ' no selection? Let's try to avoid crashing...
                If _sheetView.RowCount > 0 Then
                    fpList_SelectionManuallyChange(0, 1)
                    selected_rows = _sheetView.GetSelections()
                Else
                    Return
                End If
            End If

            For Each oRange As Model.CellRange In selected_rows
                selected_count += oRange.RowCount
            Next

            ' define the old and new pos indexes before we move the records.
            Dim curr_pos_array(selected_count - 1) As Int16
            ' curr_pos_array holds 0-based row indexes. new_pos_array holds the matching 1-based
            ' values, which under the ascending-sort precondition are the OrderSeq numbers the
            ' selected rows carry now.
            Dim new_pos_array(selected_count - 1) As Int16
            j = 0

            For Each oRange As Model.CellRange In selected_rows
                Dim max_range As Int16 = oRange.RowCount - 1
                For i = 0 To max_range
                    curr_pos_array(j) = oRange.Row + i
                    new_pos_array(j) = oRange.Row + 1 + i
                    j += 1
                Next
            Next

            ' Sorting puts the block's topmost row first, so the step is measured from it even
            ' when ranges were selected bottom to top.
            Array.Sort(curr_pos_array)
            Array.Sort(new_pos_array)

            If start_pos_index = -1 Then
                If is_direction_up Then
                    start_pos_index = curr_pos_array(0) - 1
                Else
                    start_pos_index = curr_pos_array(0) + 1
                End If
            End If
            ' Clamping keeps the whole block inside the sheet. With 5 rows and 2 selected, the
            ' start ranges from 0 to 3.
            If start_pos_index < 0 Then
                start_pos_index = 0
            ElseIf start_pos_index > _sheetView.RowCount - selected_count Then
                start_pos_index = _sheetView.RowCount - selected_count
            End If

            Dim start_pos_seq As Int16 = start_pos_index + 1


            ' assign new values to the cells
            Dim selected_cells(selected_count - 1) As Cell
            Dim temp_index As Int16 = 1
            j = 0

            ' A cell whose text matches a selected sequence number is pulled out. Every other cell
            ' is renumbered from 1, jumping over the selected_count numbers reserved at
            ' start_pos_seq. Example: rows carry 1..5, rows at index 2 and 3 are selected, and the
            ' move is up. Then start_pos_seq is 2, rows 0, 1 and 4 get 1, 4 and 5, and the pulled
            ' cells then get 2 and 3.
            For Each oRow As Row In _sheetView.Rows
                ' look up each cell, if it is in the list to be re-ordered, pull out from the row
                Dim is_pull_out As Boolean = False
                Dim current_cell As Cell = _sheetView.Cells(oRow.Index, _colOrderSeq)

                For i = 0 To curr_pos_array.GetUpperBound(0)
                    If Not current_cell.Text.Trim() <> new_pos_array(i).ToString().Trim() Then
                        selected_cells(j) = current_cell
                        j += 1
                        is_pull_out = True
                    End If
                Next

                If Not is_pull_out Then
                    ' When the reserved slot lies after every unselected row, as when moving to
                    ' the bottom, this never fires and the block takes the numbers that follow.
                    If temp_index = start_pos_seq Then
                        temp_index = temp_index + selected_count
                    End If
                    current_cell.Text = temp_index
                    temp_index += 1
                End If
            Next

            ' push the selected cells in (in the correct order)
            i = start_pos_seq
            ' Pulled cells were collected in row order, so the block keeps its internal order.
            For Each oCell As Cell In selected_cells
                oCell.Text = i
                i += 1
            Next

            Dim list_of_sorts As New Collections.ArrayList
            Dim is_sort_descending As Boolean
            ' The flag handed to SortInfo is True exactly when the remembered direction is
            ' Ascending.
            If _lastSortedDirection = Model.SortIndicator.Ascending Then
                is_sort_descending = True
            End If

            list_of_sorts.Add(New SortInfo(_colLastSortedColumn, is_sort_descending))
            Dim sort_info As SortInfo() = DirectCast(list_of_sorts.ToArray(GetType(SortInfo)), SortInfo())
            ' Re-sorting all rows by the last sorted column moves each row to match its new
            ' OrderSeq value, before the block is reselected at its new start.
            _sheetView.SortRows(0, _sheetView.RowCount, sort_info)

            fpList_SelectionManuallyChange(start_pos_index, selected_count)

            ' Exceptions in this method are swallowed, so callers get no failure signal.
            listChanged(True)

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Sets the items-changed flag and the save controls from is_changed. A False call also clears
    ''' the summary-definition flag, while True refreshes the RTF summary.
    ''' </summary>
    Private Sub listChanged(Optional ByVal is_changed As Boolean = False)
        ' update the user interface to show changed status only when actually is changed
        Try
            _isWLItemsChanged = is_changed
            btnUpdateList.Enabled = is_changed
            _menuSaveData.Enabled = is_changed

            If Not is_changed Then
                _isWLSummaryDefChanged = False
            Else
                getRTFSummaryForList(rtfSummary, Nothing)
            End If

            If Not _sheetView Is Nothing Then
                Dim is_row_laced As Boolean = _sheetView.RowCount > 0
                btnRemoveItem.Enabled = is_row_laced

                ' Reordering is allowed only while the sheet has rows and is sorted ascending on
                ' the OrderSeq column, which is the precondition ChangeOrderSequenceBy relies on.
                ' Otherwise the tooltip says why the panel is disabled.
                If _colOrderSeq = _colLastSortedColumn And _lastSortedDirection = Model.SortIndicator.Ascending Then
                    PanelOrder.Enabled = is_row_laced
                Else
                    PanelOrder.Enabled = False
                End If
                If Not PanelOrder.Enabled Then
                    ToolTip1.SetToolTip(PanelOrder, MultiLang.Translate("List must be sorted by ascending order"))
                Else
                    ToolTip1.SetToolTip(PanelOrder, "")
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' When either flag is set, the user is asked whether to save. On yes, only item changes are
    ''' written, through WatchList_DB_UpdateListItems; on no, a pending summary change goes to
    ''' WatchList_SummaryChangeNotSaved. The result is True whatever the answer, and False only on
    ''' an exception.
    ''' </summary>
    Private Function saveIfChanged() As Boolean

        Try
            If _isWLItemsChanged Or _isWLSummaryDefChanged Then
                If Prompt_performSaveWatchListBeforeChange() Then
                    If _isWLItemsChanged Then
                        WatchList_DB_UpdateListItems()
                    End If
                Else
                    If _isWLSummaryDefChanged Then
                        WatchList_SummaryChangeNotSaved()
                    End If
                End If
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Copies each grid row's OrderSeq into ordering_seq of the first item row with the same
    ''' asset_UUID, zero-padded to four digits, so 7 becomes "0007". Grid rows with no matching item
    ''' are skipped. The dataset is changed in place, and False means an exception stopped the loop,
    ''' possibly after some rows were written.
    ''' </summary>
    Private Function Update_OrderSeqInDataset(ByRef watchlist_items_dataset As DataSet) As Boolean
        Try
            ' The loop walks the sheet's bound data source rather than the cells, so each data row
            ' must carry a "tag" column holding a TagDataTreeList.
            For Each current_row As DataRow In _sheetView.DataSource.rows
                Dim tag As TagDataTreeList = current_row("tag")
                Dim find_rows As DataRow() = watchlist_items_dataset.Tables("item").Select("asset_UUID='" & tag.asset_UUID & "'")
                If find_rows.Length > 0 Then
                    find_rows(0)("ordering_seq") = Format(current_row("OrderSeq"), "0000")
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region


End Class
End Namespace
