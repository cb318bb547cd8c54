' Shows motor assets from a search result in a FarPoint Spread grid and lets the user either pick
' one as the replacement asset in the owning cost analysis form or open its test history. Callers
' set the form, UI and data-object references and dsSearchResult, then call forminitialize. That
' builds a private two-table DataSet (a column layout and a copy of the search rows), binds the
' grid to the data table and applies the layout column by column. Each data row carries a
' TagDataTreeList in its hidden Tag column, and the selection, replacement and history code all
' read that object back from the grid, not from the DataSet. Grid selections are pushed into the
' shared _ui.activeSelection, and closing the form tells the owning form to drop its reference.
Imports belmemex.util.methodInterfaceObjects
Imports belmemex.util

Namespace belmemex.costanalysis
Public Class FormSearchResults

    ''=================================================
    '' Public Objects

    Public ssAssetList As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' Must be set by the caller before forminitialize and must contain a q_belmemex_motor_search
    ''' table whose rows have every column the fill copies.
    ''' </summary>
    Public dsSearchResult As DataSet

    ''=================================================
    '' Private Objects
    Private _formCA As FormCostAnalysis
    ''' <summary>
    ''' _pdo and _ui are untyped and used late-bound: _pdo supplies asset parents and latest tests,
    ''' and _ui holds activeSelection and the component lookup.
    ''' </summary>
    Private _pdo
    Private _ui
    ''' <summary>
    ''' Last asset object returned by GetSelectedAsset; it is passed back in, so a click with no
    ''' single-row selection reuses the previous pick.
    ''' </summary>
    Private _selectedAsset
    Private _assemblylocation As String
    ''' <summary>
    ''' Private copy the grid binds to: table layout describes each grid column by OrderSeq, and
    ''' table data holds one row per search result.
    ''' </summary>
    Private _dsAssetList As DataSet


    'AssetList Private Temp Variables
    Private colLastSortedColumn As Short
    Private lastSortedDirection As FarPoint.Win.Spread.Model.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None
    ''' <summary>
    ''' Column indexes found by DataColumnName while the layout is applied; only Tag has a layout
    ''' row here, so colTag becomes 7 and the other column-index fields set in that loop keep 0.
    ''' </summary>
    Private colTag As Short, colAssetName As Short
    Private columnSorted As Short = -1
    Private colItemID As Short
    Private _colConditionImage As Short, _colConditionCaption As Short, _colConditionImageIndex As Short, _colAssetLocation As Short


    ''=================================================
    '' Public Methods
    Public WriteOnly Property setFormAdvancedSearchRef() As FormCostAnalysis
        Set(ByVal value As FormCostAnalysis)
            _formCA = value
        End Set
    End Property
    ''' <summary>
    ''' Must be called before any selection change or history click, since those use _ui late-bound;
    ''' a missing reference ends in their Catch blocks.
    ''' </summary>
    Public Sub setUiRef(ByRef UI)
        _ui = UI
    End Sub
    ''' <summary>
    ''' _pdo is used by ShowFullPath and the history button.
    ''' </summary>
    Public Sub setpdoRef(ByRef pdo)
        _pdo = pdo
    End Sub

    Public WriteOnly Property setlocation() As String
        Set(ByVal value As String)
            _assemblylocation = value
        End Set
    End Property

    'everything initialized in here
    Public Sub forminitialize()
        ' Order matters: the data DataSet must exist and be filled before the sheet is bound, and
        ' ssAssetList must be assigned before AssetList_Load_dsAssetList uses it. Any failure is
        ' swallowed, which leaves a partly built grid.
        Try

            Me.CenterToParent()

            ' The handlers are added here rather than with Handles, so calling forminitialize
            ' twice would attach each one twice.
            AddHandler fpAdvSearch.AutoSortedColumn, AddressOf Me.fps_AutoSortedColumn
            AddHandler fpAdvSearch.SelectionChanged, AddressOf Me.AssetList_SelectionChanged


            'AssetList
            AssetList_CreateDataSet()
            ' dsSearchResult must hold a q_belmemex_motor_search table before this call. Otherwise
            ' the exception is swallowed and the grid stays empty. CreateDataSet must run first so
            ' the data table exists.
            AssetList_filldsTable_Data(dsSearchResult, "q_belmemex_motor_search")


            ' Headers and rows are hidden and emptied before binding; AssetList_Load_dsAssetList
            ' turns the column header back on.
            ssAssetList = fpAdvSearch.ActiveSheet
            ssAssetList.ColumnHeaderVisible = False 'Set to false for more speedy initial load
            ssAssetList.RowHeaderVisible = False
            ssAssetList.Rows.Count = 0

            AssetList_Load_dsAssetList()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Columns 1 to 5 show Voltage, HP, KW, FLA and Speed as text. A click on one of them re-sorts
    ''' by the hidden numeric copy 17 columns to the right: HP at column 2 sorts by HP_DBL at column
    ''' 19, so 9 falls before 10. Repeating a click on the column last sorted ascending sorts it
    ''' descending; any other click sorts ascending.
    ''' </summary>
    Private Sub fps_AutoSortedColumn(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.AutoSortedColumnEventArgs)
        Try

            ssAssetList.ClearSelection()

            'Sort column implementations
            Dim blnSortUp As Boolean = True
            ' The bounds keep the +17 offset between Voltage_DBL (18) and Speed_DBL (22).
            If ssAssetList.ColumnAutoSorted > 0 And ssAssetList.ColumnAutoSorted < 6 Then
                If lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending And colLastSortedColumn = ssAssetList.ColumnAutoSorted Then
                    blnSortUp = False
                End If
                colLastSortedColumn = ssAssetList.ColumnAutoSorted
                If blnSortUp Then
                    lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                    ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                Else
                    lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Descending
                    ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Descending
                End If

                ssAssetList.Columns(colLastSortedColumn).SortIndicator = lastSortedDirection
                ' The indicator stays on the visible column while the rows are ordered by its _DBL
                ' twin.
                ssAssetList.AutoSortColumn((ssAssetList.ColumnAutoSorted + 17), blnSortUp)

            ElseIf ssAssetList.ColumnAutoSorted < 18 Then

                colLastSortedColumn = ssAssetList.ColumnAutoSorted
                lastSortedDirection = ssAssetList.Columns(colLastSortedColumn).SortIndicator
                ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None

            Else

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''=================================================
    '' Asset List

    Private Function AssetList_CreateDataSet() As Boolean
        ' Returns True once both tables exist and the layout is filled; a failure returns the
        ' default False, which forminitialize does not check.
        Try

            ''=============== BUILD DATASET
            Me._dsAssetList = New DataSet("AssetList")

            ' Layout rows map grid column positions (OrderSeq) to data column names, captions,
            ' visibility, alignment words and a minimum width.
            Dim dtLayout As New DataTable("layout")
            ''Need to add order sequence column for tableview layout 
            dtLayout.Columns.Add(New DataColumn("OrderSeq", Type.GetType("System.Int16"), ""))
            dtLayout.Columns.Add(New DataColumn("DataColumnName", Type.GetType("System.String"), ""))
            dtLayout.Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String"), ""))
            dtLayout.Columns.Add(New DataColumn("IsShowing", Type.GetType("System.Boolean"), ""))
            dtLayout.Columns.Add(New DataColumn("HorizontalAlignment", Type.GetType("System.String"), ""))
            dtLayout.Columns.Add(New DataColumn("VerticleAlignment", Type.GetType("System.String"), ""))
            dtLayout.Columns.Add(New DataColumn("defColumnWidth", Type.GetType("System.Int16"), ""))
            Me._dsAssetList.Tables.Add(dtLayout)


            ' Text columns hold values as received for display, and the _DBL columns hold numeric
            ' copies used for sorting. asset_id and asset_UUID have no layout row, so no grid
            ' column is mapped to them by the layout.
            Dim dtData As New DataTable("data")
            dtData.Columns.Add(New DataColumn("user_tag_ident", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("Voltage", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("HP", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("KW", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("FLA", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("Speed", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("asset_org_site", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("asset_id", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("Tag", Type.GetType("System.Object"), ""))
            dtData.Columns.Add(New DataColumn("as_db_site", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("as_db_id", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("segment_site", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("segment_uuid", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("lc_health_level_id", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("lc_color_code", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("name", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("as_type_code", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("belmemex_as_type_id", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("belmemex_health_name", Type.GetType("System.String"), ""))
            dtData.Columns.Add(New DataColumn("Voltage_DBL", Type.GetType("System.Double"), ""))
            dtData.Columns.Add(New DataColumn("HP_DBL", Type.GetType("System.Double"), ""))
            dtData.Columns.Add(New DataColumn("KW_DBL", Type.GetType("System.Double"), ""))
            dtData.Columns.Add(New DataColumn("FLA_DBL", Type.GetType("System.Double"), ""))
            dtData.Columns.Add(New DataColumn("Speed_DBL", Type.GetType("System.Double"), ""))
            dtData.Columns.Add(New DataColumn("asset_UUID", Type.GetType("System.String"), ""))
            Me._dsAssetList.Tables.Add(dtData)


            ''=============== START BUILDING DATA
            Me.AssetList_filldsTable_Layout()
            ''=============== Return
            Return True

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' iShort starts at 0 and AddLayoutRow increments it ByRef, so rows get OrderSeq 0 to 22 in
    ''' call order: the six visible columns first, Tag at 7 and the _DBL columns at 18 to 22.
    ''' Reordering these calls moves grid columns and shifts the +17 sort offset and colTag.
    ''' </summary>
    Private Function AssetList_filldsTable_Layout() As Boolean
        Try

            Dim iShort As Short
            Dim datatable_layout As DataTable = _dsAssetList.Tables("layout")
            ' Only the six visible captions are translated; hidden columns use their data column
            ' name.
            AddLayoutRow(datatable_layout, iShort, "user_tag_ident", MultiLang.Translate("Asset Name"), True, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "Voltage", MultiLang.Translate("Voltage"), True, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "HP", MultiLang.Translate("HP"), True, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "KW", MultiLang.Translate("KW"), True, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "FLA", MultiLang.Translate("FLA"), True, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "Speed", MultiLang.Translate("Speed"), True, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "asset_org_site", "asset_org_site", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "Tag", "Tag", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "as_db_site", "as_db_site", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "as_db_id", "as_db_id", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "segment_site", "segment_site", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "segment_uuid", "segment_uuid", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "lc_health_level_id", "lc_health_level_id", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "lc_color_code", "lc_color_code", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "name", "name", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "as_type_code", "as_type_code", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "belmemex_as_type_id", "belmemex_as_type_id", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "belmemex_health_name", "belmemex_health_name", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "Voltage_DBL", "Voltage_DBL", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "HP_DBL", "HP_DBL", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "KW_DBL", "KW_DBL", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "FLA_DBL", "FLA_DBL", False, "", "", -1)
            AddLayoutRow(datatable_layout, iShort, "Speed_DBL", "Speed_DBL", False, "", "", -1)


            Return True

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Clears the data table, then copies each incoming row field by field. A missing table or
    ''' column ends the whole fill in the Catch; rows already added stay, and the row being built is
    ''' dropped.
    ''' </summary>
    Private Function AssetList_filldsTable_Data(ByVal incoming_dataset As DataSet, ByVal table_name As String) As Boolean
        Try
            _dsAssetList.Tables("data").Rows.Clear()

            For Each cur_row As DataRow In incoming_dataset.Tables(table_name).Rows


                Dim newrow As DataRow = _dsAssetList.Tables("data").NewRow()
                newrow("user_tag_ident") = cur_row("user_tag_ident")
                newrow("Voltage") = cur_row("Voltage")
                newrow("HP") = cur_row("HP")
                newrow("KW") = cur_row("KW")
                newrow("FLA") = cur_row("FLA")
                newrow("Speed") = cur_row("Speed")
                newrow("asset_org_site") = cur_row("asset_org_site")
                ' ToString turns a null UUID into an empty string rather than DBNull.
                newrow("asset_UUID") = cur_row("asset_UUID").ToString
                ' The per-row TagDataTreeList stored here is what every selection, replacement and
                ' history handler reads back from the grid.
                newrow("Tag") = LoadTagDataFromRow(cur_row)

                newrow("as_db_site") = cur_row("as_db_site")
                newrow("as_db_id") = cur_row("as_db_id")

                newrow("segment_site") = cur_row("segment_site")
                newrow("segment_uuid") = cur_row("segment_uuid")
                newrow("lc_health_level_id") = cur_row("lc_health_level_id")
                ' name repeats user_tag_ident.
                newrow("name") = cur_row("user_tag_ident")
                newrow("as_type_code") = cur_row("as_type_code")



                ' A Voltage, HP, KW or FLA value that is null or not numeric leaves its _DBL
                ' column null. The row is still added.
                newrow("Voltage_DBL") = ToDoubleOrNull(cur_row("Voltage"))
                newrow("HP_DBL") = ToDoubleOrNull(cur_row("HP"))
                newrow("KW_DBL") = ToDoubleOrNull(cur_row("KW"))
                newrow("FLA_DBL") = ToDoubleOrNull(cur_row("FLA"))
                ' Speed may also fail without stopping the fill. Its row is still added, with
                ' Speed_DBL left null.
                Try
                    newrow("Speed_DBL") = CType(cur_row("Speed"), Double)
                Catch ex As Exception
                End Try

                _dsAssetList.Tables("data").Rows.Add(newrow)

            Next


        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Returns a Double when VB conversion succeeds (for example "460" gives 460.0) and
    ''' DBNull.Value otherwise, such as for DBNull or "n/a", so the typed column accepts either
    ''' result.
    ''' </summary>
    Private Function ToDoubleOrNull(ByVal value As Object) As Object
        Try
            Return CType(value, Double)
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function
    ''' <summary>
    ''' order_seq is ByRef and is incremented only after the row is added, so a failed row does not
    ''' take up a position.
    ''' </summary>
    Private Sub AddLayoutRow(ByRef layout_datatable As DataTable, ByRef order_seq As Short, ByVal column_name As String, ByVal display_name As String, ByVal is_showing As Boolean, Optional ByVal horizontal_alignment As String = "", Optional ByVal verticle_alignment As String = "", Optional ByVal def_column_width As Short = -1)
        Try

            Dim newrow As DataRow = layout_datatable.NewRow()
            newrow("OrderSeq") = order_seq
            newrow("DataColumnName") = column_name
            newrow("DisplayName") = display_name
            newrow("IsShowing") = is_showing
            newrow("HorizontalAlignment") = horizontal_alignment
            newrow("VerticleAlignment") = verticle_alignment
            newrow("defColumnWidth") = def_column_width
            layout_datatable.Rows.Add(newrow)
            order_seq += 1
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Binds the sheet to the data table and walks every grid column by index. For each one it
    ''' looks up the layout row whose OrderSeq equals that index and sets the data field, caption,
    ''' visibility and alignments. It then enables auto-sort, applies any positive minimum widths
    ''' and sorts the rows by colAssetName.
    ''' </summary>
    Private Sub AssetList_Load_dsAssetList()
        Try
            fpAdvSearch.SetCursor(FarPoint.Win.Spread.CursorType.Normal, Cursors.Arrow)

            ssAssetList.ColumnHeaderVisible = True 'set to true for aesethtic reasons


            ssAssetList.DataSource = Nothing
            ssAssetList.DataSource = Me._dsAssetList.Tables("data")

            ssAssetList.AutoGenerateColumns = False

            Dim sStr As String,
                iInt As Integer,
                iShort As Short

            Dim filter_str As String

            ''-------------------- Layout datatable
            Dim layout_datatable_rows() As DataRow = Me._dsAssetList.Tables("layout").Select("", "OrderSeq Asc")
            Dim layout_row As DataRow

            For iShort = 0 To ssAssetList.ColumnCount - 1
                If iShort = 19 Then
                    iShort = iShort
                End If
                ' OrderSeq is Int16, and the DataTable filter converts the quoted value, so '7'
                ' matches the Tag row.
                filter_str = "OrderSeq='" & iShort & "'"
                layout_datatable_rows = Me._dsAssetList.Tables("layout").Select(filter_str, "OrderSeq Asc")
                ''-------------------- try to put valid column control array matches
                If layout_datatable_rows.Length > 0 Then
                    ssAssetList.Columns(iShort).DataField = layout_datatable_rows(0)("DataColumnName")
                    ssAssetList.Columns(iShort).Label = layout_datatable_rows(0)("DisplayName")
                    ssAssetList.Columns(iShort).Visible = layout_datatable_rows(0)("IsShowing")
                    ' Every layout row here stores empty alignment strings, which match no case,
                    ' so the grid defaults stay.
                    sStr = layout_datatable_rows(0)("VerticleAlignment")
                    Select Case sStr
                        Case "top"
                            ssAssetList.Columns(iShort).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Top
                        Case "bottom"
                            ssAssetList.Columns(iShort).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
                        Case "center"
                            ssAssetList.Columns(iShort).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                        Case "general"
                            ssAssetList.Columns(iShort).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
                        Case Else
                            ''-------------------- not set do nothing
                    End Select
                    sStr = layout_datatable_rows(0)("HorizontalAlignment")
                    Select Case sStr
                        Case "left"
                            ssAssetList.Columns(iShort).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                        Case "right"
                            ssAssetList.Columns(iShort).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                        Case "center"
                            ssAssetList.Columns(iShort).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        Case "general"
                            ssAssetList.Columns(iShort).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
                        Case Else
                            ''-------------------- not set do nothing
                    End Select
                    ''-------------------- not sure if below are needed
                    sStr = layout_datatable_rows(0)("DataColumnName")
                    ' Records the grid index of specially named columns; of these names, only Tag
                    ' appears in the layout.
                    Select Case sStr
                        Case "ConditionImage"
                            _colConditionImage = iShort
                        Case "Condition"
                            _colConditionCaption = iShort
                        Case "ImageIndex"
                            colAssetName = iShort
                        Case "ItemID"
                            With ssAssetList.Columns(iShort)
                                .Width = 60
                                .Resizable = False
                                .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                                .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                            End With
                            colItemID = iShort
                            If ssAssetList.DataAutoSizeColumns Then colLastSortedColumn = iShort
                        Case "Tag"
                            colTag = iShort
                        Case "AssetLocation"
                            _colAssetLocation = iShort

                    End Select


                Else
                    ssAssetList.Columns(iShort).DataField = ""
                    ssAssetList.Columns(iShort).Label = ""
                    ssAssetList.Columns(iShort).Visible = False
                End If
            Next iShort
            iInt = 0

            ''-------------------- autosort column setting, default to true (example a, a1, b, c etc)
            ssAssetList.RowHeaderVisible = False
            ssAssetList.RowHeaderColumnCount = 0
            ssAssetList.Columns(-1).AllowAutoSort = True
            For iShort = 0 To ssAssetList.Columns.Count - 1
                ssAssetList.Columns(iShort).AllowAutoSort = True
            Next

            ''-------------------- now deal with any setup issues
            ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None

            ''-------------------- set size of columns
            If ssAssetList.DataAutoSizeColumns Then
                ssAssetList.DataAutoSizeColumns = False
                For Each layout_row In layout_datatable_rows
                    iShort = layout_row("OrderSeq")
                    iInt = layout_row("defColumnWidth")
                    Select Case iInt
                        Case Is > 0
                            If ssAssetList.Columns(iShort).Width < layout_row("defColumnWidth") Then
                                ssAssetList.Columns(iShort).Width = layout_row("defColumnWidth")
                            End If
                        Case Else
                            ''-------------------- do nothing
                    End Select
                Next
                ssAssetList.ClearSelection()
            End If

            ' colAssetName is 0 here, so all rows are ordered by the asset name column.
            Dim comp_array As ArrayList = New ArrayList

            Dim comp_descending As Boolean = True

            ''-------------------- sort listing by column
            comp_array.Add(New FarPoint.Win.Spread.SortInfo(colAssetName, comp_descending))
            Dim comp As FarPoint.Win.Spread.SortInfo() = CType(comp_array.ToArray(GetType(FarPoint.Win.Spread.SortInfo)), FarPoint.Win.Spread.SortInfo())
            ssAssetList.SortRows(0, ssAssetList.RowCount, comp)
            ssAssetList.Columns.Default.ShowSortIndicator = True
            ssAssetList.Columns(colAssetName).ShowSortIndicator = True

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' An empty selection clears the active asset. One range of exactly one row changes nothing
    ''' here, because GetSelectedAsset reads that pick on demand. Anything else, such as one range
    ''' over rows 2 to 4 or two separate ranges, is pushed as a multi-selection.
    ''' </summary>
    Private Sub AssetList_SelectionChanged(ByVal sender As System.Object, ByVal e As FarPoint.Win.Spread.SelectionChangedEventArgs)

        Dim cellRanges() As FarPoint.Win.Spread.Model.CellRange
        cellRanges = ssAssetList.GetSelections()

        If ssAssetList.SelectionCount = 0 Then
            ''-------------------- if no selections, dump site (treat as above)
            AssetList_UpdateNoSelection()
        ElseIf ssAssetList.SelectionCount = 1 Then
            If (cellRanges(0).RowCount = 1) Then
            Else
                ''-------------------- load list
                AssetList_UpdateMultiSelect(cellRanges)
            End If
        Else
            AssetList_UpdateMultiSelect(cellRanges)
        End If

    End Sub
    ''' <summary>
    ''' Switches the shared selection to single mode first, then blanks site and UUID so the active
    ''' selection holds no asset; failures are swallowed.
    ''' </summary>
    Private Sub AssetList_UpdateNoSelection()
        Try
            ''-------------------- lets be safe
            _ui.activeSelection.setSingleSelectMode()
            ''-------------------- reset active selection (treat as no selection)
            _ui.activeSelection.Asset.asset_org_site = Nothing
            _ui.activeSelection.Asset.asset_UUID = Nothing
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Resolves the top row of the first range to its tag object and sets the active asset from it,
    ''' or with no asset when the row has none, then notifies the UI.
    ''' </summary>
    Private Sub AssetList_UpdateSingleSelect(Optional ByVal cell_range_array As FarPoint.Win.Spread.Model.CellRange() = Nothing)
        Try
            ''-------------------- lets be safe
            _ui.activeSelection.setSingleSelectMode()
            ''-------------------- load up a tagdatatree object
            Dim tdt
            tdt = getActiveTagFromRow(cell_range_array(0).Row)
            If Not tdt Is Nothing Then
                General.setAssetActiveSelection(_ui, _pdo, tdt.asset_org_site, tdt.asset_UUID)
            Else
                General.setAssetActiveSelection(_ui, _pdo)
            End If
            _ui.AssetSelectionNotification()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a fresh multi-selection from a copy of the UI's own dataset, so the schema matches,
    ''' adding one item row for each selected grid row that has a tag object. The copy then replaces
    ''' the UI's dataset, its changes are accepted, the mode switches to multi and the UI is
    ''' notified. Any failure shows a message, and the wait cursor is reset either way.
    ''' </summary>
    Private Sub AssetList_UpdateMultiSelect(Optional ByVal cell_range_array As FarPoint.Win.Spread.Model.CellRange() = Nothing)
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim tdtl_dataset As DataSet
            tdtl_dataset = _ui.activeSelection.UIMultiSelectionDataSet.copy()
            ''-------------------- reset data set
            tdtl_dataset.Tables(0).Clear()
            Dim newrow As DataRow, tdt As Object, i_short_first As Short, i_short_second As Short
            ''-------------------- load up a dataset with selection
            For i_short_first = 0 To cell_range_array.GetUpperBound(0)
                For i_short_second = 0 To cell_range_array(i_short_first).RowCount - 1
                    ' A range starting at row 3 with RowCount 2 visits rows 3 and 4; rows at or
                    ' past RowCount give Nothing and are skipped.
                    tdt = getActiveTagFromRow(cell_range_array(i_short_first).Row + i_short_second)
                    If Not tdt Is Nothing Then
                        newrow = tdtl_dataset.Tables("item").NewRow
                        newrow("asset_org_site") = tdt.asset_org_site
                        newrow("asset_UUID") = tdt.asset_UUID
                        newrow("name") = tdt.name
                        newrow("as_db_site") = tdt.as_db_site
                        newrow("as_db_id") = tdt.as_db_id
                        newrow("as_type_code") = tdt.as_type_code
                        newrow("asset_segmentsite") = tdt.asset_segmentsite
                        newrow("asset_segment_uuid") = tdt.asset_segment_uuid
                        newrow("lc_health_level_id") = tdt.lc_health_level_id
                        newrow("belmemex_health_name") = tdt.belmemex_health_name
                        tdtl_dataset.Tables("item").Rows.Add(newrow)
                    End If
                Next
            Next
            ''-------------------- set alternate set
            _ui.activeSelection.UIMultiSelectionDataSet = tdtl_dataset.Copy
            _ui.activeSelection.UIMultiSelectionDataSet.AcceptChanges()
            _ui.activeSelection.setMultiSelectMode()
            _ui.activeSelection.nodeType = "asset"
            _ui.AssetSelectionNotification()
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Select All has Failed!"), MultiLang.Translate("Cannot do that!"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    ''-------------------- MODS 3/31/15

    Private Function setSelectedAssetList(ByVal asset_list_dataset As DataSet, ByVal table_name As String) As Boolean
        ' Rewrites the caller's table with the site and UUID of every selected row that carries a
        ' tag object, walking each range row by row. The table must have asset_org_site and
        ' asset_UUID columns. Returns True only when at least one pair was added; otherwise, or on
        ' failure, it shows a message and returns False.
        Try
            Dim td As DataRow
            Dim tdt As Object
            Dim i_short_first As Short
            Dim i_short_second As Short
            Dim cellRanges() As FarPoint.Win.Spread.Model.CellRange
            cellRanges = ssAssetList.GetSelections()
            ''-------------------- clear asset list
            asset_list_dataset.Tables(table_name).Rows.Clear()
            ''-------------------- Load list
            For i_short_first = 0 To cellRanges.GetUpperBound(0)
                For i_short_second = 0 To cellRanges(i_short_first).RowCount - 1
                    tdt = getActiveTagFromRow(cellRanges(i_short_first).Row + i_short_second)
                    If Not tdt Is Nothing Then
                        td = asset_list_dataset.Tables(table_name).NewRow
                        td("asset_org_site") = tdt.asset_org_site
                        td("asset_UUID") = tdt.asset_UUID
                        asset_list_dataset.Tables(table_name).Rows.Add(td)
                    End If
                Next
            Next
            ''-------------------- if have a list
            If asset_list_dataset.Tables(table_name).Rows.Count > 0 Then
                Return (True)
            Else
                MessageBox.Show(MultiLang.Translate("There are no assets selected from list to search from"), _
                                MultiLang.Translate("Search Selected Assets"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return (False)
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Setting selected assets has failed!"), _
                            MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Works like setSelectedAssetList but over every grid row regardless of selection, so an empty
    ''' result means the grid holds no rows with a tag object.
    ''' </summary>
    Private Function setAllResultsAssetList(ByVal asset_list_dataset As DataSet, ByVal table_name As String) As Boolean
        Try
            Dim td As DataRow
            Dim tdt As Object
            Dim i_short As Short
            ''-------------------- clear asset list
            asset_list_dataset.Tables(table_name).Rows.Clear()
            ''-------------------- Load list
            For i_short = 0 To Me.ssAssetList.RowCount - 1
                tdt = getActiveTagFromRow(i_short)
                If Not tdt Is Nothing Then
                    td = asset_list_dataset.Tables(table_name).NewRow
                    td("asset_org_site") = tdt.asset_org_site
                    td("asset_UUID") = tdt.asset_UUID
                    asset_list_dataset.Tables(table_name).Rows.Add(td)
                End If
            Next
            ''-------------------- if have a list
            If asset_list_dataset.Tables(table_name).Rows.Count > 0 Then
                Return (True)
            Else
                MessageBox.Show(MultiLang.Translate("There are no assets from previous search."), _
                                MultiLang.Translate("Search Selected Assets"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return (False)
            End If
        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Setting assets from search result has failed!"), _
                            MultiLang.Translate("Error!"), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Reads the object stored in the hidden Tag column (colTag) of the given row. A row index at
    ''' or past RowCount, or a failing read or cast, gives Nothing, which every caller treats as a
    ''' row to skip or as no asset.
    ''' </summary>
    Private Function getActiveTagFromRow(ByVal current_row_index As Short) As TagDataTreeList
        Try
            If current_row_index < Me.ssAssetList.RowCount Then
                Return (CType(Me.ssAssetList.Cells(current_row_index, colTag).Value, TagDataTreeList))
            Else
                Return (Nothing)
            End If
        Catch ex As Exception
            Return (Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Asks _pdo for the parent list of the given asset and reads its segment rows; somenumber is
    ''' the index of the last segment row, or -1 when there are none. A failed lookup or a missing
    ''' segment table shows a path error message.
    ''' </summary>
    Private Sub ShowFullPath(ByVal active_tag_obj As Object)
        Try
            Dim drc As DataSet = _pdo.getBelmeMexAssetParentsList(active_tag_obj.asset_org_site, active_tag_obj.asset_UUID)


            Dim dataRows() As DataRow = drc.Tables("segment").Select("")
            Dim somenumber As Integer = 0
            somenumber = dataRows.Length - 1


        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Could not load FullPath"), MultiLang.Translate("Path error"))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the tag object for one search row: segment fields come from segment_site and
    ''' segment_uuid, and name from user_tag_ident. If any field cannot be read or assigned, an
    ''' empty TagDataTreeList is returned instead, so the row still gets a non-null Tag.
    ''' </summary>
    Private Function LoadTagDataFromRow(ByVal incoming_datarow As DataRow) As TagDataTreeList

        Try
            Dim tdtDatasetRow As TagDataTreeList = New TagDataTreeList
            tdtDatasetRow.asset_org_site = incoming_datarow("asset_org_site")
            tdtDatasetRow.asset_UUID = incoming_datarow("asset_UUID").ToString
            tdtDatasetRow.name = incoming_datarow("user_tag_ident")
            tdtDatasetRow.as_db_site = incoming_datarow("as_db_site")
            tdtDatasetRow.as_db_id = incoming_datarow("as_db_id")

            tdtDatasetRow.as_type_code = incoming_datarow("as_type_code")

            tdtDatasetRow.asset_segmentsite = incoming_datarow("segment_site")
            tdtDatasetRow.asset_segment_uuid = incoming_datarow("segment_uuid").ToString
            tdtDatasetRow.lc_health_level_id = incoming_datarow("lc_health_level_id")
            Return tdtDatasetRow

        Catch ex As Exception
            Return New TagDataTreeList

        End Try

    End Function

    ''' <summary>
    ''' Lets the owning form close this one; Close raises FormClosing, which calls back into
    ''' _formCA.
    ''' </summary>
    Public Sub CloseFromParent()
        Me.Close()
        MyBase.Dispose()
    End Sub
    Private Sub buttonCloseClick(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Cancel is set before closing, so a caller reading DialogResult sees that no choice was
        ' made; the FormClosing handler still runs.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Copies the selected motor into the owning form's replacement asset. Nameplate data is loaded
    ''' by site, UUID, database site and type code, and the existing asset's measured voltage and
    ''' output shaft HP are copied over. The calculations then run, the replacement tab refreshes
    ''' and missing nameplate data is handled. With no current or earlier pick, _selectedAsset is
    ''' Nothing, and the late-bound access falls into the retrieval error message.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Dim mywait As New WaitCursor()
            _selectedAsset = GetSelectedAsset(_selectedAsset)

            _formCA.TransferDataFromDataset(_formCA.CAO.ReplacementAsset.Asset, _selectedAsset.asset_org_site, _selectedAsset.asset_UUID, _selectedAsset.as_db_site, _selectedAsset.as_type_code)

            ''Get the measured data
            _formCA.CAO.ReplacementAsset.Asset.MeasuredValues.Voltage = _formCA.CAO.ExistingAsset.Asset.MeasuredValues.Voltage
            _formCA.CAO.ReplacementAsset.Asset.MeasuredValues.OutputShaftHP = _formCA.CAO.ExistingAsset.Asset.MeasuredValues.OutputShaftHP

            'Load the information

            _formCA.CAO.ReplacementAsset.Asset.RunNameplateCalculations()
            _formCA.CAO.ReplacementAsset.Asset.RunMeasuredCalculations()
            _formCA.refreshReplacementAssetTab(False)

            _formCA.HandleExistingNameplateMissingData(_formCA.CAO.ReplacementAsset, _selectedAsset.asset_UUID.ToString, False)
            _formCA.BringToFront()
            mywait.Dispose()
        Catch ex As Exception

            MessageBox.Show(MultiLang.Translate("Could not retrieve Motor Information"), MultiLang.Translate("Retrieval Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)


        End Try
    End Sub

    ''' <summary>
    ''' Requires setFormAdvancedSearchRef to have been called; with no owner reference, this handler
    ''' throws while the form closes.
    ''' </summary>
    Private Sub FormSearchResults_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _formCA.DeReferenceSearchForm()
    End Sub
    ''' <summary>
    ''' Returns the tag object of the selected row when exactly one range of one row is selected and
    ''' that row exists. In every other case, including no selection or several rows, the passed-in
    ''' value comes back unchanged. Only a thrown error shows a message and returns Nothing.
    ''' </summary>
    Public Function GetSelectedAsset(ByVal selected_asset) As Object
        Try
            Dim i_short_first As Short = 0
            Dim selRanges() As FarPoint.Win.Spread.Model.CellRange
            selRanges = ssAssetList.GetSelections()
            If ssAssetList.SelectionCount = 0 Then


                ''-------------------- if no selections, dump site (treat as above)

            ElseIf ssAssetList.SelectionCount = 1 Then
                If (selRanges(0).RowCount = 1) Then

                    ''----------------------- lets be safe
                    i_short_first = selRanges(0).Row
                    If i_short_first < ssAssetList.RowCount Then
                        selected_asset = ssAssetList.Cells(i_short_first, colTag).Value
                    Else


                    End If
                Else

                    ''-------------------- CASE: multiple row selected (if 1 item selected select only that item but set to multi select)
                End If
            Else

                ''-------------------- CASE: check for multi point(s) selected
            End If
            Return selected_asset

        Catch ex As Exception
            MessageBox.Show(MultiLang.Translate("Could not retrieve the asset."), MultiLang.Translate("Asset Retrieval Error"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Looks up the selected asset's latest tests and takes a row whose test_type_id is 13 (the
    ''' same id passed on below), or the first row otherwise. It then hands the asset and that row's
    ''' tech class and section ids to the AssetManager component through its method interface.
    ''' </summary>
    Private Sub btn_ShowHistory_Click(sender As Object, e As EventArgs) Handles btn_ShowHistory.Click
        Try

            ''Get the selected asset
            Dim selectedasset = GetSelectedAsset(_selectedAsset)
            ' With no selection and no earlier pick, selectedasset is Nothing, and this late-bound
            ' access raises the NullReferenceException handled below.
            Dim atu = _pdo.getLatestTestsByAssetList(selectedasset.asset_org_site, selectedasset.asset_UUID)
            Dim dt As DataTable = atu.Tables("q_belmemex_latest_tests_by_asset_id")

            ''Get the last test
            If dt.Rows.Count = 0 Then
                ' The general Catch below shows thrown messages as they are, so this text reaches
                ' the user directly.
                Throw New Exception(MultiLang.Translate("No tests exists for this asset."))
            End If

            Dim dr() As DataRow = dt.Select("test_type_id = '13'")
            Dim row As DataRow

            If dr.Length > 0 Then
                row = dr(0)
            Else
                row = dt.Rows(0)
            End If

            ''Get the asset manager component
            Dim assetmanagercomponent
            Try
                ' Any failure to get the component is replaced by a translated explanation, which
                ' the general Catch then shows.
                assetmanagercomponent = _ui.getComponentRef("AssetManager")
            Catch ex As Exception
                Throw New Exception(MultiLang.Translate("You do not have the Asset Manager Component installed or installed correctly."))
            End Try

            Dim showhistoryinterface As New showTestHistoryByTestTypeAndSectionInterface
            showhistoryinterface.AssetOrgSite = selectedasset.asset_org_site
            showhistoryinterface.AssetUUID = selectedasset.asset_UUID
            showhistoryinterface.as_db_site = selectedasset.as_db_site
            showhistoryinterface.as_db_id = selectedasset.as_db_id
            showhistoryinterface.as_Type_Code = selectedasset.as_type_code
            showhistoryinterface.AssetName = selectedasset.name
            showhistoryinterface.techTypeId = row("belmemex_tech_class_id")
            showhistoryinterface.test_type_id = 13
            showhistoryinterface.belmemex_as_sect_id = row("belmemex_as_sect_id")
            assetmanagercomponent.methodinterface("showTestHistoryByTestTypeInterface", showhistoryinterface)


        Catch ex As NullReferenceException
            ' A NullReferenceException, such as one from reading fields of a Nothing selection, is
            ' reported as no asset selected; all other errors show their own message.
            MessageBox.Show(MultiLang.Translate("You must select an asset to view it's test history."), MultiLang.Translate("Asset not selected"), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
End Namespace
