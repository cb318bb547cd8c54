' Sorts the watch list grid and adds or removes its items. Before each column sort, every sort
' arrow is cleared. After the sort, a click on a displayed date column is redone on the matching
' "GMT" column, and the arrow is put back on the displayed column. The direction is tracked in
' _lastColumnSortedIndex and _lastColumnSortedAscending. Adding items appends rows to the "data"
' table of _selectedWatchListLayoutDataDS for entries beyond the rows already shown, or loads the
' whole list when the grid has no data source. Removing items refills the list and moves the
' selection up one row.
Imports FarPoint.Win.Spread.Model
Imports ZenroLin
Imports ScottPlot.Styles
Imports belmemex.util
Namespace belmemex.assetmanager

Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm



    ''' <summary>
    ''' Runs before the grid sorts and clears every column's arrow, so only the column chosen in
    ''' WatchListPostColumnSort shows one. Errors are ignored.
    ''' </summary>
    Private Sub WatchListPreColumnSort(sender As Object, e As FarPoint.Win.Spread.AutoSortingColumnEventArgs) Handles fpList.AutoSortingColumn
        Try
            For Each c As FarPoint.Win.Spread.Column In fpList.ActiveSheet.Columns
                c.SortIndicator = SortIndicator.None
                c.ShowSortIndicator = False

            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs after the grid sorts. A sort on a displayed date column is redone on the column whose
    ''' label is that label plus " GMT". The GMT branch then moves the arrow back to the displayed
    ''' column. Errors are swallowed, leaving the grid as the last sort left it.
    ''' </summary>
    Private Sub WatchListPostColumnSort(sender As Object, e As FarPoint.Win.Spread.AutoSortedColumnEventArgs) Handles fpList.AutoSortedColumn

        ' Stays 0 when no column carries the GMT label, in which case column 0 is the one
        ' re-sorted.
        Dim getDateColumnIndex As Integer = 0

        Dim tempDT As New DataTable
        Try
            ' Label of the companion column, e.g. "Last MCE Test Date GMT" for "Last MCE Test
            ' Date", built through the translated format.
            Dim tempColumnlabel As String = MultiLang.TranslateFormat("{0} GMT", sender.activesheet.columns(e.Column).Label)
            If (sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Emax Test Date") _
                Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last MCE Test Date") _
                Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Health Level Change") _
                    ) Then

                ' The direction toggles on repeated clicks of the same column and starts ascending
                ' on a new one. The first click sorts ascending, the second descending, the third
                ' ascending again.
                If e.Column = _lastColumnSortedIndex And _lastColumnSortedAscending = False Then
                    _lastColumnSortedAscending = True
                ElseIf e.Column = _lastColumnSortedIndex Then
                    _lastColumnSortedAscending = False
                Else
                    _lastColumnSortedAscending = True
                End If
                _lastColumnSortedIndex = e.Column


                'get the actual date index
                For Each col As FarPoint.Win.Spread.Column In sender.activesheet.columns
                    If col.Label = tempColumnlabel Then
                        getDateColumnIndex = col.Index
                        Exit For
                    End If
                Next

                ' Sorts the GMT column in the direction chosen above, instead of the order the
                ' grid just applied to the displayed text.
                sender.activesheet.autosortcolumn(getDateColumnIndex, _lastColumnSortedAscending)


            ElseIf (sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Emax Test Date GMT") _
                    Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last MCE Test Date GMT") _
                    Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Health Level Change GMT")
                    ) Then
                ' Reached when a GMT column is sorted, such as by the call above. The arrow goes
                ' on the displayed column stored in _lastColumnSortedIndex, not on the GMT column
                ' itself.
                sender.activesheet.columns(_lastColumnSortedIndex).ShowSortIndicator = True
                If _lastColumnSortedAscending Then
                    sender.activesheet.columns(_lastColumnSortedIndex).sortIndicator = SortIndicator.Ascending
                Else
                    sender.activesheet.columns(_lastColumnSortedIndex).sortIndicator = SortIndicator.Descending
                End If
            ElseIf e.Ascending Then
                sender.activesheet.columns(e.Column).SortIndicator = SortIndicator.Ascending
                sender.activesheet.columns(e.Column).ShowSortIndicator = True
                _lastColumnSortedAscending = True
                _lastColumnSortedIndex = e.Column
            Else
                sender.activesheet.columns(e.Column).SortIndicator = SortIndicator.Descending
                sender.activesheet.columns(e.Column).ShowSortIndicator = True
                _lastColumnSortedAscending = False
                _lastColumnSortedIndex = e.Column
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Appends rows for new watch list entries. Returns True, or False if anything throws. With a
    ''' data source present, only rows beyond the current count are built; otherwise the whole list
    ''' is loaded and the first row selected. Both paths call listChanged(True).
    ''' </summary>
    Private Function WatchList_AddNewItems() As Boolean
        Try
            If _sheetView.DataSource IsNot Nothing Then 'case where watchlist has at least one item
                Dim latest_chg_DS As New DataSet
                Dim latest_test_dateDS As New DataSet
                ' Both lookups run once for the whole selected item set and are filtered per asset
                ' by UUID below.
                latest_test_dateDS = PdO.getAssetLastTestDateByHealthLevel(True, , _selectedWatchlistItemsDS)
                latest_chg_DS = PdO.getAssetLastHealthLevelChange(True, , _selectedWatchlistItemsDS)
                Dim status As String
                Dim rowLatestChg As DataRow()
                Dim rowLatestTestDate As DataRow()
                Dim row As DataRow
                Dim new_row As DataRow
                Dim new_watchlist_row As DataRow()
                Dim newWatch_row As DataRow
                Dim asset_orderseq As Integer
                Dim dataItm As TagDataTreeList

                row = _selectedWatchListLayoutDataDS.Tables("data").NewRow
                ' Number of rows already shown. Entries whose ordering_seq compares greater than
                ' it as zero-padded text are treated as new; e.g. with 3 rows the filter is
                ' ordering_seq > '0003', taken in ascending order.
                Dim ts As Short = _selectedWatchListLayoutDataDS.Tables("data").Rows.Count
                new_watchlist_row = _selectedWatchlistItemsDS.Tables("item").Select("ordering_seq >'" & Format(ts, "0000") & "'", "ordering_seq ASC")
                For Each newWatch_row In new_watchlist_row
                    new_row = _selectedWatchListLayoutDataDS.Tables("data").NewRow
                    asset_orderseq = CInt(newWatch_row("ordering_seq"))
                    new_row("OrderSeq") = asset_orderseq
                    dataItm = New TagDataTreeList
                    dataItm.asset_org_site = CStr(newWatch_row("asset_org_site"))
                    dataItm.asset_UUID = newWatch_row("asset_UUID").ToString
                    dataItm.as_db_site = CStr(newWatch_row("as_db_site"))
                    dataItm.as_db_id = CStr(newWatch_row("as_db_id"))
                    dataItm.ordering_seq = CStr(asset_orderseq)

                    ' A matching health-change row fills the asset's data and marks it
                    ' AccessGranted. No match marks it Deleted.
                    rowLatestChg = latest_chg_DS.Tables("q_belmemex_last_health_level_change").Select("asset_UUID = '" & newWatch_row("asset_UUID").ToString & "'")
                    If rowLatestChg.Length >= 1 Then
                        new_row("AssetType") = rowLatestChg(0)("belmemex_as_type_name")
                        new_row("AssetName") = rowLatestChg(0)("user_tag_ident")

                        dataItm.name = CStr(rowLatestChg(0)("user_tag_ident"))
                        ' Tech class '2' feeds the Emax column and '1' the MCE column, and only
                        ' the first match is used. Dates are cut to their first 19 characters
                        ' before conversion for display.
                        rowLatestTestDate = latest_test_dateDS.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & newWatch_row("asset_UUID").ToString & "' AND belmemex_tech_class_id = '2'")
                        If rowLatestTestDate.Length = 0 Then
                            status = MultiLang.Translate("No Emax")
                        Else
                            status = rowLatestTestDate(0)("Latest_Test_Date").Substring(0, 19)
                            status = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(status)
                        End If
                        new_row("LastEmaxTestDate") = status
                        rowLatestTestDate = latest_test_dateDS.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & newWatch_row("asset_UUID").ToString & "' AND belmemex_tech_class_id = '1'")
                        If rowLatestTestDate.Length = 0 Then
                            status = MultiLang.Translate("No MCE")
                        Else
                            status = rowLatestTestDate(0)("Latest_Test_Date").Substring(0, 19)
                            status = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(status)
                        End If
                        new_row("LastMCETestDate") = status
                        ' A null last change leaves the cell empty instead of converting it.
                        If rowLatestChg(0)("lc_gmt_last_health_level_chg") IsNot DBNull.Value Then
                            status = rowLatestChg(0)("lc_gmt_last_health_level_chg").Substring(0, 19)

                            status = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(status)

                        Else
                            status = ""
                        End If
                        new_row("LastHealthLevelChange") = status
                        ' If CStr throws on the criticality value, such as on a null, the cell
                        ' falls back to NOT_ASSIGNED.
                        Try
                            status = CStr(rowLatestChg(0)("criticality"))
                        Catch ex As Exception
                            status = NOT_ASSIGNED
                        End Try
                        new_row("Criticality") = status
                        new_row("Health") = rowLatestChg(0)("belmemex_health_name")
                        new_row("ImageIndex") = rowLatestChg(0)("lc_health_level_id")
                        new_row("AssetLocation") = ""

                        dataItm.asset_available = True
                        dataItm.asset_segmentsite = CStr(rowLatestChg(0)("segment_site"))
                        dataItm.asset_segment_uuid = rowLatestChg(0)("segment_uuid").ToString()
                        dataItm.lc_health_level_id = CStr(rowLatestChg(0)("lc_health_level_id"))
                        dataItm.belmemex_health_name = CStr(rowLatestChg(0)("belmemex_health_name"))
                        dataItm.as_type_code = CStr(rowLatestChg(0)("as_type_code"))
                        dataItm.belmemex_as_type_id = CStr(rowLatestChg(0)("belmemex_as_type_id"))
                        dataItm.lc_color_code = CStr(rowLatestChg(0)("lc_color_code"))
                        dataItm.lc_aa_tmp_id = CStr(rowLatestChg(0)("lc_aa_tmp_id"))
                        dataItm.lc_aa_local_as = CStr(rowLatestChg(0)("lc_aa_local_as"))
                        dataItm.rowStatus = TagDataTreeList.AssetRowStatus.AccessGranted
                        ' The health icon comes from the level id through
                        ' getImageForWatchListHealthLevel.
                        dataItm.healthImage = getImageForWatchListHealthLevel(rowLatestChg(0)("lc_health_level_id"))

                    Else
                        ' Deleted asset: the name is taken from the watch list entry itself, and
                        ' every data column shows NOT_AVAILABLE.
                        dataItm.asset_org_site = CStr(newWatch_row("asset_org_site"))
                        dataItm.asset_UUID = newWatch_row("asset_UUID").ToString
                        dataItm.name = CStr(newWatch_row("name"))
                        dataItm.asset_available = False
                        dataItm.healthImage = Nothing
                        'data row getting filled in with information that signifies some kind of asset on the list was deleted
                        new_row("OrderSeq") = asset_orderseq
                        new_row("AssetType") = NOT_AVAILABLE
                        new_row("AssetName") = newWatch_row("name")
                        new_row("LastEmaxTestDate") = NOT_AVAILABLE
                        new_row("LastMCETestDate") = NOT_AVAILABLE
                        new_row("LastHealthLevelChange") = NOT_AVAILABLE
                        new_row("Criticality") = NOT_AVAILABLE
                        new_row("Health") = NOT_AVAILABLE
                        new_row("AssetLocation") = NOT_AVAILABLE

                        dataItm.rowStatus = TagDataTreeList.AssetRowStatus.Deleted
                    End If
                    ' The TagDataTreeList is stored in the row, so each row carries the asset's
                    ' identifiers and status along with its display values.
                    new_row("Tag") = dataItm

                    _selectedWatchListLayoutDataDS.Tables("data").Rows.Add(new_row)
                Next

                ' Only the appended rows, starting at index ts, are formatted and selected. For
                ' example, 3 old rows plus 2 new gives start 3 and count 2.
                fpList_FormatColumns(ts)
                fpList_SelectionManuallyChange(ts, _selectedWatchListLayoutDataDS.Tables("data").Rows.Count - ts)
            Else 'case where watchlist has no items
                ' With no data source, the grid is filled from scratch and then row 0 is selected.
                If _selectedWatchlistItemsDS.Tables.Contains("item") Then
                    Dim load_Ok As Boolean = WatchList_FillWatchList(False)
                    If load_Ok Then
                        WatchList_Load_dsWatchList()
                    End If
                    fpList_SelectionManuallyChange(0, 1)
                End If
            End If
            listChanged(True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Refills and reloads the watch list from _selectedWatchlistItemsDS when its "item" table
    ''' exists. Returns True, or False on any exception.
    ''' </summary>
    Private Function WatchList_RemoveItems() As Boolean
        Try

            If _selectedWatchlistItemsDS.Tables.Contains("item") Then
                Dim selected_rows() As FarPoint.Win.Spread.Model.CellRange
                ' Selections are captured before the list is refilled and reloaded.
                selected_rows = _sheetView.GetSelections
                Dim load_Ok As Boolean = WatchList_FillWatchList(True)
                If load_Ok Then
                    WatchList_Load_dsWatchList()
                End If
                ' Selects the row above the first selected range, clamped to 0; e.g. a selection
                ' starting at row 4 leads to row 3. With no selection, the index access throws and
                ' the method returns False.
                Dim ts As Int16 = CShort(selected_rows(0).Row - 1)
                If ts < 0 Then ts = 0
                'Send args for last row selected
                fpList_SelectionManuallyChange(ts, 1)
                TreeSelectionChanged_UpdateButtons()
                listChanged(True)
                ' The next ordering sequence follows the remaining item count; e.g. 5 items left
                ' gives 6.
                _orderseq = _selectedWatchlistItemsDS.Tables("item").Rows.Count + 1
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resolves a file name against _assemblyLocation.
    ''' </summary>
    Private Function FullPathLocation(ByVal file_name As String) As String
        Return System.IO.Path.Combine(_assemblyLocation, file_name)
    End Function
    ''' <summary>
    ''' Maps a health level to an ImageList1 icon: 5 gives index 4, 4 gives 5, 3 gives 6, 2 gives 7,
    ''' and any other value, including 1 and 0, gives 8. Returns Nothing if the image lookup throws.
    ''' </summary>
    Private Function getImageForWatchListHealthLevel(ByVal rank_int As Short) As Image
        Try
            Dim retImage As Image

            Select Case rank_int

                Case 5
                    retImage = ImageList1.Images(4)
                Case 4
                    retImage = ImageList1.Images(5)
                Case 3
                    retImage = ImageList1.Images(6)
                Case 2
                    retImage = ImageList1.Images(7)
                Case Else
                    retImage = ImageList1.Images(8)
            End Select
            Return retImage
        Catch ex As Exception
            Return Nothing
        End Try
    End Function


End Class
End Namespace
