' Rebuilds the rows behind the watch list grid from the selected watch list items. Each row merges
' several asset lookups: last test date per technology class, last health level change, and
' circuit, tag and model-created values. Each row's Tag column holds a TagDataTreeList. A second
' routine rewrites OrderSeq to match the sheet's on-screen row order. Both work on shared form
' state: _sheetView, the "data" and "layout" tables of _selectedWatchListLayoutDataDS, and the
' "item" table of _selectedWatchlistItemsDS. Small helpers turn stored watch list XML into a
' DataSet, and the enums and structure type the navigation and tree items.
Imports Newtonsoft.Json
Imports System.Drawing.Printing
Imports AssetManager.belmemex.assetmanager.FormWatchList
Imports System.Drawing.Imaging
Imports System.Data.SqlClient
Imports System.Environment
Imports FarPoint.Win.Spread
Imports AssetManager.UserPermissions
Imports belmemex.bll
Imports belmemex.entities
Imports belmemex.util
Imports eac
Imports System.Xml
Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits Global.belmemex.util.BelmemexForm


    ''' <summary>
    ''' Returns True on success. Any exception is shown in a message box and False is returned, so
    ''' callers never see it thrown. With deselect_items True, the selections captured before the
    ''' rebuild are not reapplied.
    ''' </summary>
    Public Function refreshCurrentWatchList(Optional deselect_items As Boolean = False) As Boolean
        Dim tempHealthRows() As DataRow
        Dim temp_criticality_ds = New DataSet
        Dim asset_lc_ds = New DataSet
        Dim temp_health_ds = New DataSet
        Dim asset_snapshot_dr() As DataRow
        Dim watchlist_asset_snapshot_dr As DataRow
        Dim watchlist_navData_dr As DataRow
        Dim orderingSeq As Short
        Dim tempString As String
        Dim selections() As Model.CellRange = Nothing
        Try
            ' A bound sheet takes the in-place rebuild path. An unbound one falls back to filling
            ' and loading the watch list from scratch.
            Dim watchListSpreadHasDataSource As Boolean = Not IsNothing(_sheetView.DataSource)
            If watchListSpreadHasDataSource Then 'it has a data source meaning it was set ( populated )
                watchlist_navData_dr = _selectedWatchListLayoutDataDS.Tables("data").NewRow
                'get current row count
                'we need this to reselect the row that was selected before we threw up our hands, gave up, and reloaded everything.
                orderingSeq = _selectedWatchListLayoutDataDS.Tables("data").Rows.Count
                'get selected row ranges 
                selections = _sheetView.GetSelections()
                'get last test dates by health level for watchlist
                temp_health_ds = PdO.getAssetLastTestDateByHealthLevel(True, , _selectedWatchlistItemsDS)
                'get last health level change for watchlist
                temp_criticality_ds = PdO.getAssetLastHealthLevelChange(True, , _selectedWatchlistItemsDS)

                'get watchlist item data and put it into data object for watchlist layout
                Dim watchlist_items = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")
                ' orderingSeq was read before this clear, so it keeps the old row count. The
                ' formatting and selection calls after the loop use it as the index where rows
                ' past the old count begin.
                _selectedWatchListLayoutDataDS.Tables("data").Rows.Clear()
                For Each watchlist_dr In watchlist_items
                    watchlist_asset_snapshot_dr = _selectedWatchListLayoutDataDS.Tables("data").NewRow
                    ' ordering_seq must be present on every item; a DBNull here fails the cast and
                    ' aborts the whole refresh through the outer Catch.
                    Dim itemOrderingSeq As Int32 = CType(watchlist_dr("ordering_seq"), Int32)
                    watchlist_asset_snapshot_dr.Item("OrderSeq") = itemOrderingSeq
                    Dim treeViewThings = New TagDataTreeList()
                    treeViewThings.asset_org_site = CType(watchlist_dr("asset_org_site"), String)
                    treeViewThings.asset_UUID = watchlist_dr("asset_UUID").ToString()
                    treeViewThings.as_db_site = CType(watchlist_dr("as_db_site"), String)
                    treeViewThings.as_db_id = CType(watchlist_dr("as_db_id"), String)
                    ' lc_model_created starts as "0" and keeps it unless the asset lookup below
                    ' returns exactly one row with a non-null value.
                    treeViewThings.lc_model_created = CType(0, String)

                    treeViewThings.ordering_seq = CType(itemOrderingSeq, String)
                    asset_lc_ds = PdO.getAssetslist(watchlist_dr("asset_org_site"), watchlist_dr("asset_UUID").ToString())
                    ' Zero or several matching assets leave circuit and lc_user_as_tag unset and
                    ' lc_model_created at its "0" default.
                    If asset_lc_ds.Tables("asset").Rows.Count = 1 Then
                        If Not asset_lc_ds.Tables("asset").Rows(0).Item("circuit") Is DBNull.Value Then
                            treeViewThings.circuit = CType(asset_lc_ds.Tables("asset").Rows(0).Item("circuit"), String)
                        End If
                        If Not asset_lc_ds.Tables("asset").Rows(0).Item("lc_user_as_tag") Is DBNull.Value Then
                            treeViewThings.lc_user_as_tag = CType(asset_lc_ds.Tables("asset").Rows(0).Item("lc_user_as_tag"), String)
                        End If
                        If Not asset_lc_ds.Tables("asset").Rows(0).Item("lc_model_created") Is DBNull.Value Then
                            treeViewThings.lc_model_created = CType(asset_lc_ds.Tables("asset").Rows(0).Item("lc_model_created"), String)
                        End If
                    End If
                    ' Whether the asset appears in the last-health-level-change result decides the
                    ' branch. Found gives full details and AccessGranted; missing gives
                    ' NOT_AVAILABLE placeholders and AccessDenied. When several rows match, only
                    ' the first is used.
                    asset_snapshot_dr = temp_criticality_ds.Tables("q_belmemex_last_health_level_change").Select("asset_UUID = '" & watchlist_dr("asset_UUID").ToString() & "'")
                    If asset_snapshot_dr.Length >= 1 Then
                        watchlist_asset_snapshot_dr.Item("AssetType") = asset_snapshot_dr(0).Item("belmemex_as_type_name")
                        watchlist_asset_snapshot_dr.Item("AssetName") = asset_snapshot_dr(0).Item("user_tag_ident")
                        treeViewThings.name = CType(asset_snapshot_dr(0).Item("user_tag_ident"), String)

                        ''''''''''''''''''''
                        'EMAX
                        ''''''''''''''''''''
                        tempHealthRows = temp_health_ds.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & watchlist_dr("asset_UUID").ToString() & "' AND belmemex_tech_class_id = '2'")
                        ' Tech class '2' feeds the Emax column; an asset with no such test gets
                        ' the translated "No Emax" text instead of a date.
                        If tempHealthRows.Length = 0 Then
                            tempString = MultiLang.Translate("No Emax")
                        Else
                            ' Only the first 19 characters are kept before conversion. A value
                            ' shorter than 19 characters throws here and ends the whole refresh in
                            ' the outer handler.
                            tempString = tempHealthRows(0).Item("Latest_Test_Date").Substring(0, 19)
                            'not needed, but this will apply the proper language codes
                            tempString = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(tempString)
                        End If
                        watchlist_asset_snapshot_dr.Item("LastEmaxTestDate") = tempString


                        ''''''
                        'MCE
                        ''''''
                        tempHealthRows = temp_health_ds.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & watchlist_dr("asset_UUID").ToString() & "' AND belmemex_tech_class_id = '1'")
                        ' Tech class '1' feeds the MCE column, with the same 19-character trim and
                        ' the translated "No MCE" fallback.
                        If tempHealthRows.Length = 0 Then
                            tempString = MultiLang.Translate("No MCE")
                        Else
                            tempString = tempHealthRows(0).Item("Latest_Test_Date").Substring(0, 19)
                            'not needed, but this will apply the proper language codes
                            tempString = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(tempString)
                        End If
                        watchlist_asset_snapshot_dr.Item("LastMCETestDate") = tempString



                        ' A null change time leaves this column as an empty string, not a
                        ' placeholder.
                        If asset_snapshot_dr(0).Item("lc_gmt_last_health_level_chg") IsNot DBNull.Value Then
                            tempString = asset_snapshot_dr(0).Item("lc_gmt_last_health_level_chg").Substring(0, 19)
                            'not needed, but this will apply the proper language codes
                            tempString = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(tempString)
                        Else
                            tempString = ""
                        End If
                        watchlist_asset_snapshot_dr.Item("LastHealthLevelChange") = tempString
                        ' Any failure reading or converting criticality, such as a DBNull that
                        ' cannot become a String, falls back to NOT_ASSIGNED instead of aborting
                        ' the refresh.
                        Try
                            tempString = asset_snapshot_dr(0).Item("criticality")
                        Catch ex As Exception
                            tempString = NOT_ASSIGNED
                        End Try
                        watchlist_asset_snapshot_dr.Item("Criticality") = tempString
                        watchlist_asset_snapshot_dr.Item("Health") = asset_snapshot_dr(0).Item("belmemex_health_name")
                        watchlist_asset_snapshot_dr.Item("ImageIndex") = asset_snapshot_dr(0).Item("lc_health_level_id")
                        ' Available assets get a blank location, while unavailable ones get
                        ' NOT_AVAILABLE.
                        watchlist_asset_snapshot_dr.Item("AssetLocation") = ""


                        treeViewThings.asset_available = True
                        treeViewThings.asset_segmentsite = asset_snapshot_dr(0).Item("segment_site")
                        treeViewThings.asset_segment_uuid = asset_snapshot_dr(0).Item("segment_uuid").ToString()
                        treeViewThings.lc_health_level_id = asset_snapshot_dr(0).Item("lc_health_level_id")
                        treeViewThings.belmemex_health_name = asset_snapshot_dr(0).Item("belmemex_health_name")
                        treeViewThings.as_type_code = asset_snapshot_dr(0).Item("as_type_code")
                        treeViewThings.belmemex_as_type_id = asset_snapshot_dr(0).Item("belmemex_as_type_id")
                        treeViewThings.lc_color_code = asset_snapshot_dr(0).Item("lc_color_code")
                        treeViewThings.lc_aa_tmp_id = asset_snapshot_dr(0).Item("lc_aa_tmp_id")
                        treeViewThings.lc_aa_local_as = asset_snapshot_dr(0).Item("lc_aa_local_as")
                        treeViewThings.rowStatus = TagDataTreeList.AssetRowStatus.AccessGranted
                        treeViewThings.healthImage = getImageForWatchListHealthLevel(asset_snapshot_dr(0).Item("lc_health_level_id"))
                    Else
                        ' Without a snapshot row, the display name comes from the watch list
                        ' item's own name column and no health image is attached.
                        treeViewThings.asset_org_site = CType(watchlist_dr("asset_org_site"), String)
                        treeViewThings.asset_UUID = watchlist_dr("asset_UUID").ToString()
                        treeViewThings.name = CType(watchlist_dr("name"), String)
                        treeViewThings.asset_available = False
                        treeViewThings.healthImage = Nothing
                        watchlist_asset_snapshot_dr.Item("OrderSeq") = itemOrderingSeq
                        watchlist_asset_snapshot_dr.Item("AssetType") = NOT_AVAILABLE
                        watchlist_asset_snapshot_dr.Item("AssetName") = watchlist_dr("name")
                        watchlist_asset_snapshot_dr.Item("LastEmaxTestDate") = NOT_AVAILABLE
                        watchlist_asset_snapshot_dr.Item("LastMCETestDate") = NOT_AVAILABLE
                        watchlist_asset_snapshot_dr.Item("LastHealthLevelChange") = NOT_AVAILABLE
                        watchlist_asset_snapshot_dr.Item("Criticality") = NOT_AVAILABLE
                        watchlist_asset_snapshot_dr.Item("Health") = NOT_AVAILABLE
                        watchlist_asset_snapshot_dr.Item("AssetLocation") = NOT_AVAILABLE
                        treeViewThings.rowStatus = TagDataTreeList.AssetRowStatus.AccessDenied
                    End If
                    ' The Tag column carries the TagDataTreeList object itself.
                    ' reorderCurrentWatchListDataSourceBasedOnActiveSheet reads asset_UUID back
                    ' out of it to match sheet rows to data rows.
                    watchlist_asset_snapshot_dr.Item("Tag") = treeViewThings
                    _selectedWatchListLayoutDataDS.Tables("data").Rows.Add(watchlist_asset_snapshot_dr)
                Next

                ' Example: 5 rows before and 7 after gives formatting from index 5 and a selection
                ' change of (5, 2). When the list shrinks, the second argument goes negative.
                fpList_FormatColumns(orderingSeq)
                fpList_SelectionManuallyChange(orderingSeq, _selectedWatchListLayoutDataDS.Tables("data").Rows.Count - orderingSeq)
            Else
                ' This runs only when the items dataset has an "item" table. The list is loaded
                ' only if the fill reports True, and row 0 is then selected as a single row.
                If _selectedWatchlistItemsDS.Tables.Contains("item") Then
                    Dim wl_dt_source = WatchList_FillWatchList(False) = True
                    If wl_dt_source = True Then
                        WatchList_Load_dsWatchList()
                    End If
                    fpList_SelectionManuallyChange(0, 1)
                End If
            End If
            ' Selections are restored by position, not by asset. If rows were reordered or
            ' removed, the same row indexes are reselected whatever they now hold.
            If Not deselect_items AndAlso selections IsNot Nothing Then
                For i = 0 To selections.Length - 1
                    ' A range spanning several rows is re-added at full size. A single-row range
                    ' is re-added as one cell at its start, so its column span is not kept.
                    If selections(i).RowCount > 1 Then 'it's the total row
                        _sheetView.AddSelection(selections(i).Row, selections(i).Column, selections(i).RowCount, selections(i).ColumnCount)
                    Else
                        _sheetView.AddSelection(selections(i).Row, selections(i).Column, 1, 1)
                    End If
                Next
            End If
            ' Both branches end here, and listChanged receives the _selectedWLItemsAdded flag no
            ' matter which path ran.
            listChanged(_selectedWLItemsAdded)
            Return True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(Me, ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Parses the row's data_value XML and re-reads it into a new DataSet assigned through ByRef,
    ''' so the caller's variable ends up referring to a fresh object. The reader's XmlResolver is
    ''' set to Nothing, so external resources are not resolved. Malformed XML raises an XmlException
    ''' to the caller, since nothing here catches it.
    ''' </summary>
    Private Sub readWLDatasetDatatValue(watchlist_datarow As DataRow, ByRef watchlist_items_dataset As DataSet)
        Dim mydoc = New XmlDocument
        watchlist_items_dataset = New DataSet
        mydoc.LoadXml(watchlist_datarow.Item("data_value"))
        Dim reader = New XmlTextReader(mydoc.InnerXml, XmlNodeType.Document, Nothing)
        reader.XmlResolver = Nothing
        watchlist_items_dataset.ReadXml(reader)
    End Sub
    ''' <summary>
    ''' Same parsing as readWLDatasetDatatValue, but the XML comes from a string, not a data_value
    ''' column.
    ''' </summary>
    Private Sub readWLDatasetDatatValueFromString(watchList_data_xml_string As String, ByRef watchlist_items_dataset As DataSet)
        Dim mydoc = New XmlDocument
        watchlist_items_dataset = New DataSet
        mydoc.LoadXml(watchList_data_xml_string)
        Dim reader = New XmlTextReader(mydoc.InnerXml, XmlNodeType.Document, Nothing)
        reader.XmlResolver = Nothing
        watchlist_items_dataset.ReadXml(reader)
    End Sub

    ''' <summary>
    ''' Rewrites each data row's OrderSeq to match the row order currently shown in the sheet.
    ''' Returns False on any exception, without showing a message.
    ''' </summary>
    Public Function reorderCurrentWatchListDataSourceBasedOnActiveSheet() As Boolean
        Try
            Dim watchListSpreadHasDataSource As Boolean = Not IsNothing(_sheetView.DataSource)
            If watchListSpreadHasDataSource Then 'it has a data source meaning it was set ( populated )
                Dim tagColumnNumber As Int32
                ' The sheet column index is taken from the first column of the layout row whose
                ' DataColumnName is 'tag'. If no such row exists, indexing (0) throws and the
                ' method returns False.
                Dim changeFillsToHighlights = _selectedWatchListLayoutDataDS.Tables("layout").Select("DataColumnName='tag'")
                tagColumnNumber = CType(changeFillsToHighlights(0)(0), Int32)
                For i = 0 To _sheetView.RowCount - 1
                    ' asset_UUID is read late-bound from the cell value, which is the
                    ' TagDataTreeList stored during refresh.
                    Dim asset_UUID As String = _sheetView.Cells(i, tagColumnNumber).Value.asset_UUID
                    Dim rowsRange = (From currentRow In _selectedWatchListLayoutDataDS.Tables("data") Where currentRow.Item("tag").asset_UUID = asset_UUID Select currentRow).ToList()
                    If rowsRange.Count > 0 Then
                        ' OrderSeq becomes the one-based sheet position as four digits: sheet row
                        ' 0 gives "0001", row 11 gives "0012". When several data rows share a
                        ' UUID, only the first is updated.
                        rowsRange(0).Item("OrderSeq") = Format(i + 1, "0000")
                    End If
                Next
                ' Raised with True after the loop, even if no data row matched any sheet row.
                listChanged(True)

            End If
            ' True is also returned when the sheet is unbound, in which case nothing was changed.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


#Region "Form Events"
    ''' <summary>
    ''' The getter has no Return statement, so under Visual Basic rules it always yields the Boolean
    ''' default, False.
    ''' </summary>
    Public Overrides ReadOnly Property Focused As Boolean
        Get
        End Get
    End Property

    ''' <summary>
    ''' The empty override does not call the base OnLostFocus, so base handling for this
    ''' notification does not run.
    ''' </summary>
    Protected Overrides Sub OnLostFocus(e As EventArgs)
    End Sub

    Private Sub FormWatchList_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus


    End Sub
    Private Sub FormWatchList_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus

    End Sub

#End Region



    ''' <summary>
    ''' Members take implicit values 0 through 8 in declared order; for example, conditionNormal is
    ''' 4 and conditionUnassigned is 8.
    ''' </summary>
    Enum navIndex
        site
        watchList
        globalList
        myList
        conditionNormal
        conditionObserve
        conditionWarning
        conditionSevere
        conditionUnassigned
    End Enum

    ''' <summary>
    ''' Values are explicit, from None = 0 through sensor_num = 9, so reordering members does not
    ''' change their stored numbers.
    ''' </summary>
    Public Enum selectedTreeItemTypes
        None = 0
        MyName = 1
        OtherName = 2
        MySite = 3
        OtherSite = 4
        MyList = 5
        OtherList = 6
        Invalid = 7
        asset = 8
        sensor_num = 9
    End Enum
    ''' <summary>
    ''' Being a Structure, assigning it copies the three fields. The row and ds fields still refer
    ''' to the same DataRow and DataSet objects after the copy.
    ''' </summary>
    Public Structure WatchListTreeViewTag
        Dim row As DataRow
        Dim ds As DataSet
        Dim treetype As selectedTreeItemTypes
    End Structure
End Class
End Namespace
