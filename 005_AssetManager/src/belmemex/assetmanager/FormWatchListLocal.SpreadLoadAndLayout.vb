' Builds a watch list's asset grid in a FarPoint Spread sheet, saves an edited watch list and
' formats an asset tooltip. createSelectedWLLayoutDataSet makes a dataset holding a "layout"
' table, which describes each grid column, and an empty "data" table for asset rows, and fills the
' layout through fillSelectedWLTableLayoutDataSet and AddLayoutRow. That layout must exist before
' loadSpreadWithSelectedWatchlistAssets runs, because that method binds the sheet to the data
' table and configures columns by position from the layout rows. The column index fields it
' records, such as _colHealthImage and _colEMAXDate, are shared form state used for cell types and
' sorting. watchList_DB_UpdateListItems stores the selected list's items as XML in the watch list
' row and posts it, and getRTFAssetSummary builds rich text for one asset row.
Imports FarPoint.Win.Spread
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormWatchListLocal
    Inherits Global.belmemex.util.BelmemexForm

#Region "Private Variables"

#End Region

#Region "Method"
    ''' <summary>
    ''' Configures the columns from the layout table, then styles cells row by row, optionally drops
    ''' deleted rows, applies default widths on the first auto-sized load and reapplies the last
    ''' sort. Columns are addressed by position, so layout OrderSeq values must run 1, 2, 3 and so
    ''' on without gaps for column i to match the layout row with OrderSeq i+1.
    ''' </summary>
    Private Sub loadSpreadWithSelectedWatchlistAssets()
        Dim sortAscending As Boolean
        Dim verticleAlignment As String
        Dim tempI As Integer

        Dim watchListDataItemIndex As Short = 0
        ' Sorting by OrderSeq makes the loop index equal OrderSeq minus one: the ImageIndex row
        ' (OrderSeq 1) configures column 0, and HealthImage (OrderSeq 3) configures column 2.
        Dim layout_datarows As DataRow() = _selectedWatchListLayoutDataDS.Tables("layout").Select("", "OrderSeq Asc") 'this will be sorted by OrderSeq column ascendingly
        _sheetView.ColumnHeaderVisible = True
        _sheetView.DataSource = Nothing
        _sheetView.DataSource = _selectedWatchListLayoutDataDS.Tables("data")
        _sheetView.AutoGenerateColumns = False

        For Each row_datarow As DataRow In layout_datarows
            ' Each sheet column is bound to the data column named in the layout, and its
            ' visibility comes from IsShowing, so hidden columns such as Tag stay bound but
            ' unseen.
            _sheetView.Columns(watchListDataItemIndex).DataField = row_datarow("DataColumnName")
            _sheetView.Columns(watchListDataItemIndex).Label = row_datarow("DisplayName")
            _sheetView.Columns(watchListDataItemIndex).Visible = row_datarow("IsShowing")
            'set column vartical alignment
            verticleAlignment = row_datarow("VerticleAlignment")
            ' Only these four lowercase strings are recognized; the empty string that AddLayoutRow
            ' stores by default matches nothing and leaves the column's current alignment.
            Select Case verticleAlignment
                Case "top"
                    _sheetView.Columns(watchListDataItemIndex).VerticalAlignment = CellVerticalAlignment.Top
                Case "bottom"
                    _sheetView.Columns(watchListDataItemIndex).VerticalAlignment = CellVerticalAlignment.Bottom
                Case "center"
                    _sheetView.Columns(watchListDataItemIndex).VerticalAlignment = CellVerticalAlignment.Center
                Case "general"
                    _sheetView.Columns(watchListDataItemIndex).VerticalAlignment = CellVerticalAlignment.General
                Case Else
                    'nth
            End Select
            'set column horizontal alignment
            verticleAlignment = row_datarow("HorizontalAlignment")
            Select Case verticleAlignment
                Case "left"
                    _sheetView.Columns(watchListDataItemIndex).HorizontalAlignment = CellHorizontalAlignment.Left
                Case "right"
                    _sheetView.Columns(watchListDataItemIndex).HorizontalAlignment = CellHorizontalAlignment.Right
                Case "center"
                    _sheetView.Columns(watchListDataItemIndex).HorizontalAlignment = CellHorizontalAlignment.Center
                Case "general"
                    _sheetView.Columns(watchListDataItemIndex).HorizontalAlignment = CellHorizontalAlignment.General
                Case Else
                    'nth
            End Select

            ' Records where the special columns landed so later steps can address them by index; a
            ' column missing from the layout leaves its field at whatever value it held before.
            Select Case CStr(row_datarow("DataColumnName"))
                Case "HealthImage"
                    _colHealthImage = watchListDataItemIndex
                Case "Health"
                    _colHealthCaption = watchListDataItemIndex
                Case "ImageIndex"
                    _colHealthImageIndex = watchListDataItemIndex
                Case "OrderSeq"
                    With _sheetView.Columns(watchListDataItemIndex)
                        .Width = 60
                        .Resizable = False
                        .HorizontalAlignment = CellHorizontalAlignment.Center
                        .VerticalAlignment = CellVerticalAlignment.Center
                    End With
                    _colOrderSeq = watchListDataItemIndex
                    ' Only while the sheet is still auto-sizing, which is the first load because
                    ' that flag is cleared further down, does the order column become the sort
                    ' key; later loads keep the last sorted column.
                    If _sheetView.DataAutoSizeColumns Then _colLastSortedColumn = watchListDataItemIndex
                Case "LastEmaxTestDate"
                    _colEMAXDate = watchListDataItemIndex
                Case "LastMCETestDate"
                    _colMCEDate = watchListDataItemIndex
                Case "LastHealthLevelChange"
                    ' On the first auto-sized load, the default-width pass below raises this to
                    ' 250, because this column's layout row asks for 250 and 120 is smaller.
                    _sheetView.Columns(watchListDataItemIndex).Width = 120
                    _colHealthChangeDate = watchListDataItemIndex
                Case "Tag"
                    _colTag = watchListDataItemIndex
                Case "AssetLocation"
                    _colAssetLocation = watchListDataItemIndex
                Case Else
                    'nth
            End Select
            watchListDataItemIndex += 1
        Next

        'Add CellTypes on the EMAX, MCE and ChangeDate columns
        Dim DateTimeCellTypeGMT As New FarPoint.Win.Spread.CellType.DateTimeCellType
        DateTimeCellTypeGMT.DateTimeFormat = FarPoint.Win.Spread.CellType.DateTimeFormat.UserDefined
        With _sheetView.Columns(_colEMAXDate)
            .CellType = New FarPoint.Win.Spread.CellType.DateTimeCellType
            .CellType = DateTimeCellTypeGMT
        End With
        With _sheetView.Columns(_colMCEDate)
            .CellType = New FarPoint.Win.Spread.CellType.DateTimeCellType
            .CellType = DateTimeCellTypeGMT
        End With
        With _sheetView.Columns(_colHealthChangeDate)
            .CellType = New FarPoint.Win.Spread.CellType.DateTimeCellType
            .CellType = DateTimeCellTypeGMT
        End With

        ' Data rows are walked in OrderSeq order, on the premise that sheet row n holds the n-th
        ' row of this sorted array.
        Dim watchListDataRows As DataRow() = _selectedWatchListLayoutDataDS.Tables("data").Select("", "OrderSeq Asc") 'this will be sorted by OrderSeq column ascendingly
        watchListDataItemIndex = 0
        For Each watchListDataRow As DataRow In watchListDataRows
            'change the display image in spreadsheet.
            With _sheetView.Cells(watchListDataItemIndex, _colHealthImage)
                .CellType = New FarPoint.Win.Spread.CellType.GeneralCellType
                If watchListDataRow("tag").healthImage Is Nothing = False Then
                    Dim healthImage As Image = watchListDataRow("tag").healthImage
                    Dim cellBackgroundPicture As New FarPoint.Win.Picture(healthImage)
                    CType(.CellType, FarPoint.Win.Spread.CellType.GeneralCellType).BackgroundImage = cellBackgroundPicture
                End If
            End With
            With _sheetView.Cells(watchListDataItemIndex, _colEMAXDate)
                .CellType = New FarPoint.Win.Spread.CellType.DateTimeCellType
                .CellType = DateTimeCellTypeGMT
            End With
            With _sheetView.Cells(watchListDataItemIndex, _colMCEDate)
                .CellType = New FarPoint.Win.Spread.CellType.DateTimeCellType
                .CellType = DateTimeCellTypeGMT
            End With
            With _sheetView.Cells(watchListDataItemIndex, _colHealthChangeDate)
                .CellType = New FarPoint.Win.Spread.CellType.DateTimeCellType
                .CellType = DateTimeCellTypeGMT
            End With
            'filter out the deleted items according to the user's selection.
            'currently this feature is only enabled on the local version.
            If cbFilterAssets.Checked And watchListDataRow("tag").rowstatus = 2 Then
                ' The index is not advanced after a removal, so the next data row is styled at the
                ' same sheet position; if data row 3 is removed, data row 4 is styled at sheet row
                ' 3.
                _sheetView.Rows.Remove(watchListDataItemIndex, 1)
            Else
                watchListDataItemIndex += 1
            End If
        Next


        ' The image column is narrowed and centred after the row pass so that it shows just the
        ' icon.
        With _sheetView.Columns(_colHealthImage)
            .Width = 24
            .Resizable = False
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = CellVerticalAlignment.Center
        End With

        _sheetView.Columns(-1).AllowAutoSort = True

        ' Every column is enabled one by one, so a click on any header can sort by that column.
        For watchListDataItemIndex = 0 To _sheetView.Columns.Count - 1
            _sheetView.Columns(watchListDataItemIndex).AllowAutoSort = True
        Next
        ' This block runs only while auto-sizing is on, and it turns auto-sizing off, so default
        ' widths are applied once and later reloads skip it. Each layout row maps to column
        ' OrderSeq minus one.
        If _sheetView.DataAutoSizeColumns Then
            _sheetView.DataAutoSizeColumns = False
            For Each row_datarow As DataRow In layout_datarows
                watchListDataItemIndex = row_datarow("OrderSeq") - 1
                tempI = row_datarow("defColumnWidth")
                ' A width of 0 is skipped explicitly, and negative widths, such as the -1 default
                ' from AddLayoutRow, match no case. A positive width only widens: an auto-sized
                ' AssetName column of 180 becomes 250, while one of 300 stays 300.
                Select Case tempI
                    Case 0
                        'dont do anything
                    Case Is > 0
                        If _sheetView.Columns(watchListDataItemIndex).Width < row_datarow("defColumnWidth") Then
                            _sheetView.Columns(watchListDataItemIndex).Width = row_datarow("defColumnWidth")
                        End If
                End Select
            Next
            _sheetView.ClearSelection()
        End If

        Dim sortItems As New ArrayList()

        ' sortAscending starts False, so any stored direction other than Ascending sorts
        ' descending. All rows are sorted by _colLastSortedColumn, and that column shows the sort
        ' indicator.
        If _lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending Then sortAscending = True
        sortItems.Add(New SortInfo(_colLastSortedColumn, sortAscending))
        Dim sortInfoArray() As SortInfo = sortItems.ToArray(GetType(SortInfo))
        _sheetView.SortRows(0, _sheetView.RowCount, sortInfoArray)
        _sheetView.Columns.Default.ShowSortIndicator = True
        _sheetView.Columns(_colLastSortedColumn).ShowSortIndicator = True
    End Sub
    ''' <summary>
    ''' Recreates the dataset from scratch, discarding any earlier layout and data. The "layout"
    ''' columns match the names loadSpreadWithSelectedWatchlistAssets reads, and the "data" column
    ''' names match the layout's DataColumnName values, which is what lets the binding by DataField
    ''' work. The method then fills the layout.
    ''' </summary>
    Private Function createSelectedWLLayoutDataSet() As Boolean
        _selectedWatchListLayoutDataDS = New DataSet("WatchList")

        'add layout table to the dataset
        Dim datatbl As DataTable = New DataTable("layout")
        datatbl.Columns.Add(New DataColumn("OrderSeq", Type.GetType("System.Int16"), ""))
        datatbl.Columns.Add(New DataColumn("DataColumnName", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("IsShowing", Type.GetType("System.Boolean"), ""))
        datatbl.Columns.Add(New DataColumn("HorizontalAlignment", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("VerticleAlignment", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("defColumnWidth", Type.GetType("System.Int16"), ""))
        _selectedWatchListLayoutDataDS.Tables.Add(datatbl)

        'add data table to the dataset
        datatbl = New DataTable("data")
        datatbl.Columns.Add(New DataColumn("OrderSeq", Type.GetType("System.Int16"), ""))
        datatbl.Columns.Add(New DataColumn("AssetType", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("AssetName", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("LastEmaxTestDate", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("LastMCETestDate", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("LastHealthLevelChange", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("Criticality", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("Health", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("AssetLocation", Type.GetType("System.String"), ""))
        ' Tag holds an object whose healthImage and rowstatus members are read late bound when the
        ' sheet is loaded.
        datatbl.Columns.Add(New DataColumn("Tag", Type.GetType("System.Object"), "")) 'to get display image.
        datatbl.Columns.Add(New DataColumn("HealthImage", Type.GetType("System.Object"), "")) 'to get display image.
        datatbl.Columns.Add(New DataColumn("ImageIndex", Type.GetType("System.Int16"), "")) 'to get display image.
        ' The three GMT string columns are listed in the layout as hidden columns.
        datatbl.Columns.Add(New DataColumn("LastEmaxTestDateGMT", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("LastMCETestDateGMT", Type.GetType("System.String"), ""))
        datatbl.Columns.Add(New DataColumn("LastHealthLevelChangeGMT", Type.GetType("System.String"), ""))
        _selectedWatchListLayoutDataDS.Tables.Add(datatbl)

        fillSelectedWLTableLayoutDataSet()
    End Function
    ''' <summary>
    ''' Adds one layout row per grid column in display order. AddLayoutRow increments ordering_seq
    ''' through ByRef, so the fifteen calls get OrderSeq 1 to 15 without gaps, which the
    ''' column-position mapping relies on. Reordering these calls reorders the grid columns. The
    ''' method always returns True.
    ''' </summary>
    Private Function fillSelectedWLTableLayoutDataSet() As Boolean
        Dim ordering_seq As Short
        Dim layout_Datatable As DataTable
        ordering_seq = 1
        layout_Datatable = _selectedWatchListLayoutDataDS.Tables("layout")

        ' Hidden columns get a single-space label. Empty alignment strings leave alignment
        ' unchanged, and a width of -1 means no default width is applied.
        AddLayoutRow(layout_Datatable, ordering_seq, "ImageIndex", " ", False, "", "", -1)
        AddLayoutRow(layout_Datatable, ordering_seq, "OrderSeq", MultiLang.Translate("Order"), False, "center", "center")
        AddLayoutRow(layout_Datatable, ordering_seq, "HealthImage", " ", True)
        AddLayoutRow(layout_Datatable, ordering_seq, "AssetName", MultiLang.Translate("Name"), True, "", "", 250)
        AddLayoutRow(layout_Datatable, ordering_seq, "AssetType", MultiLang.Translate("Type"), True)
        AddLayoutRow(layout_Datatable, ordering_seq, "AssetLocation", MultiLang.Translate("Location"), True)
        AddLayoutRow(layout_Datatable, ordering_seq, "Criticality", MultiLang.Translate("Criticality"), True, "center", "center")
        AddLayoutRow(layout_Datatable, ordering_seq, "LastHealthLevelChange", MultiLang.Translate("Last Health Level Change"), True, "", "", 250)
        AddLayoutRow(layout_Datatable, ordering_seq, "LastEmaxTestDate", MultiLang.Translate("Last Emax Test Date"), False, "", "", 150)
        AddLayoutRow(layout_Datatable, ordering_seq, "LastMCETestDate", MultiLang.Translate("Last MCE Test Date"), False, "", "", 150)
        AddLayoutRow(layout_Datatable, ordering_seq, "Health", "Health", False)
        AddLayoutRow(layout_Datatable, ordering_seq, "Tag", "Tag", False)
        AddLayoutRow(layout_Datatable, ordering_seq, "LastEmaxTestDateGMT", "Last Emax Test Date GMT", False)
        AddLayoutRow(layout_Datatable, ordering_seq, "LastMCETestDateGMT", "Last MCE Test Date GMT", False)
        AddLayoutRow(layout_Datatable, ordering_seq, "LastHealthLevelChangeGMT", "Last Health Level Change GMT", False)
        Return True

    End Function

    ''' <summary>
    ''' ordering_seq is ByRef and is incremented after the row is added, so each call uses the
    ''' current number and hands the next one to the caller's following call.
    ''' </summary>
    Private Sub AddLayoutRow(ByRef layout_datatable As DataTable, ByRef ordering_seq As Short, col_name As String, display_name As String, is_showing As Boolean, Optional horizontal_alignment As String = "", Optional verticle_alignment As String = "", Optional def_column_width As Short = -1)
        Dim layout_row As DataRow

        layout_row = layout_datatable.NewRow()
        layout_row("OrderSeq") = ordering_seq
        layout_row("DataColumnName") = col_name
        layout_row("DisplayName") = display_name
        layout_row("IsShowing") = is_showing
        layout_row("HorizontalAlignment") = horizontal_alignment
        layout_row("VerticleAlignment") = verticle_alignment
        layout_row("defColumnWidth") = def_column_width 'default column width. -1: dont care
        layout_datatable.Rows.Add(layout_row)
        ordering_seq += 1
    End Sub

    ''' <summary>
    ''' Saves the selected MyList watch list: it copies the items dataset, refreshes order numbers
    ''' if items changed, stores the XML in the watch list row marked as pending, and posts it for
    ''' the current site. Any exception, including one from a Nothing SelectedNode, ends in the
    ''' generic failure message, and Finally always restores the cursor and clears _runningActivity.
    ''' </summary>
    Sub watchList_DB_UpdateListItems()
        Try
            If TreeViewLeft.SelectedNode.IsSelected Then
                If _wlActiveTreeViewTag.treetype = selectedTreeItemTypes.MyList Then
                    Me.Cursor = Cursors.WaitCursor
                    _runningActivity = True
                    Dim tempDS As New DataSet
                    ' tempDS starts as the schema-loaded dataset but is replaced by a copy of the
                    ' current items whenever those have tables, so edits to tempDS leave
                    ' _selectedWatchlistItemsDS untouched.
                    loadWatchListXSD(tempDS)
                    If _selectedWatchlistItemsDS.Tables.Count > 0 Then tempDS = _selectedWatchlistItemsDS.Copy

                    '------------harvest the new watchlist datarows from treenodes of currently selected watchlist
                    If _isWLItemsChanged Then
                        Update_OrderSeqInDataset(tempDS)
                    End If
                    If _selectedWatchlistItemsDS.Tables.Count > 0 Then
                        ' Only the first row of the watch list table is updated; if that table is
                        ' empty, the lookup throws and control reaches the catch.
                        Dim t As DataRow = _selectedWatchListDS.Tables("q_belmemex_watch_list").Rows(0)
                        t("data_value") = tempDS.GetXml
                        t("lc_IsPending") = 2 '2: modified, not uploaded
                    End If

                    ' Changes are accepted and the list is marked unchanged only when posting
                    ' returns True; on False the row stays modified with lc_IsPending 2, and no
                    ' message is shown.
                    If MyBase.PdO.PostWatchListChanges(_selectedWatchListDS, MyBase.UI.activeSelection.site.site_code) = True Then
                        Me._selectedWatchListDS.AcceptChanges()     'accept changes in RAM DB after success updates in CMMS DB
                        Me.listChanged(False)
                    End If
                Else
                    MessageBox.Show(MultiLang.Translate("Please select a WatchList under 'MyList'."))
                End If
            Else
                MessageBox.Show(MultiLang.Translate("Please select a WatchList."))
            End If

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Couldn't save new WatchList to DataBase."))
        Finally
            Me.Cursor = Cursors.Default
            _runningActivity = False
        End Try
    End Sub

    ''' <summary>
    ''' Builds a bold-label and regular-value summary from the first element of watchlist_datarow
    ''' plus a location lookup. rich_text_box is ByRef and is replaced with a new box, so the caller
    ''' gets a new instance. On any failure, such as an empty array, a missing column or an asset
    ''' table with no rows, the caller gets a fresh empty box and the partial text is discarded.
    ''' </summary>
    Private Sub getRTFAssetSummary(ByVal watchlist_datarow() As DataRow, ByVal asset_tree_list_tag As TagDataTreeList, ByRef rich_text_box As RichTextBox)
        Try
            Dim asset_datasets As DataSet
            Dim locationValue As String
            rich_text_box = New RichTextBox
            'this is the tooltip for screen asset icons
            formattingRTFString(rich_text_box, MultiLang.Translate("Order Position : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("OrderSeq").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            ' A vbCr is appended at the caret after each value so that the next label starts on a
            ' new line.
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Type : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("AssetType").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr


            formattingRTFString(rich_text_box, MultiLang.Translate("Name : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("AssetName").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr


            formattingRTFString(rich_text_box, MultiLang.Translate("Last Emax Test Taken : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("LastEmaxTestDate").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Last MCE Test Taken  : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("LastMCETestDate").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Current Health : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("Health").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Date Health Level Changed : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("LastHealthLevelChange").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Criticality : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            formattingRTFString(rich_text_box, watchlist_datarow(0)("Criticality").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Location : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Bold)
            ' The location is fetched on each call for the asset's site and UUID. A Nothing
            ' result, or a table without lc_location, gives UNKNOWN, and only the first asset row
            ' is read.
            asset_datasets = MyBase.PdO.getAssetsListWithLocation(asset_tree_list_tag.asset_org_site, asset_tree_list_tag.asset_UUID)
            If asset_datasets Is Nothing Then
                locationValue = UNKNOWN
            Else
                If asset_datasets.Tables("asset").Columns.Contains("lc_location") Then
                    locationValue = asset_datasets.Tables("asset").Rows(0)("lc_location")
                Else
                    locationValue = UNKNOWN
                End If

            End If

            formattingRTFString(rich_text_box, locationValue.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, FontStyle.Regular)

        Catch ex As Exception
            rich_text_box = New RichTextBox
        End Try
    End Sub
#End Region


End Class
End Namespace
