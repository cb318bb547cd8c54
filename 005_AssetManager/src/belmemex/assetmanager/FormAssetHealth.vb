' Shows a list of assets and their health in a FarPoint spread sheet and pushes the rows a user
' picks into the UI's shared active selection. formInitialize stores the display mode, fills the
' asset DataSet, binds it through AssetList_Load_dsAssetList and then wires the grid's handlers.
' Each sheet column is placed by a layout table whose OrderSeq is the column index, and each row's
' Tag cell carries a TagDataTreeList that the selection methods read back. In Unsaved mode a wider
' layout is used, normal selection is ignored, and a double-click publishes a row and passes its
' test date to a graph component. Clicks on the three local date columns are sorted through their
' hidden GMT columns.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports belmemex.util

Namespace belmemex.assetmanager
Partial Public Class FormAssetHealth

    Public IsLoading As Boolean = True
    ''' <summary>
    ''' Declared without a type, so it is an Object and convertRGBStringToInteger in
    ''' LoadTagDataFromRow is bound at run time.
    ''' </summary>
    Private _util = New Util

    ' ***** Database layer access - Begin *****
    Private _assetInterface As AssetInterface = AssetInterface.GetInstance()

    ''' <summary>
    ''' Write-only settings that only store their value in the private fields of the Global
    ''' Variables region.
    ''' </summary>
    Public WriteOnly Property eam_linked_assets_only As Boolean
        Set(value As Boolean)
            _eamLinkedAssetsOnly = value
        End Set
    End Property
    ''' <summary>
    ''' The String is converted to the Integer field _health_levelVal on assignment, so it must hold
    ''' a whole number or the setter throws an InvalidCastException.
    ''' </summary>
    Public WriteOnly Property health_level As String
        Set(value As String)
            _health_levelVal = value
        End Set
    End Property
    Public WriteOnly Property health_name As String
        Set(value As String)
            _health_nameVal = value
        End Set
    End Property


    Public Property site_code() As String
        Get
            Return _siteVal
        End Get
        Set(ByVal value As String)
            _siteVal = value
        End Set
    End Property

    ' ***** Database layer access - End *****

    Public WriteOnly Property setLocation() As String
        Set(ByVal Value As String)
            ' The folder that FullIconsPathLocation puts in front of Icons; if it is never set,
            ' the path cannot be combined and every health image comes back as Nothing.
            _assemblyLocation = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the designer controls and attaches the EAM delete button handler; the grid handlers
    ''' are attached later, by formInitialize.
    ''' </summary>
    Public Sub New(ByRef references As ReferenceObjects)
        MyBase.New(references, True)

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        AddHandler btnEAMDeleteTest.Click, AddressOf btnEAMDeleteTest_Click
    End Sub 'New

#Region " Global Variables and Declarations " '******************************************************

    ' ***** Database layer access - Begin *****


    Private _eamLinkedAssetsOnly As Boolean
    Private _siteVal As String
    ''' <summary>
    ''' Holds the converted health_level value; 0 until that property is set.
    ''' </summary>
    Private _health_levelVal As Integer
    Private _health_nameVal As String = ""

#End Region ' Global variables and declarations ********************************************************

    ''' <summary>
    ''' Two tables: layout, with one row per sheet column, and data, which is bound to the sheet.
    ''' Either CreateDataSet method replaces it with a new DataSet.
    ''' </summary>
    Private _dsAssetList As DataSet
    ''' <summary>
    ''' The active sheet of fpsAssetCondition, cached by formInitialize; every list method below
    ''' needs it set first.
    ''' </summary>
    Private _ssAssetList As SheetView
    Private _assemblyLocation As String

    ''' <summary>
    ''' Column indexes captured in AssetList_Load_dsAssetList from the layout rows, so they follow
    ''' each column's OrderSeq rather than a fixed number.
    ''' </summary>
    Private _colHealthCaption As Short
    Private _colItemID As Short
    Private _colAssetLocation As Short
    Private _colTag As Short
    Private _colHealthImage As Short
    ''' <summary>
    ''' Never assigned by these methods, so it stays 0, the ImageIndex position in both layouts; the
    ''' health image sort uses it.
    ''' </summary>
    Private _colHealthImageIndex As Short
    Private _colAssetName As Short
    ''' <summary>
    ''' Tooltip row trackers; -1 means no row, which the mouse enter and leave handlers set.
    ''' </summary>
    Private _listTooltip_CurrentRow As Short
    Private _listTooltip_MouseMoveRow As Short

    ''' <summary>
    ''' Written by fpsAssetCondition_AutoSortedColumn to record the column and direction the rows
    ''' were last sorted by.
    ''' </summary>
    Private _colLastSortedColumn As Short
    Private _lastSortedDirection As FarPoint.Win.Spread.Model.SortIndicator = Model.SortIndicator.Ascending
    ''' <summary>
    ''' State of WatchListPostColumnSort: the last column it handled and the direction used for a
    ''' local date column's GMT sort, so a repeat click can flip it.
    ''' </summary>
    Private _lastColumnSortedIndex As Integer = 0
    Private _lastColumnSortedAscending As Boolean = False


    ''' <summary>
    ''' Cursor shown while dragging from ButtonDragSelectedItems; formInitialize sets it to the
    ''' default cursor.
    ''' </summary>
    Private _MyNoDropCursor As System.Windows.Forms.Cursor
    Private _currentDisplayMode As enumDisplayMode
    ''' <summary>
    ''' Only Unsaved changes behaviour in this class: it stops selection changes from being
    ''' published and enables the double-click path.
    ''' </summary>
    Public Enum enumDisplayMode
        TestedWithCondition = 1
        TestedWithOutCondition = 2
        NotTested = 3
        Unsaved = 4
    End Enum


    ''' <summary>
    ''' Attaches the grid and button handlers. Each call adds them again, so formInitialize, its
    ''' only caller here, should run once per form or each event would fire its handler twice.
    ''' </summary>
    Private Sub SETUP_AddHandlers()
        AddHandler ButtonSelectAll.Click, AddressOf ButtonSelectAll_Click
        AddHandler fpsAssetCondition.SelectionChanged, AddressOf AssetList_SelectionChanged
        AddHandler fpsAssetCondition.AutoSortedColumn, AddressOf fpsAssetCondition_AutoSortedColumn
        AddHandler fpsAssetCondition.MouseEnter, AddressOf fpsAssetCondition_MouseEnter
        AddHandler fpsAssetCondition.MouseLeave, AddressOf fpsAssetCondition_MouseLeave
    End Sub

    ''' <summary>
    ''' The sheet and mode are stored before loading because the load and selection methods read
    ''' them. If AssetList_FillDataSet returns False the sheet stays unbound but the handlers and
    ''' context menu are still attached.
    ''' </summary>
    Public Sub formInitialize(ByVal display_mode As enumDisplayMode)
        Try

            _currentDisplayMode = display_mode
            _ssAssetList = fpsAssetCondition.ActiveSheet
            _MyNoDropCursor = System.Windows.Forms.Cursors.Default

            If AssetList_FillDataSet() Then
                AssetList_Load_dsAssetList()
            End If


            SETUP_AddHandlers()
            fpsAssetCondition.ContextMenu = sheetContextMenu

        Catch ex As Exception
            ' An exception is reported, not rethrown, and it skips the handler setup if it happens
            ' before it, leaving a grid that does not react to selection.
            Debug.DisplayError(ex, "")
        End Try

        ' Reached after the catch as well, so the cursor is reset whether or not the load
        ' succeeded.
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.AppStarting
    End Sub

    ''' <summary>
    ''' Maps the range count after a drag onto the UI selection mode: none clears the active asset's
    ''' site, one range is single select, more are multi select. A single range of many rows still
    ''' counts as single here, unlike AssetList_SelectionChanged.
    ''' </summary>
    Private Sub AsselList_ItemsDragged()
        Select Case _ssAssetList.SelectionCount
            Case 0
                UI.activeSelection.setSingleSelectMode()
                ActiveAsset.asset_org_site = Nothing
                Return
            Case 1
                UI.activeSelection.setSingleSelectMode()
                UI.activeSelection.nodeType = "asset"
            Case Is > 1
                UI.activeSelection.setMultiSelectMode()
                UI.activeSelection.nodeType = "asset"
        End Select
    End Sub
    Private Sub AssetList_SelectAll()
        _ssAssetList.ClearSelection()
        ' Row 0 for RowCount rows with -1 for the columns selects whole rows. Clearing first keeps
        ' an earlier range from adding a row to the multi-selection twice.
        _ssAssetList.AddSelection(0, -1, _ssAssetList.Rows.Count, -1)
        AssetList_UpdateMultiSelect(_ssAssetList.GetSelections)
    End Sub
    ''' <summary>
    ''' Publishes an empty selection by clearing the active asset's site and UUID.
    ''' </summary>
    Private Sub AssetList_UpdateNoSelection()
        UI.activeSelection.setSingleSelectMode()
        ActiveAsset.asset_org_site = Nothing
        ActiveAsset.asset_UUID = Nothing
    End Sub
    ''' <summary>
    ''' Publishes the row of the first range as the active asset. Although optional, the array must
    ''' hold a range whose row carries a tag, or the call throws.
    ''' </summary>
    Private Sub AssetList_UpdateSingleSelect(Optional ByVal cell_range_array As CellRange() = Nothing)

        UI.activeSelection.setSingleSelectMode()
        Dim atd As TagDataTreeList = getActiveTagFromRow(cell_range_array(0).Row)
        General.setAssetActiveSelection(UI, PdO, atd.asset_org_site, atd.asset_UUID)
        UI.AssetSelectionNotification()
        Try
            If Not clsFormRef.AssetSummary Is Nothing Then
                ' Runs only while the summary form is open; any error in it is swallowed so the
                ' selection already published still stands.
                Call _assetInterface.assetSummary(False, False)
            End If
        Catch : End Try

    End Sub
    ''' <summary>
    ''' Unsaved-mode single select, used on double-click. It reads the hidden columns of the unsaved
    ''' layout by fixed position: 17 EAMTestDateGMT, 18 AssetUUID, 19 AssetOrgSite, 20 TestTypeID,
    ''' so reordering the AddLayoutRow calls in AssetList_filldsTable_LayoutUnsaved would break it.
    ''' </summary>
    Private Sub AssetList_UpdateSingleSelectUnsaved(Optional ByVal cell_range_array As CellRange() = Nothing, Optional ByVal fill_active_selection_only As Boolean = False)
        UI.activeSelection.setSingleSelectMode()
        ' Value.ToString throws on an empty cell, so each of these four hidden cells must hold a
        ' value.
        Dim last_test_date As String = _ssAssetList.Cells(cell_range_array(0).Row, 17).Value.ToString
        Dim test_asset_uuid As String = _ssAssetList.Cells(cell_range_array(0).Row, 18).Value.ToString
        Dim test_asset_site As String = _ssAssetList.Cells(cell_range_array(0).Row, 19).Value.ToString
        Dim test_type As String = _ssAssetList.Cells(cell_range_array(0).Row, 20).Value.ToString

        ' The asset's site is written as the segment site as well, because the test type query
        ' below is keyed on the segment site.
        UI.activeSelection.asset.asset_org_site = test_asset_site
        UI.activeSelection.asset.asset_UUID = test_asset_uuid
        UI.activeSelection.Segment.segment_site = test_asset_site
        UI.activeselection.test.test_type_id = test_type

        Dim ds As DataSet = PdO.getBelmeMexTestTypesByAssetList(UI.activeSelection.Segment.segment_site, test_asset_uuid)
        Dim dt As DataTable = ds.Tables("q_belmemex_test_type_by_asset_id")
        ' The asset must have a test type row matching test_type in the Stator section of the EMAX
        ' class. With none, r is Nothing and the next line throws, which the double-click handler
        ' reports.
        Dim r As DataRow = (From column In dt.Rows Where column("test_type_id") = test_type And column("belmemex_as_sect_name") = "Stator" And column("belmemex_class_name") = "EMAX").FirstOrDefault()
        ' The value goes through ToString, so a DBNull section id becomes an empty string and
        ' Convert.ToInt32 throws.
        Dim belmemex_as_sect_id As Integer = Convert.ToInt32(r("belmemex_as_sect_id").ToString)

        UI.activeselection.test.belmemex_as_sect_id = belmemex_as_sect_id
        UI.activeselection.testhistory.eamTest = True

        General.setAssetActiveSelection(UI, PdO, test_asset_site, test_asset_uuid)
        ' Component "2" is late bound; graphFromEAM_ATD receives the segment's eamuuid and the
        ' gmt_date_time written on the next line, so that date must be set before the call.
        Dim c As Object = UI.getComponentRef("2")
        UI.activeselection.testhistory.gmt_date_time = last_test_date
        ' With fill_active_selection_only True only the active selection is filled and no graph
        ' request is made.
        If fill_active_selection_only = False Then
            c.graphFromEAM_ATD(UI.activeSelection.segment.eamuuid.ToString, UI.activeselection.testhistory.gmt_date_time, References, False, fill_active_selection_only)
        End If


        ' Same guarded summary refresh as in the plain single select.
        Try
            If Not clsFormRef.AssetSummary Is Nothing Then
                Call _assetInterface.assetSummary(False, False)
            End If
        Catch : End Try

    End Sub
    ''' <summary>
    ''' Builds a new multi-selection table from every row of every range and swaps it into the UI.
    ''' Working on a clone keeps the UI's current set untouched until the whole loop succeeds; on
    ''' failure the old set stays and a message is shown.
    ''' </summary>
    Private Sub AssetList_UpdateMultiSelect(Optional ByVal cell_range_array As CellRange() = Nothing)

        Try

            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

            ' Starting from a clone of the current set makes the rows added below fit its item
            ' table's columns.
            Dim tempDS As DataSet = UI.activeSelection.UIMultiSelectionDataSet.clone
            Dim tempDR As DataRow
            Dim atd As TagDataTreeList

            ' Each range covers RowCount rows from its Row. Example: ranges (Row 2, 3 rows) and
            ' (Row 7, 1 row) yield rows 2, 3, 4 and 7. The Short counters overflow beyond 32767.
            For i As Short = 0 To cell_range_array.GetUpperBound(0)
                For y As Short = 0 To cell_range_array(i).RowCount - 1
                    atd = getActiveTagFromRow(cell_range_array(i).Row + y)
                    ' Rows past the end of the sheet give Nothing and are skipped rather than
                    ' added as empty rows.
                    If Not atd Is Nothing Then
                        tempDR = tempDS.Tables("item").NewRow
                        tempDR.Item("asset_org_site") = atd.asset_org_site
                        tempDR.Item("asset_UUID") = atd.asset_UUID
                        tempDR.Item("name") = atd.name
                        tempDR.Item("as_db_site") = atd.as_db_site
                        tempDR.Item("as_db_id") = atd.as_db_id
                        tempDR.Item("as_type_code") = atd.as_type_code
                        tempDR.Item("asset_segmentsite") = atd.asset_segmentsite
                        tempDR.Item("asset_segment_uuid") = atd.asset_segment_uuid
                        tempDR.Item("lc_health_level_id") = atd.lc_health_level_id
                        tempDR.Item("lc_color_code") = atd.lc_color_code
                        tempDS.Tables("item").Rows.Add(tempDR)
                    End If
                Next
            Next

            ' Copy and AcceptChanges leave the published rows in the Unchanged state.
            UI.activeSelection.UIMultiSelectionDataSet = tempDS.Copy
            UI.activeSelection.UIMultiSelectionDataSet.AcceptChanges()

            UI.activeSelection.setMultiSelectMode()
            UI.activeSelection.nodeType = "asset"
            UI.AssetSelectionNotification()


        Catch ex As Exception
            Debug.DisplayError(ex, "")
            MessageBox.Show(MultiLang.Translate("Select All has Failed!"))
        End Try

        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.AppStarting
    End Sub
    ''' <summary>
    ''' Reads the TagDataTreeList in the Tag column. A row at or beyond RowCount, or any failure to
    ''' read or convert the cell, gives Nothing, which the multi select skips.
    ''' </summary>
    Private Function getActiveTagFromRow(ByVal current_row_index As Short) As TagDataTreeList
        Try
            ' RowCount is the row count, so valid indexes run from 0 to RowCount - 1.
            If current_row_index < _ssAssetList.RowCount Then
                Return _ssAssetList.Cells(current_row_index, _colTag).Value
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the DataSet for the normal layout: a layout table describing each sheet column and a
    ''' data table whose column names match the layout's DataColumnName entries, then fills the
    ''' layout. Always returns True.
    ''' </summary>
    Private Function AssetList_CreateDataSet() As Boolean


        _dsAssetList = New DataSet("AssetList")
        Dim dtLayout As New DataTable("layout")
        Dim dtData As DataTable

        ' An empty expression makes each of these a plain stored column rather than a computed
        ' one.
        dtLayout.Columns.Add(New DataColumn("OrderSeq", Type.GetType("System.Int16"), ""))
        dtLayout.Columns.Add(New DataColumn("DataColumnName", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("IsShowing", Type.GetType("System.Boolean"), ""))
        dtLayout.Columns.Add(New DataColumn("HorizontalAlignment", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("VerticleAlignment", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("defColumnWidth", Type.GetType("System.Int16"), ""))
        _dsAssetList.Tables.Add(dtLayout)

        dtData = New DataTable("data")
        dtData.Columns.Add(New DataColumn("AssetType", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("AssetName", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastEmaxTestDate", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastMCETestDate", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastHealthLevelChange", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("Criticality", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("AssetLocation", Type.GetType("System.String"), ""))
        ' Tag holds a TagDataTreeList and HealthImage an image, so both are typed Object.
        dtData.Columns.Add(New DataColumn("Tag", Type.GetType("System.Object"), ""))
        dtData.Columns.Add(New DataColumn("Health", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("HealthImage", Type.GetType("System.Object"), ""))
        dtData.Columns.Add(New DataColumn("ImageIndex", Type.GetType("System.Int16"), ""))
        ' AssetList_Load_dsAssetList uses ItemID as the sheet row index of its data row.
        dtData.Columns.Add(New DataColumn("ItemID", Type.GetType("System.Int16"), ""))
        ' Hidden GMT copies of the three dates; clicks on the local date columns sort by these.
        dtData.Columns.Add(New DataColumn("LastEmaxTestDateGMT", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastMCETestDateGMT", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastHealthLevelChangeGMT", Type.GetType("System.String"), ""))
        _dsAssetList.Tables.Add(dtData)
        AssetList_filldsTable_Layout()
        Return True
    End Function

    ''' <summary>
    ''' Same tables as AssetList_CreateDataSet plus six columns for unsaved EAM tests; this column
    ''' list and the layout rows must stay in step.
    ''' </summary>
    Private Function AssetList_CreateDataSetUnsaved() As Boolean

        _dsAssetList = New DataSet("AssetList")
        Dim dtLayout As New DataTable("layout")
        Dim dtData As DataTable

        dtLayout.Columns.Add(New DataColumn("OrderSeq", Type.GetType("System.Int16"), ""))
        dtLayout.Columns.Add(New DataColumn("DataColumnName", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("DisplayName", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("IsShowing", Type.GetType("System.Boolean"), ""))
        dtLayout.Columns.Add(New DataColumn("HorizontalAlignment", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("VerticleAlignment", Type.GetType("System.String"), ""))
        dtLayout.Columns.Add(New DataColumn("defColumnWidth", Type.GetType("System.Int16"), ""))
        _dsAssetList.Tables.Add(dtLayout)

        dtData = New DataTable("data")
        dtData.Columns.Add(New DataColumn("AssetType", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("AssetName", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastEmaxTestDate", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastMCETestDate", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastHealthLevelChange", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("Criticality", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("AssetLocation", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("Tag", Type.GetType("System.Object"), ""))
        dtData.Columns.Add(New DataColumn("Health", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("HealthImage", Type.GetType("System.Object"), ""))
        dtData.Columns.Add(New DataColumn("ImageIndex", Type.GetType("System.Int16"), ""))
        dtData.Columns.Add(New DataColumn("ItemID", Type.GetType("System.Int16"), ""))
        dtData.Columns.Add(New DataColumn("LastEmaxTestDateGMT", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastMCETestDateGMT", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("LastHealthLevelChangeGMT", Type.GetType("System.String"), ""))
        ' EAMTestDateGMT and the three columns after it are read back by position in
        ' AssetList_UpdateSingleSelectUnsaved.
        dtData.Columns.Add(New DataColumn("TestType", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("EAMTestDate", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("EAMTestDateGMT", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("AssetUUID", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("AssetOrgSite", Type.GetType("System.String"), ""))
        dtData.Columns.Add(New DataColumn("TestTypeID", Type.GetType("System.String"), ""))
        _dsAssetList.Tables.Add(dtData)
        AssetList_filldsTable_LayoutUnsaved()
        Return True
    End Function
    ''' <summary>
    ''' Same first fifteen columns as the normal layout, but only the health image, name, test type
    ''' and EAM test date are shown. Positions: TestType 15, EAMTestDate 16, EAMTestDateGMT 17,
    ''' AssetUUID 18, AssetOrgSite 19, TestTypeID 20.
    ''' </summary>
    Private Function AssetList_filldsTable_LayoutUnsaved() As Boolean
        ' Starts at 0 and is advanced by each AddLayoutRow call, so the call order sets every
        ' column's index.
        Dim intOrderCtr As Short

        Dim tblLayout As DataTable = _dsAssetList.Tables("layout")
        AddLayoutRow(tblLayout, intOrderCtr, "ImageIndex", " ", False)
        AddLayoutRow(tblLayout, intOrderCtr, "ItemID", MultiLang.Translate("Item"), False, "center", "center")
        AddLayoutRow(tblLayout, intOrderCtr, "HealthImage", " ", True)
        AddLayoutRow(tblLayout, intOrderCtr, "Health", MultiLang.Translate("Health"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "Criticality", MultiLang.Translate("Criticality"), False, "center", "center")
        AddLayoutRow(tblLayout, intOrderCtr, "AssetName", MultiLang.Translate("Name"), True, , , 210)
        AddLayoutRow(tblLayout, intOrderCtr, "AssetType", MultiLang.Translate("Type"), False, , , 70)
        AddLayoutRow(tblLayout, intOrderCtr, "LastEmaxTestDate", MultiLang.Translate("Last Emax Test Date"), False, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastMCETestDate", MultiLang.Translate("Last MCE Test Date"), False, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastHealthLevelChange", MultiLang.Translate("Last Health Level Change"), False, , , 200)
        AddLayoutRow(tblLayout, intOrderCtr, "AssetLocation", MultiLang.Translate("Location"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "Tag", MultiLang.Translate("Tag"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "LastEmaxTestDateGMT", MultiLang.Translate("Last Emax Test Date GMT"), False, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastMCETestDateGMT", MultiLang.Translate("Last MCE Test Date GMT"), False, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastHealthLevelChangeGMT", MultiLang.Translate("Last Health Level Change GMT"), False, , , 200)
        AddLayoutRow(tblLayout, intOrderCtr, "TestType", MultiLang.Translate("Test Type"), True, , , 210)
        AddLayoutRow(tblLayout, intOrderCtr, "EAMTestDate", MultiLang.Translate("EAM Test Date"), True, , , 210)
        AddLayoutRow(tblLayout, intOrderCtr, "EAMTestDateGMT", MultiLang.Translate("EAMTestDateGMT"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "AssetUUID", MultiLang.Translate("AssetUUID"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "AssetOrgSite", MultiLang.Translate("AssetOrgSite"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "TestTypeID", MultiLang.Translate("TestTypeID"), False)
        Return True
    End Function

    ''' <summary>
    ''' Normal layout of fifteen columns; the health image, name, type and three local date columns
    ''' are shown. Example: AssetName gets OrderSeq 5, LastEmaxTestDate 7 and LastEmaxTestDateGMT
    ''' 12.
    ''' </summary>
    Private Function AssetList_filldsTable_Layout() As Boolean
        Dim intOrderCtr As Short

        Dim tblLayout As DataTable = _dsAssetList.Tables("layout")
        AddLayoutRow(tblLayout, intOrderCtr, "ImageIndex", " ", False)
        AddLayoutRow(tblLayout, intOrderCtr, "ItemID", MultiLang.Translate("Item"), False, "center", "center")
        AddLayoutRow(tblLayout, intOrderCtr, "HealthImage", " ", True)
        AddLayoutRow(tblLayout, intOrderCtr, "Health", MultiLang.Translate("Health"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "Criticality", MultiLang.Translate("Criticality"), False, "center", "center")
        AddLayoutRow(tblLayout, intOrderCtr, "AssetName", MultiLang.Translate("Name"), True, , , 210)
        AddLayoutRow(tblLayout, intOrderCtr, "AssetType", MultiLang.Translate("Type"), True, , , 70)
        AddLayoutRow(tblLayout, intOrderCtr, "LastEmaxTestDate", MultiLang.Translate("Last Emax Test Date"), True, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastMCETestDate", MultiLang.Translate("Last MCE Test Date"), True, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastHealthLevelChange", MultiLang.Translate("Last Health Level Change"), True, , , 200)
        AddLayoutRow(tblLayout, intOrderCtr, "AssetLocation", MultiLang.Translate("Location"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "Tag", MultiLang.Translate("Tag"), False)
        AddLayoutRow(tblLayout, intOrderCtr, "LastEmaxTestDateGMT", MultiLang.Translate("Last Emax Test Date GMT"), False, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastMCETestDateGMT", MultiLang.Translate("Last MCE Test Date GMT"), False, , , 150)
        AddLayoutRow(tblLayout, intOrderCtr, "LastHealthLevelChangeGMT", MultiLang.Translate("Last Health Level Change GMT"), False, , , 200)
        Return True
    End Function
    ''' <summary>
    ''' Appends one layout row and advances order_sequence through ByRef. Empty alignment strings
    ''' match no case in AssetList_Load_dsAssetList and leave alignment unchanged; the width -1
    ''' leaves the column width alone.
    ''' </summary>
    Private Sub AddLayoutRow(ByRef layout_datatable As DataTable, ByRef order_sequence As Short, ByVal column_name As String, ByVal display_name As String, ByVal is_showing As Boolean, Optional ByVal horizontal_alignment As String = "", Optional ByVal verticle_alignment As String = "", Optional ByVal def_column_width As Short = -1)
        Dim tblRow As DataRow = layout_datatable.NewRow
        tblRow.Item("OrderSeq") = order_sequence
        tblRow.Item("DataColumnName") = column_name
        tblRow.Item("DisplayName") = display_name
        tblRow.Item("IsShowing") = is_showing
        tblRow.Item("HorizontalAlignment") = horizontal_alignment
        tblRow.Item("VerticleAlignment") = verticle_alignment
        tblRow.Item("defColumnWidth") = def_column_width
        layout_datatable.Rows.Add(tblRow)
        order_sequence = order_sequence + 1S
    End Sub

    ''' <summary>
    ''' Builds the TagDataTreeList stored in a row's Tag cell from a query row. Unsaved test rows
    ''' keep only site, UUID and name and get lc_color_code "-50", the marker
    ''' AssetList_Load_dsAssetList looks for. Any failure is reported and an empty TagDataTreeList
    ''' is returned instead of Nothing.
    ''' </summary>
    Private Function LoadTagDataFromRow(ByVal incoming_datarow As DataRow, Optional ByVal is_test_not_saved_section As Boolean = False) As TagDataTreeList
        Dim cpyTagData As TagDataTreeList
        Try
            cpyTagData = New TagDataTreeList
            cpyTagData.asset_org_site = incoming_datarow.Item("asset_org_site")
            cpyTagData.asset_UUID = incoming_datarow.Item("asset_UUID").ToString

            If is_test_not_saved_section = True Then
                cpyTagData.name = incoming_datarow.Item("name")
                cpyTagData.as_db_site = ""
                cpyTagData.as_db_id = ""
                cpyTagData.as_type_code = ""
                cpyTagData.asset_segmentsite = ""
                cpyTagData.asset_segment_uuid = ""
                cpyTagData.lc_health_level_id = ""
                cpyTagData.belmemex_health_name = ""
                cpyTagData.healthImage = Nothing
                cpyTagData.lc_color_code = "-50"
            Else
                cpyTagData.name = incoming_datarow.Item("user_tag_ident")
                cpyTagData.as_db_site = incoming_datarow.Item("as_db_site")
                cpyTagData.as_db_id = incoming_datarow.Item("as_db_id")
                cpyTagData.as_type_code = incoming_datarow.Item("as_type_code")
                cpyTagData.asset_segmentsite = incoming_datarow.Item("segment_site")
                cpyTagData.asset_segment_uuid = incoming_datarow.Item("segment_uuid").ToString

                cpyTagData.lc_health_level_id = incoming_datarow.Item("lc_health_level_id")
                cpyTagData.belmemex_health_name = incoming_datarow.Item("belmemex_health_name")
                ' The health level is converted to Short for the icon lookup; a value that cannot
                ' convert throws here and ends in the catch below.
                cpyTagData.healthImage = getImageForWatchListHealthLevel(incoming_datarow.Item("lc_health_level_id"))


                ' Saved rows store the integer produced from the RGB string.
                cpyTagData.lc_color_code = _util.convertRGBStringToInteger(incoming_datarow.Item("lc_color_code"))
            End If
            Return cpyTagData
        Catch ex As Exception
            Debug.DisplayError(ex, "")
            Return New TagDataTreeList
        End Try
    End Function


    ''' <summary>
    ''' Binds the data table to the sheet, applies the layout, sets each row's health cell, then
    ''' sorts. Column setup must come before the row loop because the loop uses _colHealthImage, and
    ''' the final sort reads _colAssetName after the loop may have changed it.
    ''' </summary>
    Private Sub AssetList_Load_dsAssetList()
        Dim intColumn As Short
        Dim dataRow As DataRow
        Dim aryDataRows As DataRow()

        fpsAssetCondition.SetCursor(CType(0, CursorType), System.Windows.Forms.Cursors.Arrow)

        _ssAssetList.ColumnHeaderVisible = True

        _ssAssetList.DataSource = Nothing
        _ssAssetList.DataSource = _dsAssetList.Tables("data")
        _ssAssetList.AutoGenerateColumns = False

        'Initialize the Asset List layout
        Dim aryLayout As DataRow() = _dsAssetList.Tables("layout").Select("", "OrderSeq Asc")
        For Each dataRow In aryLayout
            ' OrderSeq is the column index, so the layout row with OrderSeq 5 configures sheet
            ' column 5.
            intColumn = CShort(dataRow.Item("OrderSeq"))

            _ssAssetList.Columns.Item(intColumn).DataField = dataRow.Item("DataColumnName")
            _ssAssetList.Columns.Item(intColumn).Label = dataRow.Item("DisplayName")
            _ssAssetList.Columns.Item(intColumn).Visible = CBool(dataRow.Item("IsShowing"))

            Select Case dataRow.Item("VerticleAlignment").ToString
                Case "top"
                    _ssAssetList.Columns.Item(intColumn).VerticalAlignment = CellVerticalAlignment.Top
                Case "bottom"
                    _ssAssetList.Columns.Item(intColumn).VerticalAlignment = CellVerticalAlignment.Bottom
                Case "center"
                    _ssAssetList.Columns.Item(intColumn).VerticalAlignment = CellVerticalAlignment.Center
                Case "general"
                    _ssAssetList.Columns.Item(intColumn).VerticalAlignment = CellVerticalAlignment.General
            End Select

            Select Case dataRow.Item("HorizontalAlignment").ToString
                Case "left"
                    _ssAssetList.Columns.Item(intColumn).HorizontalAlignment = CellHorizontalAlignment.Left
                Case "right"
                    _ssAssetList.Columns.Item(intColumn).HorizontalAlignment = CellHorizontalAlignment.Right
                Case "center"
                    _ssAssetList.Columns.Item(intColumn).HorizontalAlignment = CellHorizontalAlignment.Center
                Case "general"
                    _ssAssetList.Columns.Item(intColumn).HorizontalAlignment = CellHorizontalAlignment.General
            End Select

            ' Records where key columns landed; ItemID also gets a fixed 60 pixel width that
            ' cannot be resized.
            Select Case dataRow.Item("DataColumnName").ToString
                Case "HealthImage"
                    _colHealthImage = intColumn
                Case "Health"
                    _colHealthCaption = intColumn
                Case "AssetName"
                    ' _colAssetName takes the position of AssetName, which is 5 in both layouts.
                    ' This is the column the closing sort uses unless an unsaved row has changed
                    ' it to 16.
                    _colAssetName = intColumn
                Case "ItemID"
                    With _ssAssetList.Columns.Item(intColumn)
                        .Width = 60
                        .Resizable = False
                        .HorizontalAlignment = CellHorizontalAlignment.Center
                        .VerticalAlignment = CellVerticalAlignment.Center
                    End With
                    _colItemID = intColumn
                Case "Tag"
                    _colTag = intColumn
                Case "AssetLocation"
                    _colAssetLocation = intColumn
            End Select
        Next

        '________________________________________________________
        ' Set sort by Assets for default order
        aryDataRows = _dsAssetList.Tables("data").Select("", "AssetName Asc")

        ' The default sort is ascending by name; any unsaved row switches it to descending on
        ' column 16.
        Dim blnSortAscending As Boolean = True
        Dim i As Short = 0

        ' ItemID addresses the sheet row before the final sort, so it must equal the row's
        ' position in the data table. The buttons are set again for every row, so the last row in
        ' AssetName order decides their state.
        For Each dataRow In aryDataRows
            Dim sortCell As Cell = _ssAssetList.Cells(dataRow.Item("ItemID"), _colHealthImage)

            ' A fresh GeneralCellType per cell carries that row's background image; the casts
            ' below treat it as an EditBaseCellType.
            sortCell.CellType = New GeneralCellType
            Try
                ' Tag is read late bound, so a row whose Tag is not a TagDataTreeList throws and
                ' the catch treats it like an unsaved row.
                If dataRow.Item("tag").lc_color_code = "-50" Then
                    btnEAMDeleteTest.Enabled = True
                    btnEAMDeleteTest.Visible = True
                    ButtonSelectAll.Enabled = False
                    ButtonSelectAll.Visible = False
                    _colAssetName = 16
                    blnSortAscending = False
                    Dim bfy As Image
                    ' The icon comes from the relative path Icons/save.ico and is scaled to 16 by
                    ' 16; the Using block disposes the icon and full-size bitmap once the scaled
                    ' copy exists.
                    Using saveico As New Icon("Icons/save.ico"), savebmp As Image = saveico.ToBitmap
                        bfy = New Bitmap(savebmp, New Size(16, 16))
                    End Using
                    CType(sortCell.CellType, EditBaseCellType).BackgroundImage = New Picture(bfy)

                Else
                    ' A saved row whose icon failed to load keeps a plain cell.
                    If dataRow.Item("tag").healthImage IsNot Nothing Then

                        Dim bf As Image = CType(dataRow.Item("tag").healthImage, Image)
                        CType(sortCell.CellType, EditBaseCellType).BackgroundImage = New Picture(bf)
                    End If
                    btnEAMDeleteTest.Enabled = False
                    btnEAMDeleteTest.Visible = False
                    ButtonSelectAll.Enabled = True
                    ButtonSelectAll.Visible = True

                End If
            Catch ex As Exception
                ' Handled exactly like an unsaved row.
                btnEAMDeleteTest.Enabled = True
                btnEAMDeleteTest.Visible = True
                ButtonSelectAll.Enabled = False
                ButtonSelectAll.Visible = False
                _colAssetName = 16
                blnSortAscending = False
                Dim bfy As Image
                Using saveico As New Icon("Icons/save.ico"), savebmp As Image = saveico.ToBitmap
                    bfy = New Bitmap(savebmp, New Size(16, 16))
                End Using
                CType(sortCell.CellType, EditBaseCellType).BackgroundImage = New Picture(bfy)
            End Try

        Next


        ' The health image column is narrowed to 24 pixels on every load, independent of the
        ' layout widths applied below.
        With _ssAssetList.Columns.Item(_colHealthImage)
            .Width = 24
            .Resizable = False
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = CellVerticalAlignment.Center
        End With
        ''________________________________________________________

        'Do not show the row header column.
        _ssAssetList.RowHeaderVisible = False
        _ssAssetList.RowHeaderColumnCount = 0
        ' Auto sort is enabled on every column; the sort handlers then redirect date and health
        ' image clicks.
        _ssAssetList.Columns(-1).AllowAutoSort = True
        For intColumn = 0 To CShort(_ssAssetList.Columns.Count - 1)
            _ssAssetList.Columns(intColumn).AllowAutoSort = True
        Next


        'autosize col width by data
        If _ssAssetList.DataAutoSizeColumns Then
            ' Data-based sizing is switched off, and layout widths above 0 are applied, so columns
            ' left at -1 keep their current width.
            _ssAssetList.DataAutoSizeColumns = False
            For Each dataRow In aryLayout
                intColumn = CShort(dataRow.Item("OrderSeq"))
                Dim intColWidth As Integer = dataRow.Item("defColumnWidth")

                'Set Column width 
                If intColWidth > 0 Then
                    _ssAssetList.Columns(intColumn).Width = dataRow.Item("defColumnWidth")
                End If
            Next
            _ssAssetList.ClearSelection()
        End If


        'sort asset list by the asset names
        Dim SI As New ArrayList
        ' Example: a normal list sorts on column 5 ascending; a list with any unsaved row sorts on
        ' column 16, EAMTestDate, descending.
        SI.Add(New SortInfo(_colAssetName, blnSortAscending))
        Dim sortInfoList As SortInfo() = CType(SI.ToArray(GetType(SortInfo)), SortInfo())

        ' Sorts all rows at once, which moves rows away from their ItemID order.
        _ssAssetList.SortRows(0, _ssAssetList.RowCount, sortInfoList)

        _ssAssetList.Columns.Default.ShowSortIndicator = True
        _ssAssetList.Columns.Item(_colAssetName).ShowSortIndicator = True

    End Sub
    ''' <summary>
    ''' Icons live in an Icons folder under the folder given through setLocation.
    ''' </summary>
    Private Function FullIconsPathLocation(ByVal icons_file_name As String) As String

        Return System.IO.Path.Combine(_assemblyLocation, "Icons", icons_file_name)

    End Function
    ''' <summary>
    ''' Maps a health level to its icon: 5 normal, 4 observe, 3 warning, 2 severe, anything else
    ''' unassigned. A missing file or unset location returns Nothing instead of throwing.
    ''' </summary>
    Private Function getImageForWatchListHealthLevel(ByVal rank_index As Short) As Image
        Try
            Dim bf As System.Drawing.Image
            Select Case rank_index
                Case 5 : bf = Image.FromFile(FullIconsPathLocation("condition_normal.ico"))
                Case 4 : bf = Image.FromFile(FullIconsPathLocation("condition_observe.ico"))
                Case 3 : bf = Image.FromFile(FullIconsPathLocation("condition_warning.ico"))
                Case 2 : bf = Image.FromFile(FullIconsPathLocation("condition_severe.ico"))
                Case Else : bf = Image.FromFile(FullIconsPathLocation("condition_unassigned.ico"))
            End Select
            Return bf
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Writes one run of text at the caret: setting SelectionFont first makes the inserted
    ''' SelectedText use that font. An empty string becomes one space so the run is still written.
    ''' </summary>
    Private Sub formattingRTFString(ByVal rich_text_box As RichTextBox, ByVal string_to_format As String, ByVal font_family As System.Drawing.FontFamily, ByVal em_size As Single, ByVal font_style As System.Drawing.FontStyle)
        rich_text_box.SelectionFont = New System.Drawing.Font(font_family, em_size, font_style)

        If string_to_format = "" Then string_to_format = " "
        rich_text_box.SelectedText = string_to_format

    End Sub

    Private Sub ButtonSelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        AssetList_SelectAll()
    End Sub

    ''' <summary>
    ''' Publishes the sheet selection to the UI. In Unsaved mode it returns at once, so selection
    ''' changes there do not replace what the double-click path published.
    ''' </summary>
    Private Sub AssetList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If _currentDisplayMode = enumDisplayMode.Unsaved Then
            Exit Sub
        End If

        Dim aryRanges As CellRange()
        aryRanges = _ssAssetList.GetSelections

        ' SelectionCount counts ranges, not rows. One range of one row is a single select, and one
        ' range of several rows or two or more ranges is a multi select.
        Select Case _ssAssetList.SelectionCount
            Case 0
                AssetList_UpdateNoSelection()
            Case 1
                If aryRanges(0).RowCount = 1 Then
                    AssetList_UpdateSingleSelect(aryRanges)
                Else
                    AssetList_UpdateMultiSelect(aryRanges)
                End If
            Case Is > 1
                AssetList_UpdateMultiSelect(aryRanges)
        End Select

    End Sub

    ''' <summary>
    ''' A click on the health image column is sorted again on _colHealthImageIndex, flipping each
    ''' time: an Ascending indicator gives a descending sort. Other columns only record their
    ''' indicator's direction. WatchListPostColumnSort is attached in InitializeComponent, before
    ''' this handler is added in formInitialize, so it runs first for the same event.
    ''' </summary>
    Private Sub fpsAssetCondition_AutoSortedColumn(sender As Object, e As AutoSortedColumnEventArgs)

        _ssAssetList.ClearSelection()
        _colLastSortedColumn = CType(_ssAssetList.ColumnAutoSorted, Short)

        If _colHealthImage = _colLastSortedColumn Then
            Dim asPlainClick As New ArrayList

            If _ssAssetList.Columns.Item(_colHealthImage).SortIndicator = Model.SortIndicator.Ascending Then
                asPlainClick.Add(New SortInfo(_colHealthImageIndex, False))
                _lastSortedDirection = Model.SortIndicator.Descending
            Else
                asPlainClick.Add(New SortInfo(_colHealthImageIndex, True))
                _lastSortedDirection = Model.SortIndicator.Ascending
            End If

            Dim sortInfoList As SortInfo() = CType(asPlainClick.ToArray(GetType(SortInfo)), SortInfo())
            _ssAssetList.SortRows(0, _ssAssetList.RowCount, sortInfoList)
            _colLastSortedColumn = _colHealthImageIndex
        Else
            _lastSortedDirection = _ssAssetList.Columns.Item(_colLastSortedColumn).SortIndicator
        End If
    End Sub

    Private Sub fpsAssetCondition_MouseEnter(sender As Object, e As EventArgs)
        _listTooltip_CurrentRow = -1
    End Sub
    ''' <summary>
    ''' Leaving the grid forgets both tooltip rows and clears the tooltip text.
    ''' </summary>
    Private Sub fpsAssetCondition_MouseLeave(sender As Object, e As EventArgs)
        _listTooltip_MouseMoveRow = -1
        _listTooltip_CurrentRow = -1
        ToolTip1.SetToolTip(fpsAssetCondition, "")
    End Sub
    ''' <summary>
    ''' Before any auto sort every column loses its sort indicator, so only the one set afterwards
    ''' shows. Errors are ignored and the sort goes ahead.
    ''' </summary>
    Private Sub WatchListPreColumnSort(sender As Object, e As AutoSortingColumnEventArgs) Handles fpsAssetCondition.AutoSortingColumn
        Try

            For Each col As FarPoint.Win.Spread.Column In fpsAssetCondition.ActiveSheet.Columns
                col.SortIndicator = Model.SortIndicator.None
                col.ShowSortIndicator = False
            Next

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Local date columns are sorted through their hidden GMT columns. Example: a first click on
    ''' Last Emax Test Date, column 7, sorts column 12 ascending, found as the column labelled "{0}
    ''' GMT" of the clicked label; a second click on column 7 sorts 12 descending. A GMT column sort
    ''' puts the indicator back on the last local date column.
    ''' </summary>
    Private Sub WatchListPostColumnSort(sender As Object, e As AutoSortedColumnEventArgs) Handles fpsAssetCondition.AutoSortedColumn
        Dim col As Integer = 0
        Dim lastLabel As String = MultiLang.TranslateFormat("{0} GMT", sender.activesheet.columns(e.Column).Label)
        Dim tempLabel As String = ""

        If sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Emax Test Date") Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last MCE Test Date") Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Health Level Change") Then

            ' Direction flips only on a repeat click of the same column; a different column always
            ' starts ascending.
            If e.Column = _lastColumnSortedIndex And _lastColumnSortedAscending = False Then
                _lastColumnSortedAscending = True
            ElseIf e.Column = _lastColumnSortedIndex Then
                _lastColumnSortedAscending = False
            Else
                _lastColumnSortedAscending = True
            End If
            _lastColumnSortedIndex = e.Column

            ' If no label matches, col stays 0 and column 0 is sorted.
            For Each column As FarPoint.Win.Spread.Column In sender.activesheet.columns
                If column.Label = lastLabel Then
                    col = column.Index
                    Exit For
                End If
            Next
            sender.activesheet.autosortcolumn(col, _lastColumnSortedAscending)
        Else
            If sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Emax Test Date GMT") Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last MCE Test Date GMT") Or sender.activesheet.columns(e.Column).Label = MultiLang.Translate("Last Health Level Change GMT") Then
                sender.activesheet.columns(_lastColumnSortedIndex).ShowSortIndicator = True

                If _lastColumnSortedAscending Then
                    sender.activesheet.columns(_lastColumnSortedIndex).sortIndicator = CType(FarPoint.Win.Spread.Model.SortIndicator.Ascending, FarPoint.Win.Spread.Model.SortIndicator)
                Else
                    sender.activesheet.columns(_lastColumnSortedIndex).sortIndicator = CType(FarPoint.Win.Spread.Model.SortIndicator.Descending, FarPoint.Win.Spread.Model.SortIndicator)
                End If
            Else
                If e.Ascending Then
                    sender.activesheet.columns(e.Column).SortIndicator = CType(FarPoint.Win.Spread.Model.SortIndicator.Ascending, FarPoint.Win.Spread.Model.SortIndicator)
                Else
                    sender.activesheet.columns(e.Column).SortIndicator = CType(FarPoint.Win.Spread.Model.SortIndicator.Descending, FarPoint.Win.Spread.Model.SortIndicator)
                End If
                sender.activesheet.columns(e.Column).ShowSortIndicator = True

                ' Any other column resets the state, so the next local date click starts
                ' ascending.
                _lastColumnSortedAscending = True
                _lastColumnSortedIndex = e.Column
            End If
        End If

    End Sub
    ''' <summary>
    ''' Starts a drag carrying the string "assetlist" only while something is selected. DoDragDrop
    ''' returns when the drag ends, so the cursor is reset afterwards.
    ''' </summary>
    Private Sub ButtonDragSelectedItems_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonDragSelectedItems.MouseDown
        If _ssAssetList.SelectionCount > 0 Then
            ButtonDragSelectedItems.BackColor = Color.WhiteSmoke
            ButtonDragSelectedItems.DoDragDrop("assetlist", DragDropEffects.All)
            ButtonDragSelectedItems.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' UseDefaultCursors stays True and the current cursor is set to _MyNoDropCursor on each
    ''' feedback.
    ''' </summary>
    Private Sub ButtonDragSelectedItems_GiveFeedback(sender As Object, e As GiveFeedbackEventArgs) Handles ButtonDragSelectedItems.GiveFeedback
        e.UseDefaultCursors = True
        System.Windows.Forms.Cursor.Current = _MyNoDropCursor
    End Sub
    ''' <summary>
    ''' A right click only clears the tooltip, leaving the context menu to act. Any other button
    ''' rebuilds the active asset's nameplate when the site navigation form is open and something is
    ''' selected.
    ''' </summary>
    Private Sub fpList_MouseUp(sender As Object, e As MouseEventArgs) Handles fpsAssetCondition.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ToolTip1.SetToolTip(fpsAssetCondition, "")
            Return
        Else
            If UI.activeselection.site.formSiteNav IsNot Nothing Then
                If sender.ActiveSheet.SelectionCount > 0 Then
                    UI.activeselection.site.formsitenav.buildNamePlateInfoFromActiveAsset()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' A press selects just the row under the pointer and publishes it as a single select, in every
    ''' display mode. Row -1 means the point lies off the cells and nothing is selected.
    ''' </summary>
    Private Sub fpList_MouseDown(sender As Object, e As MouseEventArgs) Handles fpsAssetCondition.MouseDown
        Try
            Cursor = Cursors.WaitCursor
            _ssAssetList.ClearSelection()

            Dim FPList = CType(sender, FarPoint.Win.Spread.FpSpread)
            Dim cellContent As CellRange = sender.GetCellFromPixel(0, 0, e.X, e.Y)
            Dim rowNum As Integer = cellContent.Row
            If rowNum <> -1 Then
                FPList.Sheets(0).SetActiveCell(rowNum, 0, True)
                Dim theRanges() As FarPoint.Win.Spread.Model.CellRange = {cellContent}

                ' One cell in column 0 is enough; AssetList_UpdateSingleSelect only reads the row
                ' of the range it is given.
                _ssAssetList.AddSelection(rowNum, 0, 1, 1)
                AssetList_UpdateSingleSelect(theRanges)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Opens the fault zone analysis of the selected asset through the late-bound Diagnostic
    ''' component. It needs exactly one range of one row; one range of several rows does nothing,
    ''' and zero or several ranges show a message.
    ''' </summary>
    Private Sub MenuItem1_Click(sender As Object, e As EventArgs) Handles MenuItem1.Click
        Try
            Dim aryRanges As CellRange()
            aryRanges = _ssAssetList.GetSelections

            Dim count As Integer = _ssAssetList.SelectionCount
            Select Case count
                Case 1
                    If aryRanges(0).RowCount = 1 Then
                        Try
                            Cursor = Cursors.WaitCursor

                            Dim c As Object = UI.getComponentRef("Diagnostic")
                            c.methodinterface("ShowFaultZonesByActiveSelection", Nothing)

                        Catch ex As Exception
                            Debug.DisplayError(ex, "")
                        Finally
                            Cursor = Cursors.Default
                        End Try
                    End If
                Case Else
                    InformUser.Info(MultiLang.Translate("You must have a single asset selected to view the FaultZone Analysis"), MultiLang.Translate("No asset selected/too many assets selected."))
            End Select
        Catch ex As Exception
            Debug.DisplayError(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Both drag events only resync the UI selection mode.
    ''' </summary>
    Private Sub AssetList_DragFill(sender As Object, e As DragFillBlockEventArgs)
        AsselList_ItemsDragged()
    End Sub
    Private Sub AssetList_DragDropBlock(sender As Object, e As DragDropBlockEventArgs)
        AsselList_ItemsDragged()
    End Sub


    Private Sub SetSegmentPath(asset_tag As Object, row_index As Integer)
        Dim path_string As String

        path_string = General.GetPathForDisplay(PdO, asset_tag.asset_segmentsite, asset_tag.asset_segment_uuid)
    End Sub

    ''' <summary>
    ''' Writes a bold label and a regular value per line for type, name, test dates, health level,
    ''' change date and criticality, then the location path from the tag's segment. Only the first
    ''' row of asset_datarow is read. The box passed in is replaced by a new one, and any failure
    ''' hands the caller a fresh empty box.
    ''' </summary>
    Private Sub getRTFAssetSummary(ByVal asset_datarow As DataRow(), temp_atd As TagDataTreeList, ByRef rich_text_box As RichTextBox)
        Try
            rich_text_box = New RichTextBox
            formattingRTFString(rich_text_box, MultiLang.Translate("Type : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, asset_datarow(0).Item("AssetType").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)
            ' SelectedText is empty after the insert, so this inserts vbCr as the line end.
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Name : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, asset_datarow(0).Item("AssetName").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Last Emax Test Taken : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, asset_datarow(0).Item("LastEmaxTestDate").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Last MCE Test Taken  : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, asset_datarow(0).Item("LastMCETestDate").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Current Health Level : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, asset_datarow(0).Item("Condition").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Date Health Level Changed : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, asset_datarow(0).Item("LastHealthLevelChange").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Criticality : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)
            formattingRTFString(rich_text_box, asset_datarow(0).Item("Criticality").ToString.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)
            rich_text_box.SelectedText &= vbCr

            formattingRTFString(rich_text_box, MultiLang.Translate("Location : "), rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Bold)

            Dim location_path As String = General.GetPathForDisplay(PdO, temp_atd.asset_segmentsite, temp_atd.asset_segment_uuid)
            formattingRTFString(rich_text_box, location_path.Trim, rich_text_box.Font.FontFamily, rich_text_box.Font.Size, System.Drawing.FontStyle.Regular)

        Catch ex As Exception

            rich_text_box = New RichTextBox

        End Try
    End Sub

    ''' <summary>
    ''' A double-click publishes a row only in Unsaved mode. Errors are reported, and the cursor
    ''' is always restored.
    ''' </summary>
    Private Sub fpsAssetCondition_CellDoubleClick(sender As Object, e As CellClickEventArgs) Handles fpsAssetCondition.CellDoubleClick
        Try
            If _currentDisplayMode <> enumDisplayMode.Unsaved Then
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor
            ' Clearing before adding one cell leaves the double-clicked row as the only selection.
            _ssAssetList.ClearSelection()

            Dim FPList = CType(sender, FarPoint.Win.Spread.FpSpread)
            Dim cellContent As CellRange = sender.GetCellFromPixel(0, 0, e.X, e.Y)
            Dim rowNum As Integer = cellContent.Row
            If rowNum <> -1 Then
                FPList.Sheets(0).SetActiveCell(rowNum, 0, True)
                Dim theRanges() As FarPoint.Win.Spread.Model.CellRange = {cellContent}

                _ssAssetList.AddSelection(rowNum, 0, 1, 1)
                ' AssetList_SelectionChanged ignores Unsaved mode, so this call is what publishes
                ' the row.
                AssetList_UpdateSingleSelectUnsaved(theRanges)
            End If

        Catch ex As Exception
            Debug.DisplayError(ex, "")
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Coordinates and sender of the most recent single click, overwritten on every CellClick.
    ''' </summary>
    Dim currentX As Integer = 0
    Dim currentY As Integer = 0
    Dim senderHolder As Object = Nothing
    Private Sub fpsAssetCondition_CellClick(sender As Object, e As CellClickEventArgs) Handles fpsAssetCondition.CellClick
        currentX = e.X
        currentY = e.Y
        senderHolder = sender
    End Sub

End Class
End Namespace
