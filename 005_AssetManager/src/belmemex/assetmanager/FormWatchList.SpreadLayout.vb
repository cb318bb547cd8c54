' Builds and lays out the watch list spreadsheet from a two-table DataSet: a "layout" table that
' describes each sheet column (position, bound field, caption, visibility, alignment, default
' width) and a "data" table with one row per watched asset. createSelectedWLLayoutDataSet creates
' both tables and fills the layout through watchList_filldsTable_Layout and AddLayoutRow, which
' number the layout rows 0, 1, 2… in call order. WatchList_Load_dsWatchList binds the data table
' to the sheet and applies the layout column by column. It records the indexes of special columns
' in form fields, sets date formats and health images, and re-sorts on the last sorted column.
' fpList_FormatColumns repeats the layout and image pass without rebinding, and
' fpList_SelectionManuallyChange selects rows and runs the form's selection handling.
' _selectedWatchListLayoutDataDS must be built before either layout method runs.
Imports AssetManager.UserInterface
Imports FarPoint.Win.Spread
Imports belmemex.assetmanager
Imports AssetManager.Business.EsriMap
Imports FarPoint.Win.Spread.CellType
Imports belmemex.assetmanager.Business.Watchlist
Imports belmemex.assetmanager.db
Imports belmemex.businesslayer
Imports belmemex.dataaccesslayer
Imports belmemex.loader
Imports belmemex.mapping
Imports belmemex.util
Imports belmemex.vb.db
Imports Utilities
Imports UtilityLibrary
Imports belmemex.assetmanager.Business.Utilities

Namespace belmemex.assetmanager
    Partial Public Class FormWatchList
        Inherits BelmemexForm

#Region "Members Variables"

        'watchlist layout and data tables

#End Region


#Region "Spread Utilities"

        ''' <summary>
        ''' Reapplies the layout table to the already bound sheet and redraws the health images.
        ''' Unlike WatchList_Load_dsWatchList, it does not rebind, set date formats, adjust widths
        ''' or sort, and its Catch rethrows, so failures reach the caller.
        ''' </summary>
        Private Sub fpList_FormatColumns(start_row_int As Short)

            Try
                Dim s As String
                Dim order_seq_short As Short
                Dim layout_datarowQueryResults As DataRow()
                Dim data_datarowQueryResults As DataRow()
                '***********************************************************************
                '* Configure columns in the sheet
                '* You must have extracted data in the "data" table and added an "ImageIndex"
                '* column to the data table so that the images in the ImageList are used
                '* correctly. The ImageIndex values should match the position of the desired
                '* image in the ImageList control
                '***********************************************************************
                layout_datarowQueryResults = _selectedWatchListLayoutDataDS.Tables("layout").Select("", "OrderSeq Asc")
                ' Layout rows come back sorted by OrderSeq, and each OrderSeq is used directly as
                ' the zero-based sheet column index. For example, the HealthImage row, numbered 2
                ' by watchList_filldsTable_Layout, configures sheet column 2.
                For Each dr As DataRow In layout_datarowQueryResults
                    order_seq_short = CShort(dr("OrderSeq"))
                    _sheetView.Columns(order_seq_short).DataField = dr("DataColumnName")
                    _sheetView.Columns(order_seq_short).Label = dr("DisplayName")
                    _sheetView.Columns(order_seq_short).Visible = CBool(dr("IsShowing"))
                    ' Alignment strings are matched case-sensitively. An empty string, which is
                    ' AddLayoutRow's default, or any unknown value falls into Case Else and leaves
                    ' the column's current alignment as it was.
                    s = CStr(dr("VerticleAlignment"))
                    Select Case s
                        Case "top"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.Top
                        Case "bottom"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.Bottom
                        Case "center"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.Center
                        Case "general"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.General
                        Case Else

                    End Select
                    s = CStr(dr("HorizontalAlignment"))
                    Select Case s
                        Case "left"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.Left
                        Case "right"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.Right
                        Case "center"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.Center
                        Case "general"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.General
                        Case Else

                    End Select

                    ' Stores the sheet index of particular fields in form-level fields so other
                    ' code can reach those cells by position. A field absent from the layout
                    ' leaves its index field holding whatever value it had before.
                    Select Case CStr(dr("DataColumnName"))
                        Case "HealthImage"
                            _colHealthImage = order_seq_short
                        Case "Health"
                            _colHealthCaption = order_seq_short
                        Case "ImageIndex"
                            _colHealthImageIndex = order_seq_short

                        Case "OrderSeq"
                            With _sheetView.Columns(order_seq_short)
                                .Width = 60
                                .Resizable = False
                                .HorizontalAlignment = CellHorizontalAlignment.Center
                                .VerticalAlignment = CellVerticalAlignment.Center
                            End With
                            _colOrderSeq = order_seq_short
                            ' WatchList_Load_dsWatchList turns DataAutoSizeColumns off after its
                            ' first pass. After that, this branch no longer runs, and the sort
                            ' column the user last chose is kept.
                            If _sheetView.DataAutoSizeColumns Then
                                _colLastSortedColumn = order_seq_short
                            End If


                        Case "Tag"
                            _colTag = order_seq_short


                        Case "AssetLocation"
                            _colAssetLocation = order_seq_short
                    End Select
                Next

                ' Data rows are walked in OrderSeq order, and OrderSeq is treated as one-based
                ' against zero-based sheet rows: the row with OrderSeq 1 writes to sheet row 0,
                ' and OrderSeq 5 writes to row 4.
                data_datarowQueryResults = _selectedWatchListLayoutDataDS.Tables("data").Select("", "OrderSeq Asc")
                Dim hi As Image
                For Each historyitem_dr As DataRow In data_datarowQueryResults
                    With _sheetView.Cells(CType(historyitem_dr("OrderSeq") - 1, Integer), _colHealthImage)
                        ' Each cell gets its own GeneralCellType, so the background image set
                        ' below belongs to that cell only. Cells whose item has no image keep a
                        ' plain cell type with no picture.
                        .CellType = New GeneralCellType
                        ' The Tag value is read through late binding, so it must be an object that
                        ' exposes healthImage. Any other value raises here, and the exception is
                        ' rethrown below.
                        If historyitem_dr("tag").healthImage IsNot Nothing Then
                            hi = historyitem_dr("tag").healthImage
                            CType(.CellType, GeneralCellType).BackgroundImage = New FarPoint.Win.Picture(hi)
                        End If
                    End With

                Next
                ' After the per-cell pass, the health image column is fixed at 24 units wide, made
                ' non-resizable and centered both ways, sized for an icon rather than text.
                With _sheetView.Columns(_colHealthImage)
                    .Width = 24
                    .Resizable = False
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .VerticalAlignment = CellVerticalAlignment.Center
                End With


            Catch ex As Exception
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Selects row_count whole rows starting at start_row_int (the -1 column arguments mean
        ''' entire rows), then runs the form's selection handling. For example, start 3 with count 2
        ''' selects rows 3 and 4. It returns at once on a count below 1 or an empty sheet, and any
        ''' exception is swallowed.
        ''' </summary>
        Private Sub fpList_SelectionManuallyChange(start_row_int As Short, Optional ByVal row_count As Short = 1)
            Try
                If row_count < 1 Or _sheetView.RowCount = 0 Then Return
                ' Clearing first makes the new range replace the previous selection instead of
                ' being added to it.
                _sheetView.ClearSelection()

                If _sheetView.RowCount <> 0 Then
                    _sheetView.AddSelection(start_row_int, -1, row_count, -1)
                End If


                ' Order matters: the selection is already in place when these two handlers read it
                ' to refresh the form and the asset order text.
                WatchList_SelectionChanged()
                updateAssetOrderTextBasedOnSelectedAsset()


            Catch e As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Full load of the sheet: it rebinds the data table, lays out the columns, sets date
        ''' formats and images, enables auto-sort, applies default widths once and re-sorts.
        ''' Exceptions are swallowed, so a failure part-way leaves the sheet partly configured with
        ''' no error reported.
        ''' </summary>
        Private Sub WatchList_Load_dsWatchList()
            Dim order_seq_short As Short
            Dim s As String
            Dim asc As Boolean
            Dim colL As Integer
            Dim layout_datarowQueryResults As DataRow()
            Dim data_datarowQueryResults As DataRow()
            Dim layout_dr As DataRow
            Dim sinfo As SortInfo()
            Dim scol As ArrayList
            scol = New ArrayList()

            Try

                _sheetView.ColumnHeaderVisible = True
                'Layout the columns from the layout table
                _sheetView.DataSource = Nothing
                ' Clearing DataSource first drops any previous binding before the data table is
                ' bound. Automatic column generation is then switched off, so column setup comes
                ' from the DataField values assigned from the layout table.
                _sheetView.DataSource = _selectedWatchListLayoutDataDS.Tables("data")
                _sheetView.AutoGenerateColumns = False
                layout_datarowQueryResults = _selectedWatchListLayoutDataDS.Tables("layout").Select("", "OrderSeq Asc")
                For Each layout_dr In layout_datarowQueryResults
                    order_seq_short = CShort(layout_dr("OrderSeq"))
                    _sheetView.Columns(order_seq_short).DataField = layout_dr("DataColumnName")
                    _sheetView.Columns(order_seq_short).Label = layout_dr("DisplayName")
                    _sheetView.Columns(order_seq_short).Visible = CBool(layout_dr("IsShowing"))
                    s = CStr(layout_dr("VerticleAlignment"))
                    Select Case s
                        Case "top"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.Top
                        Case "bottom"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.Bottom
                        Case "center"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.Center
                        Case "general"
                            _sheetView.Columns(order_seq_short).VerticalAlignment = CellVerticalAlignment.General
                        Case Else

                    End Select
                    s = CStr(layout_dr("HorizontalAlignment"))
                    Select Case s
                        Case "left"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.Left
                        Case "right"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.Right
                        Case "center"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.Center
                        Case "general"
                            _sheetView.Columns(order_seq_short).HorizontalAlignment = CellHorizontalAlignment.General
                        Case Else

                    End Select

                    Select Case CStr(layout_dr("DataColumnName"))
                        Case "HealthImage"
                            _colHealthImage = order_seq_short
                        Case "Health"
                            _colHealthCaption = order_seq_short
                        Case "ImageIndex"
                            _colHealthImageIndex = order_seq_short

                        Case "OrderSeq"
                            With _sheetView.Columns(order_seq_short)
                                .Width = 60
                                .Resizable = False
                                .HorizontalAlignment = CellHorizontalAlignment.Center
                                .VerticalAlignment = CellVerticalAlignment.Center
                            End With
                            _colOrderSeq = order_seq_short
                            If _sheetView.DataAutoSizeColumns Then
                                _colLastSortedColumn = order_seq_short
                            End If


                        ' The date column indexes are captured only in this method, because only
                        ' this method applies date formats. LastHealthLevelChange gets a width of
                        ' 120 here, before the default-width pass further down.
                        Case "LastEmaxTestDate"
                            _colEMAXDate = order_seq_short
                        Case "LastMCETestDate"
                            _colMCEDate = order_seq_short
                        Case "LastHealthLevelChange"
                            _sheetView.Columns(order_seq_short).Width = 120
                            _colHealthChangeDate = order_seq_short

                        Case "Tag"
                            _colTag = order_seq_short


                        Case "AssetLocation"
                            _colAssetLocation = order_seq_short
                    End Select
                Next
                ' In the data table these dates are strings. One shared DateTimeCellType with the
                ' ShortDate format controls how the sheet displays them, first at column level and
                ' then on every cell.
                Dim dtFormat As CellType.DateTimeCellType = New CellType.DateTimeCellType

                dtFormat.DateTimeFormat = DateTimeFormat.ShortDate
                _sheetView.Columns(_colEMAXDate).CellType = New CellType.DateTimeCellType
                _sheetView.Columns(_colEMAXDate).CellType = dtFormat

                _sheetView.Columns(_colMCEDate).CellType = New CellType.DateTimeCellType
                _sheetView.Columns(_colMCEDate).CellType = dtFormat

                _sheetView.Columns(_colHealthChangeDate).CellType = New CellType.DateTimeCellType
                _sheetView.Columns(_colHealthChangeDate).CellType = dtFormat

                data_datarowQueryResults = _selectedWatchListLayoutDataDS.Tables("data").Select("", "OrderSeq Asc")
                Dim hi As Image
                For Each historyitem_dr As DataRow In data_datarowQueryResults
                    ' Same row mapping as in fpList_FormatColumns: the sheet row is OrderSeq minus
                    ' one, so OrderSeq values must run from 1 up to the number of data rows.
                    With _sheetView.Cells(CType(historyitem_dr("OrderSeq") - 1, Integer), _colHealthImage)
                        .CellType = New GeneralCellType
                        If historyitem_dr("tag").healthImage IsNot Nothing Then
                            hi = historyitem_dr("tag").healthImage
                            CType(.CellType, GeneralCellType).BackgroundImage = New FarPoint.Win.Picture(hi)
                        End If
                    End With


                    ' Setting the date cell type on each cell as well as on the column keeps these
                    ' cells in short-date format when cell-level types are present.
                    With _sheetView.Cells(CType(historyitem_dr("OrderSeq") - 1, Integer), _colEMAXDate)
                        .CellType = New CellType.DateTimeCellType
                        .CellType = dtFormat
                    End With
                    With _sheetView.Cells(CType(historyitem_dr("OrderSeq") - 1, Integer), _colMCEDate)
                        .CellType = New CellType.DateTimeCellType
                        .CellType = dtFormat
                    End With
                    With _sheetView.Cells(CType(historyitem_dr("OrderSeq") - 1, Integer), _colHealthChangeDate)
                        .CellType = New CellType.DateTimeCellType
                        .CellType = dtFormat

                    End With
                Next
                With _sheetView.Columns(_colHealthImage)
                    .Width = 24
                    .Resizable = False
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .VerticalAlignment = CellVerticalAlignment.Center
                End With
                'Configure the row header
                _sheetView.RowHeaderVisible = True

                'Enable AutoSort for all columns
                For order_seq_short = 0 To _sheetView.Columns.Count - 1
                    _sheetView.Columns(order_seq_short).AllowAutoSort = True
                Next
                ' Auto-size is on only until this block turns it off, so default widths are
                ' enforced once. A column narrower than its defColumnWidth is widened:
                ' LastHealthLevelChange, set to 120 above, grows to its default of 250. A column
                ' already 180 wide with a default of 150 stays at 180.
                If _sheetView.DataAutoSizeColumns Then
                    'Disable AutoSize for all columns
                    _sheetView.DataAutoSizeColumns = False
                    For Each layout_dr In layout_datarowQueryResults
                        order_seq_short = CShort(layout_dr("OrderSeq"))
                        colL = CInt(layout_dr("defColumnWidth"))
                        ' Only positive widths count. Layout rows added without a width carry
                        ' AddLayoutRow's default of -1 and fall into Case Else, keeping their
                        ' current width.
                        Select Case colL
                            Case Is > 0
                                With _sheetView.Columns(order_seq_short)
                                    If .Width < layout_dr("defColumnWidth") Then
                                        .Width = CSng(layout_dr("defColumnWidth"))
                                    End If
                                End With
                            Case Else
                        End Select
                    Next

                    ' On this first-load path the selection is cleared, so no row starts out
                    ' selected after binding.
                    Me._sheetView.ClearSelection()
                End If

                ' Any stored direction other than Ascending, including no direction at all,
                ' results in a descending sort.
                If _lastSortedDirection = Model.SortIndicator.Ascending Then
                    asc = True
                Else
                    asc = False
                End If
                ' A single SortInfo on _colLastSortedColumn is used. On first load that is the
                ' OrderSeq column (set in the layout loop while auto-size was on), so the list
                ' first appears in watch list order.
                scol.Add(New SortInfo(_colLastSortedColumn, asc))
                'These are not include the header,
                sinfo = CType(scol.ToArray(GetType(SortInfo)), SortInfo())
                ' Sorts every data row, from row 0 for RowCount rows; the column header is not
                ' part of this range.
                _sheetView.SortRows(0, _sheetView.RowCount, sinfo)

                ' Shows sort indicators by default and explicitly on the column just sorted, so
                ' the header glyph matches the applied order.
                _sheetView.Columns.Default.ShowSortIndicator = True
                _sheetView.Columns(_colLastSortedColumn).ShowSortIndicator = True

            Catch e As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Replaces _selectedWatchListLayoutDataDS with a new "WatchList" DataSet holding an empty
        ''' "layout" table and an empty "data" table, then fills the layout. It returns True on
        ''' success. On an exception the empty Catch lets the Function return its default, False.
        ''' The data table is left empty for callers to fill.
        ''' </summary>
        Private Function createSelectedWLLayoutDataSet() As Boolean
            Try
                _selectedWatchListLayoutDataDS = New DataSet
                _selectedWatchListLayoutDataDS.DataSetName = "WatchList"

                'layout DataTable
                Dim dt As DataTable
                dt = New DataTable
                dt.TableName = "layout"
                ' These layout column names are read by name in both layout methods, including the
                ' spelling "VerticleAlignment". Renaming a column here without renaming it there
                ' makes the lookups throw.
                dt.Columns.Add(New DataColumn("OrderSeq", Type.GetType("System.Int16"), ""))

                dt.Columns.Add(New DataColumn("DataColumnName", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String"), ""))

                dt.Columns.Add(New DataColumn("IsShowing", Type.GetType("System.Boolean"), ""))
                dt.Columns.Add(New DataColumn("HorizontalAlignment", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("VerticleAlignment", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("defColumnWidth", Type.GetType("System.Int16"), ""))
                _selectedWatchListLayoutDataDS.Tables.Add(dt)

                dt = New DataTable
                dt.TableName = "data"
                'data table

                dt.Columns.Add(New DataColumn("OrderSeq", Type.GetType("System.Int16"), ""))

                ' Every DataColumnName written by watchList_filldsTable_Layout names one of these
                ' 15 columns, so binding each sheet column through its DataField finds a matching
                ' data column.
                dt.Columns.Add(New DataColumn("AssetType", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("AssetName", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("LastEmaxTestDate", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("LastMCETestDate", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("LastHealthLevelChange", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("Criticality", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("Health", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("AssetLocation", Type.GetType("System.String"), ""))
                ' Tag holds an object whose healthImage member the layout methods read late-bound.
                ' HealthImage and Tag are typed as Object so they can store arbitrary values.
                dt.Columns.Add(New DataColumn("Tag", Type.GetType("System.Object"), ""))
                dt.Columns.Add(New DataColumn("HealthImage", Type.GetType("System.Object"), ""))
                dt.Columns.Add(New DataColumn("ImageIndex", Type.GetType("System.Int16"), ""))

                dt.Columns.Add(New DataColumn("LastEmaxTestDateGMT", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("LastMCETestDateGMT", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("LastHealthLevelChangeGMT", Type.GetType("System.String"), ""))
                _selectedWatchListLayoutDataDS.Tables.Add(dt)

                ' The layout is filled right away, so the dataset is ready for
                ' WatchList_Load_dsWatchList as soon as this returns True.
                watchList_filldsTable_Layout()
                Return True

            Catch e As Exception
            End Try

        End Function

        ''' <summary>
        ''' Adds an "item" table of string columns to the caller's dataset and returns True, or
        ''' False if the add fails. For example, DataSet raises when a table named "item" already
        ''' exists. Because ordering_seq is a string column, sorting on it is textual, so "10" sorts
        ''' before "9".
        ''' </summary>
        Private Function createWatchlistItemTable(ByRef watchlist_dataset As DataSet) As Boolean
            '=================================================================================
            '********************************************************************************
            '*  Create the watchlist item table with the following columns 
            '*  asset_org_site|asset_id|name|ordering_seq|as_db_site|as_db_id|as_type_code|asset_UUID
            '********************************************************************************
            '=================================================================================
            Dim dt As DataTable
            Dim b As Boolean = False
            Try
                dt = New DataTable("item")

                dt.Columns.Add(New DataColumn("asset_org_site", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("asset_id", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("name", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("ordering_seq", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
                dt.Columns.Add(New DataColumn("asset_UUID", Type.GetType("System.String"), ""))

                watchlist_dataset.Tables.Add(dt)


                b = True
            Catch e As Exception
                b = False
            End Try
            Return b
        End Function

        ''' <summary>
        ''' i starts at 0, the default for Short, and AddLayoutRow increments it by reference. The
        ''' order of these calls therefore fixes the column positions: ImageIndex is 0, OrderSeq 1,
        ''' HealthImage 2, Health 3, and so on up to LastHealthLevelChangeGMT at 14. Reordering the
        ''' calls moves the sheet columns. It returns True, or False on an exception.
        ''' </summary>
        Private Function watchList_filldsTable_Layout() As Boolean
            Dim i As Short
            Try
                Dim table_layout_datatable As DataTable = _selectedWatchListLayoutDataDS.Tables("layout")
                ' Only HealthImage, Criticality, AssetName, AssetType and the three date columns
                ' are shown. The hidden columns stay bound so code can read their values. Some
                ' captions go through MultiLang.Translate, while others are literal.
                AddLayoutRow(table_layout_datatable, i, "ImageIndex", " ", False, "", "")
                AddLayoutRow(table_layout_datatable, i, "OrderSeq", MultiLang.Translate("Order"), False, "center", "center")
                AddLayoutRow(table_layout_datatable, i, "HealthImage", " ", True, "", "")
                AddLayoutRow(table_layout_datatable, i, "Health", "Health", False, "", "")
                AddLayoutRow(table_layout_datatable, i, "Criticality", MultiLang.Translate("Criticality"), True, "center", "center")
                AddLayoutRow(table_layout_datatable, i, "AssetName", MultiLang.Translate("Name"), True, "", "")
                AddLayoutRow(table_layout_datatable, i, "AssetType", MultiLang.Translate("Type"), True, "", "")
                ' Only the three visible date columns pass a default width (150, 150 and 250).
                ' Every other row gets -1, which the width pass in WatchList_Load_dsWatchList
                ' ignores.
                AddLayoutRow(table_layout_datatable, i, "LastEmaxTestDate", MultiLang.Translate("Last Emax Test Date"), True, "", "", 150)
                AddLayoutRow(table_layout_datatable, i, "LastMCETestDate", MultiLang.Translate("Last MCE Test Date"), True, "", "", 150)
                AddLayoutRow(table_layout_datatable, i, "LastHealthLevelChange", MultiLang.Translate("Last Health Level Change"), True, "", "", 250)
                AddLayoutRow(table_layout_datatable, i, "AssetLocation", "Location", False, "", "")
                AddLayoutRow(table_layout_datatable, i, "Tag", "Tag", False, "", "")
                AddLayoutRow(table_layout_datatable, i, "LastEmaxTestDateGMT", "Last Emax Test Date GMT", False, "", "")
                AddLayoutRow(table_layout_datatable, i, "LastMCETestDateGMT", "Last MCE Test Date GMT", False, "", "")
                AddLayoutRow(table_layout_datatable, i, "LastHealthLevelChangeGMT", "Last Health Level Change GMT", False, "", "")
                Return True
            Catch e As Exception
            End Try
        End Function

        ''' <summary>
        ''' Appends one layout row numbered with the current order_seq, then advances the counter.
        ''' The table and counter are passed ByRef, but only the counter is reassigned. Alignments
        ''' default to "" (no change applied), and the width defaults to -1 (no default width).
        ''' </summary>
        Private Sub AddLayoutRow(ByRef table_layout_datatable As DataTable, ByRef order_seq As Short,
                                 column_name As String, display_name As String,
                                 is_showing As Boolean, Optional horizontal_alignment As String = "",
                                 Optional verticle_alignment As String = "", Optional def_column_width As Short = -1)
            Try
                Dim listviewitem_dr As DataRow

                listviewitem_dr = table_layout_datatable.NewRow
                listviewitem_dr("OrderSeq") = order_seq
                listviewitem_dr("DataColumnName") = column_name
                listviewitem_dr("DisplayName") = display_name
                listviewitem_dr("IsShowing") = is_showing
                listviewitem_dr("HorizontalAlignment") = horizontal_alignment
                listviewitem_dr("VerticleAlignment") = verticle_alignment
                listviewitem_dr("defColumnWidth") = def_column_width
                table_layout_datatable.Rows.Add(listviewitem_dr)
                ' The counter advances only after a successful add. If NewRow or Rows.Add throws,
                ' the error is swallowed and the next call reuses the same OrderSeq.
                order_seq += 1
            Catch e As Exception

            End Try
        End Sub

#End Region

    End Class
End Namespace
