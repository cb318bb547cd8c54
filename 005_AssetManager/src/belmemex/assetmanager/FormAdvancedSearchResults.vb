' Shows the rows of an advanced asset search in a grid and turns the user's selection there into
' the application's active asset selection. forminitialize drives the setup: it builds a private
' DataSet with a layout table and a data table, copies the incoming search rows into the data
' table, binds the sheet to it, and uses the layout rows to label, show or hide each sheet column
' by position. The properties must be set before that call, because forminitialize reads the
' search result DataSet and the criteria string. Sort and selection events then rely on the column
' positions the layout fixed, and selection changes are passed to the base form's UI and to the
' shared AssetInterface instance.
Imports Microsoft.VisualBasic.ApplicationServices
Imports belmemex.util
Imports AssetManager.belmemex.assetmanager

Namespace belmemex.assetmanager
Public Class FormAdvancedSearchResults

    Inherits Global.belmemex.util.BelmemexForm
    ''' <summary>
    ''' Search result handed in before forminitialize; only its q_belmemex_motor_search table is
    ''' read.
    ''' </summary>
    Private _dsSearchResult As DataSet
    ''' <summary>
    ''' Companion criteria form. If it is set before forminitialize, that call refreshes it and
    ''' brings it forward. The Show Search Criteria button creates a new one only while this is
    ''' Nothing.
    ''' </summary>
    Public _formAdvancedSearchCriteriaRef As formAdvancedSearchCriteria = Nothing
    ''' <summary>
    ''' Shared instance from AssetInterface.GetInstance, used to push single selections and to
    ''' refresh the asset summary.
    ''' </summary>
    Private _assetInterface As AssetInterface = AssetInterface.GetInstance
    ''' <summary>
    ''' Criteria text whose lines are separated by '|'. It is shown in TextBoxSearchCriteria and
    ''' passed to the criteria form. It must be set before forminitialize, because Split on Nothing
    ''' throws.
    ''' </summary>
    Private _textBoxSearchCriteriaString As String

    ''' <summary>
    ''' Set only by CloseFromParent, just before the form closes.
    ''' </summary>
    Private _closeFromParent_val As Boolean

    ''' <summary>
    ''' Private DataSet built by AssetList_CreateDataSet. Table 'layout' maps sheet column positions
    ''' to data columns, and table 'data' is the one the sheet is bound to.
    ''' </summary>
    Private _dsAssetList As DataSet

    ''' <summary>
    ''' Active sheet of fpAdvSearch, captured in forminitialize. Every handler below goes through
    ''' it, so none of them can run before that call.
    ''' </summary>
    Private _ssAssetList As FarPoint.Win.Spread.SheetView
    ''' <summary>
    ''' Last column the user clicked to sort; it starts at 0.
    ''' </summary>
    Private colLastSortedColumn As Int16
    ''' <summary>
    ''' Sheet column that holds each row's TagDataTreeList. The layout load sets it to 9, the
    ''' position of the 'Tag' layout row.
    ''' </summary>
    Private colTag As Int16
    ''' <summary>
    ''' Column used for the initial sort. No layout row built here is named 'ImageIndex', so this
    ''' keeps 0, which is the Asset Name column.
    ''' </summary>
    Private colAssetName As Int16
    ''' <summary>
    ''' Direction stored after the previous sort click. A repeat click compares it with the value 1
    ''' to decide whether to flip the order.
    ''' </summary>
    Private lastSortedDirection As FarPoint.Win.Spread.Model.SortIndicator = 0
    ''' <summary>
    ''' colItemID, colHealthImage, colHealthCaption and colAssetLocation are assigned only when a
    ''' layout row carries the matching name. None of the layout rows built here do, so these keep
    ''' 0.
    ''' </summary>
    Private colItemID As Int16
    Private colHealthImage As Int16
    Private colHealthCaption As Int16
    Private colHealthImageIndex As Int16
    Private colAssetLocation As Int16

    ''' <summary>
    ''' Passes the reference objects to BelmemexForm before the designer builds the controls. The
    ''' grid stays empty until forminitialize runs.
    ''' </summary>
    Public Sub New(ByRef reference_objects As ReferenceObjects)
        MyBase.New(reference_objects, True)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Only stores the string. forminitialize fills the text box from it, and every text change
    ''' refills the box.
    ''' </summary>
    Public WriteOnly Property setTextBoxSearchCriteriaString As String
        Set(ByVal value As String)
            Me._textBoxSearchCriteriaString = value
        End Set
    End Property
    Public ReadOnly Property getTextBoxSearchCriteriaString As String
        Get
            Return Me._textBoxSearchCriteriaString
        End Get
    End Property
    Public Property dsSearchResult As DataSet
        Set(value As DataSet)
            Me._dsSearchResult = value
        End Set
        Get
            Return Me._dsSearchResult
        End Get
    End Property
    Public Property formAdvancedSearchCriteriaRef As formAdvancedSearchCriteria
        Set(value As formAdvancedSearchCriteria)
            Me._formAdvancedSearchCriteriaRef = value
        End Set
        Get
            Return Me._formAdvancedSearchCriteriaRef
        End Get
    End Property
    ''' <summary>
    ''' Forwards the value to the base form's AssemblyLocation; nothing in this class reads it back.
    ''' </summary>
    Public WriteOnly Property setlocation As String
        Set(ByVal value As String)
            MyBase.AssemblyLocation = value
        End Set
    End Property

    ' initialize form
    Public Sub forminitialize()
        ' The handlers are attached here rather than through Handles. Calling forminitialize twice
        ' attaches them twice, and each event then runs twice.
        AddHandler fpAdvSearch.AutoSortedColumn, AddressOf fps_AutoSortedColumn
        AddHandler fpAdvSearch.SelectionChanged, AddressOf AssetList_SelectionChanged
        ' The data and layout tables must exist before the fill, and the fill must finish before
        ' binding. The incoming DataSet must hold a table named q_belmemex_motor_search.
        AssetList_CreateDataSet()
        AssetList_filldsTable_Data(Me._dsSearchResult, "q_belmemex_motor_search")
        ' The sheet is captured before binding because AssetList_Load_dsAssetList works through
        ' _ssAssetList. Rows.Count 0 removes any designer rows, and the load turns the column
        ' header back on.
        Me._ssAssetList = fpAdvSearch.ActiveSheet
        Me._ssAssetList.ColumnHeaderVisible = False
        Me._ssAssetList.RowHeaderVisible = False
        Me._ssAssetList.Rows.Count = 0
        AssetList_Load_dsAssetList()
        ' Each '|' starts a new line, so 'a|b|c' shows as three lines.
        Me.TextBoxSearchCriteria.Lines = Me._textBoxSearchCriteriaString.Split(New Char() {"|"c})
        ' Runs after the load, so the label shows the bound row count.
        UpdateResultsCount()

        ' pass the module reference object to be filled here.
        If Me._formAdvancedSearchCriteriaRef IsNot Nothing Then
            Me._formAdvancedSearchCriteriaRef.setCriteriaString = Me._textBoxSearchCriteriaString
            Me._formAdvancedSearchCriteriaRef.forminitialize()
            Me._formAdvancedSearchCriteriaRef.BringToFront()

        End If
    End Sub

    ''' <summary>
    ''' Runs after the sheet has sorted on a header click. It decides which column becomes the
    ''' effective sort key and which indicator is shown. The selection is cleared before any rows
    ''' move.
    ''' </summary>
    Private Sub fps_AutoSortedColumn(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.AutoSortedColumnEventArgs)
        Me._ssAssetList.ClearSelection()
        Dim bool_is_asc As Boolean = True
        ' Columns 1 to 5 (Voltage, HP, KW, FLA, Speed) are stored as text, where '100' would sort
        ' before '20'. Their rows are therefore sorted again on the Double copies. For example,
        ' the first click on HP sorts ascending by HP_DBL.
        If Me._ssAssetList.ColumnAutoSorted > 0 And Me._ssAssetList.ColumnAutoSorted < 6 Then

            ' A repeat click on the same column flips to descending only when the stored direction
            ' equals 1. A click on any other column starts again at ascending.
            If lastSortedDirection = 1 And colLastSortedColumn = Me._ssAssetList.ColumnAutoSorted Then
                bool_is_asc = False
            End If
            colLastSortedColumn = Me._ssAssetList.ColumnAutoSorted
            If bool_is_asc Then
                lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Ascending
                Me._ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Ascending
            Else
                lastSortedDirection = FarPoint.Win.Spread.Model.SortIndicator.Descending
                Me._ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.Descending
            End If
            Me._ssAssetList.Columns(colLastSortedColumn).SortIndicator = lastSortedDirection
            ' Clicks on columns 1 to 5 sort the rows by the column 19 positions to the right, not
            ' by the clicked one. A click on column 2 sorts by column 21, so moving a layout row
            ' changes which column that is.
            Me._ssAssetList.AutoSortColumn(Me._ssAssetList.ColumnAutoSorted + 19, bool_is_asc)
        ElseIf (Me._ssAssetList.ColumnAutoSorted < 18) Then
            colLastSortedColumn = Me._ssAssetList.ColumnAutoSorted
            lastSortedDirection = Me._ssAssetList.Columns(colLastSortedColumn).SortIndicator
            Me._ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None
        End If
        End Sub

    ''' <summary>
    ''' Builds a new DataSet on each call. The 'data' table holds the visible values as text, plus
    ''' *_DBL copies as Double for numeric sorting. Its 'Tag' column is typed Object so that it can
    ''' carry one TagDataTreeList per row.
    ''' </summary>
    Private Function AssetList_CreateDataSet() As Boolean
        Me._dsAssetList = New DataSet
        Me._dsAssetList.DataSetName = "AssetList"

        Dim dt_layout As New DataTable
        dt_layout.TableName = "layout"
        dt_layout.Columns.Add(New DataColumn("OrderSeq", System.Type.GetType("System.Int16"), ""))
        dt_layout.Columns.Add(New DataColumn("DataColumnName", System.Type.GetType("System.String"), ""))
        dt_layout.Columns.Add(New DataColumn("DisplayName", System.Type.GetType("System.String"), ""))
        dt_layout.Columns.Add(New DataColumn("IsShowing", System.Type.GetType("System.Boolean"), ""))
        dt_layout.Columns.Add(New DataColumn("HorizontalAlignment", System.Type.GetType("System.String"), ""))
        dt_layout.Columns.Add(New DataColumn("VerticleAlignment", System.Type.GetType("System.String"), ""))
        dt_layout.Columns.Add(New DataColumn("defColumnWidth", System.Type.GetType("System.Int16"), ""))

        Me._dsAssetList.Tables.Add(dt_layout)

        Dim dt_data As New DataTable
        dt_data.TableName = "data"
        dt_data.Columns.Add(New DataColumn("user_tag_ident", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("Voltage", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("HP", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("KW", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("FLA", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("Speed", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("asset_org_site", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("asset_id", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("asset_UUID", System.Type.GetType("System.String"), ""))
        ' Object type lets a whole TagDataTreeList sit in a cell, where getActiveTagFromRow reads
        ' it back.
        dt_data.Columns.Add(New DataColumn("Tag", System.Type.GetType("System.Object"), ""))
        dt_data.Columns.Add(New DataColumn("as_db_site", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("as_db_id", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("segment_site", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("segment_uuid", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("lc_health_level_id", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("lc_color_code", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("name", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("circuit", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("lc_user_as_tag", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("as_type_code", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("belmemex_as_type_id", System.Type.GetType("System.String"), ""))
        dt_data.Columns.Add(New DataColumn("belmemex_health_name", System.Type.GetType("System.String"), ""))

        ' Numeric copies of the five text columns above. AssetList_filldsTable_Data fills them,
        ' and fps_AutoSortedColumn uses them as sort keys.
        dt_data.Columns.Add(New DataColumn("Voltage_DBL", System.Type.GetType("System.Double"), ""))
        dt_data.Columns.Add(New DataColumn("HP_DBL", System.Type.GetType("System.Double"), ""))
        dt_data.Columns.Add(New DataColumn("KW_DBL", System.Type.GetType("System.Double"), ""))
        dt_data.Columns.Add(New DataColumn("FLA_DBL", System.Type.GetType("System.Double"), ""))
        dt_data.Columns.Add(New DataColumn("Speed_DBL", System.Type.GetType("System.Double"), ""))

        Me._dsAssetList.Tables.Add(dt_data)
        ' The layout is filled only after both tables exist; AssetList_Load_dsAssetList reads
        ' both.
        AssetList_filldsTable_Layout()
        Return True
    End Function

    ''' <summary>
    ''' The row order here is the sheet column order, because each AddLayoutRow call takes the next
    ''' OrderSeq, starting at 0. Moving, adding or removing a row shifts every later column index.
    ''' Three things depend on those indexes: the +19 offset and the 1-to-5 and below-18 ranges in
    ''' fps_AutoSortedColumn, and the fixed cells 6 and 8 read in AssetList_UpdateSingleSelect.
    ''' </summary>
    Private Function AssetList_filldsTable_Layout() As Boolean
        ' Starts at 0, the Int16 default, and AddLayoutRow advances it through ByRef.
        Dim append_order_seq As Int16
        Dim dt As DataTable = Me._dsAssetList.Tables("layout")
        ' OrderSeq 0. This is the only visible column whose caption does not go through
        ' MultiLang.Translate.
        AddLayoutRow(dt, append_order_seq, "user_tag_ident", "Asset Name", True)
        AddLayoutRow(dt, append_order_seq, "Voltage", MultiLang.Translate("Voltage"), True)

        AddLayoutRow(dt, append_order_seq, "HP", MultiLang.Translate("HP"), True)
        AddLayoutRow(dt, append_order_seq, "KW", MultiLang.Translate("KW"), True)
        AddLayoutRow(dt, append_order_seq, "FLA", MultiLang.Translate("FLA"), True)
        AddLayoutRow(dt, append_order_seq, "Speed", MultiLang.Translate("Speed"), True)

        ' Every column from here on is hidden. Column 6 (asset_org_site) and column 8 (asset_UUID)
        ' are read by position on single selection, and column 9 (Tag) holds the row's
        ' TagDataTreeList.
        AddLayoutRow(dt, append_order_seq, "asset_org_site", "asset_org_site", False)
        AddLayoutRow(dt, append_order_seq, "asset_id", "asset_id", False)
        AddLayoutRow(dt, append_order_seq, "asset_UUID", "asset_UUID", False)
        AddLayoutRow(dt, append_order_seq, "Tag", "Tag", False)
        AddLayoutRow(dt, append_order_seq, "as_db_site", "as_db_site", False)
        AddLayoutRow(dt, append_order_seq, "as_db_id", "as_db_id", False)
        AddLayoutRow(dt, append_order_seq, "segment_site", "segment_site", False)
        AddLayoutRow(dt, append_order_seq, "segment_uuid", "segment_uuid", False)
        AddLayoutRow(dt, append_order_seq, "lc_health_level_id", "lc_health_level_id", False)
        AddLayoutRow(dt, append_order_seq, "lc_color_code", "lc_color_code", False)
        AddLayoutRow(dt, append_order_seq, "name", "name", False)

        ' circuit and lc_user_as_tag exist in the data table but have no layout row, so
        ' as_type_code takes OrderSeq 17.
        AddLayoutRow(dt, append_order_seq, "as_type_code", "as_type_code", False)
        AddLayoutRow(dt, append_order_seq, "belmemex_as_type_id", "belmemex_as_type_id", False)
        ' The caption differs from the data column name, but this column is hidden anyway.
        AddLayoutRow(dt, append_order_seq, "belmemex_health_name", "belmemex_severity_name", False)

        ' OrderSeq 20 to 24 are the numeric copies of columns 1 to 5, each exactly 19 positions
        ' further on.
        AddLayoutRow(dt, append_order_seq, "Voltage_DBL", "Voltage_DBL", False)
        AddLayoutRow(dt, append_order_seq, "HP_DBL", "HP_DBL", False)
        AddLayoutRow(dt, append_order_seq, "KW_DBL", "KW_DBL", False)
        AddLayoutRow(dt, append_order_seq, "FLA_DBL", "FLA_DBL", False)
        AddLayoutRow(dt, append_order_seq, "Speed_DBL", "Speed_DBL", False)
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the 'data' table with one row per row of the named incoming table. The incoming
    ''' table must carry every column read below, or DataRow.Item throws. Nothing here catches that,
    ''' so the failure reaches forminitialize.
    ''' </summary>
    Private Function AssetList_filldsTable_Data(ByVal incoming_dataset As DataSet, ByVal table_name As String) As Boolean
        ' Cleared first, so a repeat fill does not add to the earlier rows.
        Me._dsAssetList.Tables("data").Rows.Clear()
        For Each row As DataRow In incoming_dataset.Tables(table_name).Rows
            Dim row_data As DataRow = Me._dsAssetList.Tables("data").NewRow
            row_data.Item("user_tag_ident") = row.Item("user_tag_ident")
            row_data.Item("Voltage") = row.Item("Voltage")
            row_data.Item("HP") = row.Item("HP")
            row_data.Item("KW") = row.Item("KW")
            row_data.Item("FLA") = row.Item("FLA")
            row_data.Item("Speed") = row.Item("Speed")

            row_data.Item("asset_org_site") = row.Item("asset_org_site")
            ' Stored as text whatever type the source column has.
            row_data.Item("asset_UUID") = row.Item("asset_UUID").ToString
            ' Builds a TagDataTreeList for the row, which may query PdO once per row. DoEvents
            ' lets pending window messages run between those steps while the loop is long.
            row_data.Item("Tag") = LoadTagDataFromRow(row)
            Application.DoEvents()
            row_data.Item("as_db_site") = row.Item("as_db_site")
            row_data.Item("as_db_id") = row.Item("as_db_id")

            row_data.Item("segment_site") = row.Item("segment_site")
            row_data.Item("segment_uuid") = row.Item("segment_uuid")
            row_data.Item("lc_health_level_id") = row.Item("lc_health_level_id")
            ' 'name' takes the same value as user_tag_ident.
            row_data.Item("name") = row.Item("user_tag_ident")
            row_data.Item("as_type_code") = row.Item("as_type_code")
            Application.DoEvents()
            ' Numeric copies are made only for non-null values; a null leaves the Double column
            ' DBNull. For example, Voltage '480' gives Voltage_DBL 480.0. A text that is not
            ' numeric makes CDbl throw.
            If Not (row.Item("Voltage") Is DBNull.Value) Then row_data.Item("Voltage_DBL") = CDbl(row.Item("Voltage"))
            If Not (row.Item("HP") Is DBNull.Value) Then row_data.Item("HP_DBL") = CDbl(row.Item("HP"))
            If Not (row.Item("KW") Is DBNull.Value) Then row_data.Item("KW_DBL") = CDbl(row.Item("KW"))
            If Not (row.Item("FLA") Is DBNull.Value) Then row_data.Item("FLA_DBL") = CDbl(row.Item("FLA"))
            If Not (row.Item("Speed") Is DBNull.Value) Then row_data.Item("Speed_DBL") = CDbl(row.Item("Speed"))

            Me._dsAssetList.Tables("data").Rows.Add(row_data)
        Next
    End Function

    ''' <summary>
    ''' Appends one layout row with the current order_seq, then advances it by one through ByRef, so
    ''' consecutive calls give 0, 1, 2 and so on. The alignments default to empty and the width to
    ''' -1. The load step treats these as no alignment and no minimum width.
    ''' </summary>
    Private Sub AddLayoutRow(ByRef layout_datatable As DataTable, ByRef order_seq As Int16, ByVal col_name As String, ByVal display_name As String, ByVal is_showing As Boolean, Optional ByVal horizontal_alignment As String = "", Optional ByVal verticle_alignment As String = "", Optional ByVal def_column_width As Int16 = -1)
        Dim row As DataRow = layout_datatable.NewRow
        row.Item("OrderSeq") = order_seq
        row.Item("DataColumnName") = col_name
        row.Item("DisplayName") = display_name
        row.Item("IsShowing") = is_showing
        row.Item("HorizontalAlignment") = horizontal_alignment
        row.Item("VerticleAlignment") = verticle_alignment
        row.Item("defColumnWidth") = def_column_width
        layout_datatable.Rows.Add(row)

        order_seq += CShort(1)
    End Sub

    ''' <summary>
    ''' Binds the sheet to the 'data' table, then applies the layout by position. For each sheet
    ''' column index it looks up the layout row whose OrderSeq equals that index. It then enables
    ''' header-click sorting and sorts all rows ascending on colAssetName.
    ''' </summary>
    Private Sub AssetList_Load_dsAssetList()
        Me.fpAdvSearch.SetCursor(FarPoint.Win.Spread.CursorType.Normal, Cursors.Arrow)

        Me._ssAssetList.ColumnHeaderVisible = True
        ' The binding is reset to Nothing before the new table is assigned.
        Me._ssAssetList.DataSource = Nothing
        Me._ssAssetList.DataSource = Me._dsAssetList.Tables("data")
        Me._ssAssetList.AutoGenerateColumns = False
        Dim bool_issuccess As Boolean
        Dim ss_align_type As String
        Dim int_align_width As Integer
        Dim ix_col As Int16
        ' This first result, holding all rows, is replaced on every loop pass. After the loop it
        ' holds only the match for the last column index.
        Dim possibleMatches() As DataRow = Me._dsAssetList.Tables("layout").Select("", "OrderSeq Asc")
        For ix_col = 0 To Me._ssAssetList.ColumnCount - 1
            ' Filters on OrderSeq; for example, column 9 finds the 'Tag' row.
            possibleMatches = Me._dsAssetList.Tables("layout").Select("OrderSeq='" & ix_col & "'", "OrderSeq Asc")
            If possibleMatches.Length > 0 Then
                Me._ssAssetList.Columns(CInt(ix_col)).DataField = CStr(possibleMatches(0).Item("DataColumnName"))
                Me._ssAssetList.Columns(CInt(ix_col)).Label = CStr(possibleMatches(0).Item("DisplayName"))
                Me._ssAssetList.Columns(CInt(ix_col)).Visible = CBool(possibleMatches(0).Item("IsShowing"))

                ' Only the lowercase values 'top', 'bottom', 'center' and 'general' match. The
                ' empty default leaves the column's alignment as the sheet set it.
                ss_align_type = CStr(possibleMatches(0).Item("VerticleAlignment"))
                Select Case ss_align_type
                    Case "top"
                        Me._ssAssetList.Columns(CInt(ix_col)).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Top
                    Case "bottom"
                        Me._ssAssetList.Columns(CInt(ix_col)).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
                    Case "center"
                        Me._ssAssetList.Columns(CInt(ix_col)).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    Case "general"
                        Me._ssAssetList.Columns(CInt(ix_col)).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.General
                End Select
                ss_align_type = CStr(possibleMatches(0).Item("HorizontalAlignment"))
                Select Case ss_align_type
                    Case "left"
                        Me._ssAssetList.Columns(CInt(ix_col)).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                    Case "right"
                        Me._ssAssetList.Columns(CInt(ix_col)).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Right
                    Case "center"
                        Me._ssAssetList.Columns(CInt(ix_col)).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    Case "general"
                        Me._ssAssetList.Columns(CInt(ix_col)).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.General
                End Select

                ' Records the positions of columns that other handlers address by index. Of these
                ' names, only 'Tag' occurs in the layout built here.
                Select Case CStr(possibleMatches(0).Item("DataColumnName"))
                    Case "HealthImage"
                        colHealthImage = ix_col
                    Case "Health"
                        colHealthCaption = ix_col
                    Case "ImageIndex"
                        colAssetName = ix_col
                    Case "ItemID"
                        With Me._ssAssetList.Columns(ix_col)
                            .Width = 60.0!
                            .Resizable = False
                            .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                            .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                        End With
                        colItemID = ix_col
                    Case "Tag"
                        colTag = ix_col
                    Case "AssetLocation"
                        colAssetLocation = ix_col
                End Select

            Else
                ' Sheet columns without a layout row are blanked and hidden, for example any
                ' column past OrderSeq 24.
                Me._ssAssetList.Columns(CInt(ix_col)).DataField = ""
                Me._ssAssetList.Columns(CInt(ix_col)).Label = ""
                Me._ssAssetList.Columns(CInt(ix_col)).Visible = False

            End If
        Next

        Me._ssAssetList.RowHeaderVisible = False
        Me._ssAssetList.RowHeaderColumnCount = 0

        'Sorting
        'Set AllowAutoSort of SheetView First
        Me._ssAssetList.Columns(-1).AllowAutoSort = True
        For ix_col = 0 To Me._ssAssetList.Columns.Count - 1
            Me._ssAssetList.Columns(ix_col).AllowAutoSort = True
        Next
        ' colLastSortedColumn is 0 on the first load, so this clears column 0's indicator.
        Me._ssAssetList.Columns(colLastSortedColumn).SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.None

        ' Runs only when the sheet auto-sizes from data. It turns auto-sizing off and widens a
        ' column to defColumnWidth where that value is larger. Every layout row here has width -1,
        ' and the rows walked are only the last loop match, so the current layout changes no
        ' widths.
        If Me._ssAssetList.DataAutoSizeColumns Then
            Me._ssAssetList.DataAutoSizeColumns = False
            For Each layout_row As DataRow In possibleMatches
                ix_col = CShort(layout_row.Item("OrderSeq"))

                int_align_width = CInt(layout_row.Item("defColumnWidth"))
                Select Case int_align_width
                    Case Is > 0
                        If Me._ssAssetList.Columns(ix_col).Width < layout_row.Item("defColumnWidth") Then Me._ssAssetList.Columns(ix_col).Width = CSng(layout_row.Item("defColumnWidth"))
                End Select
            Next
            Me._ssAssetList.ClearSelection()
        End If
        ' Specify the sort direction and load the array.
        Dim al As ArrayList = New ArrayList
        ' The flag is reused as the sort direction: True means ascending.
        bool_issuccess = True '  ==> true for ascending false for descending
        al.Add(New FarPoint.Win.Spread.SortInfo(colAssetName, bool_issuccess))

        Dim sort_info() As FarPoint.Win.Spread.SortInfo = CType(al.ToArray(GetType(FarPoint.Win.Spread.SortInfo)), FarPoint.Win.Spread.SortInfo())
        ' Initial order is all rows by Asset Name, ascending.
        Me._ssAssetList.SortRows(0, Me._ssAssetList.RowCount, sort_info)

        Me._ssAssetList.Columns.Default.ShowSortIndicator = True
        Me._ssAssetList.Columns(colAssetName).ShowSortIndicator = True
    End Sub

    ''' <summary>
    ''' Routes each selection change. No ranges clears the active asset, and a single one-row range
    ''' makes that row the active asset. Anything else, whether one range of several rows or several
    ''' ranges, becomes a multi-selection. The selected-count label is refreshed afterwards in every
    ''' case.
    ''' </summary>
    Private Sub AssetList_SelectionChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.SelectionChangedEventArgs)
        Dim arr_cell_range() As FarPoint.Win.Spread.Model.CellRange = Me._ssAssetList.GetSelections()
        If Me._ssAssetList.SelectionCount = 0 Then
            AssetList_UpdateNoSelection()
        ElseIf Me._ssAssetList.SelectionCount = 1 Then
            If arr_cell_range(0).RowCount = 1 Then
                AssetList_UpdateSingleSelect(arr_cell_range)
            Else
                AssetList_UpdateMultiSelect(arr_cell_range)
            End If
        Else
            AssetList_UpdateMultiSelect(arr_cell_range)
        End If
        Me.UpdateSelectedAssetCount()
    End Sub
    ''' <summary>
    ''' Returns to single-select mode with no asset by setting the ActiveAsset site and UUID to
    ''' Nothing.
    ''' </summary>
    Private Sub AssetList_UpdateNoSelection()
        MyBase.UI.activeSelection.setSingleSelectMode()
        MyBase.ActiveAsset.asset_org_site = Nothing
        MyBase.ActiveAsset.asset_UUID = Nothing
    End Sub

    ''' <summary>
    ''' Reads site and UUID from hidden columns 6 and 8 of the selected row, which are
    ''' asset_org_site and asset_UUID in the layout order. It publishes them through
    ''' General.setAssetActiveSelection, the UI notification and AssetInterface. The asset summary
    ''' is refreshed only when clsFormRef.AssetSummary exists, and any exception from it is
    ''' swallowed so the selection still completes.
    ''' </summary>
    Private Sub AssetList_UpdateSingleSelect(Optional ByVal arr_cell_range() As FarPoint.Win.Spread.Model.CellRange = Nothing)
        MyBase.UI.activeSelection.setSingleSelectMode()
        Dim single_selected_tag_data As TagDataTreeList = getActiveTagFromRow(CShort(arr_cell_range(0).Row))
        Dim str_assetsite_value As String = CType(Me._ssAssetList.Cells(arr_cell_range(0).Row, 6).Value, String)
        Dim str_assetuuid_value As String = CType(Me._ssAssetList.Cells(arr_cell_range(0).Row, 8).Value, String)

        General.setAssetActiveSelection(MyBase.UI, MyBase.PdO, str_assetsite_value, str_assetuuid_value)

        MyBase.UI.AssetSelectionNotification()
        _assetInterface.updateAssetActiveSelections(str_assetsite_value, str_assetuuid_value, True)
        Try
            If clsFormRef.AssetSummary IsNot Nothing Then
                _assetInterface.assetSummary(False, False)
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Builds a new multi-selection from every row of every range. The UI's current multi-selection
    ''' DataSet is copied for its schema and emptied, then one 'item' row is added per sheet row
    ''' that has a TagDataTreeList. The copy replaces the UI's DataSet before the mode switch and
    ''' notification. Any failure is logged and shown as a translated message, and the cursor is
    ''' reset either way.
    ''' </summary>
    Private Sub AssetList_UpdateMultiSelect(Optional ByVal arr_cell_range() As FarPoint.Win.Spread.Model.CellRange = Nothing)
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim ds As DataSet = MyBase.UI.activeSelection.UIMultiSelectionDataSet.copy
            ds.Tables(0).Clear()
            Dim obj_tag_data As Object
            Dim obj_dr As DataRow
            Dim ix_selection_check As Int16
            Dim ix_select_asset As Int16
            ' The counters are Int16, so a row index above 32767 makes CShort overflow.
            For ix_selection_check = 0 To CShort(arr_cell_range.GetUpperBound(0))
                For ix_select_asset = 0 To CShort(arr_cell_range(ix_selection_check).RowCount - 1)
                    ' A row at or past the end of the sheet returns Nothing and is skipped, so a
                    ' range one row longer than the sheet adds no extra item.
                    obj_tag_data = getActiveTagFromRow(CShort(arr_cell_range(ix_selection_check).Row + ix_select_asset))
                    If obj_tag_data IsNot Nothing Then
                        obj_dr = ds.Tables("item").NewRow
                        obj_dr.Item("asset_org_site") = obj_tag_data.asset_org_site
                        obj_dr.Item("asset_UUID") = obj_tag_data.asset_UUID
                        obj_dr.Item("name") = obj_tag_data.name
                        obj_dr.Item("circuit") = obj_tag_data.circuit
                        obj_dr.Item("lc_user_as_tag") = obj_tag_data.lc_user_as_tag
                        obj_dr.Item("as_db_site") = obj_tag_data.as_db_site
                        obj_dr.Item("as_db_id") = obj_tag_data.as_db_id
                        obj_dr.Item("as_type_code") = obj_tag_data.as_type_code
                        obj_dr.Item("asset_segmentsite") = obj_tag_data.asset_segmentsite
                        obj_dr.Item("asset_segment_uuid") = obj_tag_data.asset_segment_uuid
                        obj_dr.Item("lc_health_level_id") = obj_tag_data.lc_health_level_id
                        obj_dr.Item("belmemex_health_name") = obj_tag_data.belmemex_health_name
                        ds.Tables("item").Rows.Add(obj_dr)
                    End If
                Next
            Next
            ' Stored as a copy with changes accepted, so the UI's DataSet has no pending added
            ' rows.
            MyBase.UI.activeSelection.UIMultiSelectionDataSet = ds.Copy
            MyBase.UI.activeSelection.UIMultiSelectionDataSet.AcceptChanges()
            MyBase.UI.activeSelection.setMultiSelectMode()
            MyBase.UI.activeSelection.nodeType = "asset"
            MyBase.UI.AssetSelectionNotification()
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Select All has Failed!"))
        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns the TagDataTreeList in column colTag of the given row. It returns Nothing when the
    ''' index is at or past RowCount, or when reading or casting the cell fails; such failures are
    ''' logged through Debug.DisplayError.
    ''' </summary>
    Private Function getActiveTagFromRow(ByVal current_row_index As Int16) As TagDataTreeList
        Try
            If current_row_index < Me._ssAssetList.RowCount Then
                Return CType(Me._ssAssetList.Cells(CInt(current_row_index), colTag).Value, TagDataTreeList)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the TagDataTreeList for one search row. It returns an empty TagDataTreeList on any
    ''' exception rather than failing the whole fill.
    ''' </summary>
    Private Function LoadTagDataFromRow(ByVal incoming_datarow As DataRow) As TagDataTreeList
        Try
            Dim tag_data As New TagDataTreeList
            tag_data.asset_org_site = incoming_datarow.Item("asset_org_site")

            tag_data.asset_UUID = incoming_datarow.Item("asset_UUID").ToString

            tag_data.name = incoming_datarow.Item("user_tag_ident")
            tag_data.as_db_site = incoming_datarow.Item("as_db_site")
            tag_data.as_db_id = incoming_datarow.Item("as_db_id")
            tag_data.as_type_code = incoming_datarow.Item("as_type_code")
            tag_data.asset_segmentsite = incoming_datarow.Item("segment_site")
            tag_data.asset_segment_uuid = incoming_datarow.Item("segment_uuid").ToString

            tag_data.lc_health_level_id = incoming_datarow.Item("lc_health_level_id")
            tag_data.circuit = ""
            tag_data.lc_user_as_tag = ""

            Dim asset_results As DataSet = Nothing
            ' The check runs per row, but the answer is the same for every row of one table, so
            ' either every row queries PdO or none do. Without lc_circuit, circuit and
            ' lc_user_as_tag are taken from PdO.getAssetsList only when exactly one 'asset' row
            ' comes back. Null values leave them as empty strings.
            If incoming_datarow.Table.Columns.Contains("lc_circuit") = False Then
                asset_results = New DataSet
                asset_results = CType(MyBase.PdO.getAssetsList(incoming_datarow.Item("asset_org_site"), incoming_datarow.Item("asset_UUID").ToString), DataSet)
                If asset_results.Tables("asset").Rows.Count = 1 Then
                    If Not (asset_results.Tables("asset").Rows(0).Item("circuit") Is DBNull.Value) Then tag_data.circuit = CStr(asset_results.Tables("asset").Rows(0).Item("circuit"))
                    If Not (asset_results.Tables("asset").Rows(0).Item("lc_user_as_tag") Is DBNull.Value) Then tag_data.lc_user_as_tag = CStr(asset_results.Tables("asset").Rows(0).Item("lc_user_as_tag"))
                End If
            Else
                If Not (incoming_datarow.Item("lc_circuit") Is DBNull.Value) Then tag_data.circuit = CStr(incoming_datarow.Item("lc_circuit"))
                If Not (incoming_datarow.Item("lc_user_as_tag") Is DBNull.Value) Then tag_data.lc_user_as_tag = CStr(incoming_datarow.Item("lc_user_as_tag"))
            End If

            Return tag_data
        Catch ex As Exception
            Return New TagDataTreeList
        End Try
    End Function

    ''' <summary>
    ''' Close path for the owner. The flag is set before Close, so it is already true while the form
    ''' closes, and the form is then disposed.
    ''' </summary>
    Public Sub CloseFromParent()
        _closeFromParent_val = True
        Me.Close()
        Me.Dispose()
    End Sub
#Region "buttons"
    ''' <summary>
    ''' The form is disposed right after closing, so it cannot be shown again.
    ''' </summary>
    Private Sub buttonCloseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Selects every row as one range and turns it into a multi-selection. The selection is cleared
    ''' and the count label reset before AddSelection. AssetList_UpdateMultiSelect is called
    ''' directly with the new ranges, and the count label is refreshed again at the end.
    ''' </summary>
    Private Sub buttonSelectAllClicked(ByVal o As Object, ByVal e As System.EventArgs) Handles ButtonSelectAll.Click
        Dim startColumn As Int16 = -1
        Dim rowCount As Int16 = -1

        rowCount = CShort(Me._ssAssetList.Rows.Count)

        Me._ssAssetList.ClearSelection()
        Me._ssAssetList.Models.Selection.ClearSelection()
        Me.UpdateSelectedAssetCount()
        ' Starts at row 0 with a row count of Rows.Count, passing -1 as both the start column and
        ' the column count.
        Me._ssAssetList.AddSelection(0, startColumn, CInt(rowCount), startColumn)

        Dim arr_cell_range() As FarPoint.Win.Spread.Model.CellRange = Me._ssAssetList.GetSelections()
        Me.AssetList_UpdateMultiSelect(arr_cell_range)
        Me.UpdateSelectedAssetCount()
    End Sub

#End Region ' buttons

    ''' <summary>
    ''' Counts the bound rows. It is called only from forminitialize, so the label shows the size of
    ''' the search result at load.
    ''' </summary>
    Private Sub UpdateResultsCount()
        Me.LabelResultsCount.Text = MultiLang.TranslateFormat("{0} Assets", Me._ssAssetList.Rows.Count)
    End Sub
    ''' <summary>
    ''' Adds up the row counts of all selected ranges; ranges of 3 and 2 rows show 5. Overlapping
    ''' ranges count their shared rows twice, and a total past 32767 overflows the Int16 counter.
    ''' </summary>
    Private Sub UpdateSelectedAssetCount()
        Dim arr_cell_range() As FarPoint.Win.Spread.Model.CellRange = Me._ssAssetList.GetSelections()
        Dim cell_range As FarPoint.Win.Spread.Model.CellRange
        Dim cnt_selected_assets As Int16 = 0
        If arr_cell_range.Length > 0 Then
            For Each cell_range In arr_cell_range
                cnt_selected_assets += CShort(cell_range.RowCount)
            Next
        End If
        Me.LabelSelectedCount.Text = MultiLang.TranslateFormat("{0} Selected", cnt_selected_assets)
    End Sub

    ''' <summary>
    ''' Opens the criteria form only once. A new form gets a reference back to this results form, is
    ''' registered with the UI, receives the criteria string and is initialised before Show. While
    ''' the reference is set, the existing form is only raised.
    ''' </summary>
    Private Sub buttonShowAllCriteriaClicked(ByVal o As Object, ByVal e As System.EventArgs) Handles ButtonShowSearchCriteria.Click
        If Me._formAdvancedSearchCriteriaRef Is Nothing Then
            Dim advanced_search_criteria_form As New formAdvancedSearchCriteria
            Me._formAdvancedSearchCriteriaRef = advanced_search_criteria_form
            advanced_search_criteria_form.setResultsRef = Me
            MyBase.UI.addform(advanced_search_criteria_form)
            advanced_search_criteria_form.setCriteriaString = Me._textBoxSearchCriteriaString
            advanced_search_criteria_form.forminitialize()
            advanced_search_criteria_form.Show()
        Else
            Me._formAdvancedSearchCriteriaRef.BringToFront()
        End If


    End Sub

    ''' <summary>
    ''' Re-applies the stored criteria on every change, so the box always shows
    ''' _textBoxSearchCriteriaString split at '|' and user edits do not stay.
    ''' </summary>
    Private Sub TextBoxSearchCriteria_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSearchCriteria.TextChanged
        TextBoxSearchCriteria.Lines = Me._textBoxSearchCriteriaString.Split(New Char() {"|"c})
    End Sub

End Class
End Namespace
