' Builds the rows behind the selected watch list's grid. For each watch-list item, in ordering
' sequence, it reads the asset's location, latest health-level change and latest test dates, then
' adds one row to the "data" table together with a TagDataTreeList tag holding the asset's
' identifiers and status. Items whose latest health data belongs to another site, or that have no
' health data, become placeholder rows with ImageIndex -100 and rowStatus 2. A helper maps a
' health level to an ImageList1 image, and a separate routine selects grid rows and then runs the
' selection and order-label handlers.
Imports System.Drawing.Printing

Imports belmemex
Imports AssetManager.UserInterface
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace belmemex.assetmanager
Partial Public Class FormWatchListLocal
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Needs _selectedWatchlistItemsDS with an "item" table, _selectedWatchListLayoutDataDS with a
    ''' "data" table, and a TreeViewLeft node whose parent carries a tag. It returns True whenever
    ''' the loop finishes, so any failure shows up as an exception rather than as False.
    ''' </summary>
    Private Function fillWatchListDSWithSelectedWatchListAssets() As Boolean
        Dim dsLastHealthChange As DataSet = New DataSet
        Dim dsLastTestDate As DataSet = New DataSet
        Dim watchListItems() As DataRow      ' as individual watchlist items
        Dim rowArray As DataRow()
        Dim testDateRows As DataRow()

        Dim drWatchListDTO As DataRow
        Dim drIndividualWatchListItem As DataRow

        Dim asDetailsDS As DataSet = New DataSet

        ' Both queries run once for the whole selection and receive the selected items DataSet;
        ' each item is then matched in memory by asset_UUID further down.
        dsLastTestDate = PdO.getAssetLastTestDateByHealthLevel(True, , _selectedWatchlistItemsDS)
        dsLastHealthChange = PdO.getAssetLastHealthLevelChange(True, , _selectedWatchlistItemsDS)

        ' The empty filter keeps every item, and the sort by ordering_seq means rows are added to
        ' the data table in watch-list order.
        watchListItems = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")

        ' The table is cleared first so each call rebuilds the grid data instead of appending a
        ' second copy of every item.
        _selectedWatchListLayoutDataDS.Tables("data").Rows.Clear()

        For Each drIndividualWatchListItem In watchListItems
            Dim watchItemTag As New TagDataTreeList

            drWatchListDTO = _selectedWatchListLayoutDataDS.Tables("data").NewRow

            ' first column is watch-list order sequence sorted 
            Dim orderSeq As Integer = CInt(drIndividualWatchListItem("ordering_seq"))
            drWatchListDTO("OrderSeq") = orderSeq
            watchItemTag.asset_org_site = CStr(drIndividualWatchListItem("asset_org_site"))
            watchItemTag.asset_UUID = drIndividualWatchListItem("asset_UUID").ToString
            watchItemTag.as_db_site = CStr(drIndividualWatchListItem("as_db_site"))
            watchItemTag.as_db_id = CStr(drIndividualWatchListItem("as_db_id"))
            watchItemTag.ordering_seq = CStr(orderSeq)

            ' A parent node whose tag row is Nothing marks the local site, and the site comes from
            ' _wlActiveTreeViewTag. Otherwise the site code and name are read from the parent
            ' node's own row.
            Dim localSite As Boolean = (TreeViewLeft.SelectedNode.Parent.Tag.row Is Nothing)
            If localSite Then
                watchItemTag.site_code = CStr(_wlActiveTreeViewTag.row.Item("site_code"))
                watchItemTag.site_name = CStr(_wlActiveTreeViewTag.row.Item("user_tag_ident"))
            Else
                Dim treeNode As TreeNode = TreeViewLeft.SelectedNode.Parent

                ' Columns 0 and 6 are read by position, so the column order of that row must not
                ' change.
                watchItemTag.site_code = treeNode.Tag.row.item(0)
                watchItemTag.site_name = treeNode.Tag.row.item(6)
            End If



            ' The location lookup runs once per watch-list item, so large lists make one query per
            ' asset.
            asDetailsDS = PdO.getAssetsListWithLocation(watchItemTag.asset_org_site, watchItemTag.asset_UUID)

            ' When the lookup returns Nothing, AssetLocation keeps the column's default value
            ' unless a placeholder branch below overwrites it.
            If Not asDetailsDS Is Nothing Then
                If asDetailsDS.Tables("asset").Rows.Count > 0 Then
                    ' Only the first matching asset row supplies the location.
                    drWatchListDTO("AssetLocation") = asDetailsDS.Tables("asset").Rows.Item(0).Item("lc_location")   ' Not available in the health-level DS
                Else
                    drWatchListDTO("AssetLocation") = ""
                End If
            End If

            ' Only the first row returned for this asset is used in the steps below.
            rowArray = dsLastHealthChange.Tables("q_belmemex_last_health_level_change").Select("asset_UUID = '" + drIndividualWatchListItem("asset_UUID").ToString + "'")

            ' Three outcomes. A match on the watch list's site fills a full row with rowStatus 1.
            ' A match on another site gives a "Site Changed To" row with rowStatus 2. No match
            ' gives a NOT_AVAILABLE row, also with rowStatus 2.
            If rowArray.Length >= 1 Then
                ' Now select the same watch-list item - based from the latest health change data 

                ' If table meets watchlist filter criteria then...
                If _wlSiteCode = rowArray(0).Item("segment_site") Then

                    ' Get remaining watchlist items from latest health change data with sequence numbered asset info ... and ...
                    drWatchListDTO("AssetType") = rowArray(0).Item("belmemex_as_type_name")
                    drWatchListDTO("AssetName") = rowArray(0).Item("user_tag_ident")
                    watchItemTag.name = CStr(rowArray(0).Item("user_tag_ident"))

                    ' now for the rest of the columns 
                    ' last EMAX Test Date
                    testDateRows = dsLastTestDate.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" + drIndividualWatchListItem("asset_UUID").ToString + "' AND belmemex_tech_class_id = '2'")
                    ' Rows with belmemex_tech_class_id '2' feed the EMAX columns. With none, the
                    ' display column gets the translated "No Emax" text and the GMT column is left
                    ' blank.
                    Dim latestTestDate As String
                    Dim latestTestDateGMT As String
                    If testDateRows.Length = 0 Then
                        latestTestDate = Global.belmemex.util.MultiLang.Translate("No Emax")
                        latestTestDateGMT = ""
                    Else
                        ' Only the first 19 characters are kept; a shorter value makes Substring
                        ' throw. The GMT column stores this raw text, while the display column
                        ' gets it parsed by CDate and converted by
                        ' ConvertAndFormatDisplayDateTime.
                        latestTestDate = CStr(testDateRows(0).Item("Latest_Test_Date").Substring(0, 19))
                        latestTestDateGMT = CStr(testDateRows(0).Item("Latest_Test_Date").Substring(0, 19))

                        latestTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(latestTestDate))
                    End If
                    drWatchListDTO("LastEmaxTestDate") = latestTestDate
                    drWatchListDTO("LastEmaxTestDateGMT") = latestTestDateGMT

                    ' last MCE Test Date
                    testDateRows = dsLastTestDate.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" + drIndividualWatchListItem("asset_UUID").ToString + "' AND belmemex_tech_class_id = '1'")
                    ' Same steps as the EMAX dates, using belmemex_tech_class_id '1' and the
                    ' translated "No MCE" text.
                    If testDateRows.Length = 0 Then
                        latestTestDateGMT = ""
                        latestTestDate = Global.belmemex.util.MultiLang.Translate("No MCE")
                    Else
                        latestTestDate = CStr(testDateRows(0).Item("Latest_Test_Date").Substring(0, 19))
                        latestTestDateGMT = CStr(testDateRows(0).Item("Latest_Test_Date").Substring(0, 19))

                        latestTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(latestTestDate))
                    End If
                    drWatchListDTO("LastMCETestDate") = latestTestDate
                    drWatchListDTO("LastMCETestDateGMT") = latestTestDateGMT

                    ' last Health Level Change Date
                    If Not rowArray(0).Item("lc_gmt_last_health_level_chg") Is DBNull.Value Then
                        latestTestDate = rowArray(0).Item("lc_gmt_last_health_level_chg").Substring(0, 19)
                        latestTestDateGMT = rowArray(0).Item("lc_gmt_last_health_level_chg").Substring(0, 19)

                        latestTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(CDate(latestTestDate))
                    Else
                        latestTestDateGMT = ""
                        latestTestDate = ""
                    End If
                    drWatchListDTO("LastHealthLevelChange") = latestTestDate
                    drWatchListDTO("LastHealthLevelChangeGMT") = latestTestDateGMT

                    ' current asset criticality
                    If Not rowArray(0).Item("criticality") Is DBNull.Value Then
                        ' A null criticality is shown as the translated "Un-Assigned".
                        latestTestDate = rowArray(0).Item("criticality")
                    Else
                        latestTestDate = Global.belmemex.util.MultiLang.Translate("Un-Assigned")
                    End If
                    drWatchListDTO("Criticality") = latestTestDate

                    ' current asset health level
                    drWatchListDTO("Health") = rowArray(0).Item("belmemex_health_name")
                    ' asset health level Image index
                    drWatchListDTO("ImageIndex") = rowArray(0).Item("lc_health_level_id")

                    ' These tag fields are copied for later use of the row. Each CStr here throws
                    ' on DBNull, so these health-data columns must be non-null for a matched
                    ' asset.
                    watchItemTag.asset_available = True
                    watchItemTag.asset_segmentsite = CStr(rowArray(0).Item("segment_site"))
                    watchItemTag.asset_segment_uuid = rowArray(0).Item("segment_uuid").ToString
                    watchItemTag.lc_health_level_id = CStr(rowArray(0).Item("lc_health_level_id"))
                    watchItemTag.belmemex_health_name = CStr(rowArray(0).Item("belmemex_health_name"))
                    watchItemTag.as_type_code = CStr(rowArray(0).Item("as_type_code"))
                    watchItemTag.belmemex_as_type_id = CStr(rowArray(0).Item("belmemex_as_type_id"))
                    watchItemTag.lc_color_code = CStr(rowArray(0).Item("lc_color_code"))
                    watchItemTag.lc_aa_tmp_id = CStr(rowArray(0).Item("lc_aa_tmp_id"))
                    watchItemTag.lc_aa_local_as = CStr(rowArray(0).Item("lc_aa_local_as"))
                    watchItemTag.rowStatus = 1

                    ' The health level id is converted to Short and mapped to an image. For
                    ' example, level 4 gives ImageList1.Images(4).
                    watchItemTag.healthImage = getImageForWatchListHealthLevel(CShort(rowArray(0).Item("lc_health_level_id")))
                Else
                    ' The site list is fetched once and then cached in _sitesDS, so later calls
                    ' and later items reuse it.
                    If _sitesDS Is Nothing Then
                        _sitesDS = PdO.getSitesList()
                    End If
                    Dim siteName As String
                    ' The first site whose site_code equals the asset's new segment_site supplies
                    ' the display name. If no site matches, indexing (0) throws.
                    siteName = CStr(_sitesDS.Tables("site").Select("site_code='" & rowArray(0).Item("segment_site") & "'")(0).Item("user_tag_ident"))

                    watchItemTag.asset_org_site = CStr(drIndividualWatchListItem("asset_org_site"))
                    watchItemTag.asset_UUID = drIndividualWatchListItem("asset_UUID").ToString
                    watchItemTag.name = CStr(drIndividualWatchListItem("name"))

                    watchItemTag.asset_available = False

                    ' tagging info is updated on asset sort of a site change
                    watchItemTag.healthImage = Nothing
                    drWatchListDTO("OrderSeq") = orderSeq
                    ' AssetType is set to NOT_AVAILABLE here but is overwritten below with the
                    ' translated "Site Changed To {0}" text carrying the site name.
                    drWatchListDTO("AssetType") = NOT_AVAILABLE
                    drWatchListDTO("AssetName") = drIndividualWatchListItem("name")  ' when site changed go for teh DI name
                    drWatchListDTO("LastEmaxTestDate") = NOT_AVAILABLE
                    drWatchListDTO("LastMCETestDate") = NOT_AVAILABLE
                    drWatchListDTO("LastHealthLevelChange") = NOT_AVAILABLE
                    drWatchListDTO("Criticality") = NOT_AVAILABLE
                    drWatchListDTO("Health") = NOT_AVAILABLE
                    drWatchListDTO("AssetLocation") = NOT_AVAILABLE
                    drWatchListDTO("AssetType") = Global.belmemex.util.MultiLang.TranslateFormat("Site Changed To {0}", siteName)
                    drWatchListDTO("ImageIndex") = -100   ' unique index to represent this status row condition
                    drWatchListDTO("LastEmaxTestDateGMT") = ""
                    drWatchListDTO("LastMCETestDateGMT") = ""
                    drWatchListDTO("LastHealthLevelChangeGMT") = ""

                    ' rowStatus 2 marks a placeholder row whose tag has no health image and
                    ' asset_available set to False.
                    watchItemTag.rowStatus = 2
                End If
            Else
                ' No health-change row was found for this asset, so only the watch-list item's own
                ' site, UUID and name are available.
                watchItemTag.asset_org_site = CStr(drIndividualWatchListItem("asset_org_site"))
                watchItemTag.asset_UUID = drIndividualWatchListItem("asset_UUID").ToString
                watchItemTag.name = CStr(drIndividualWatchListItem("name"))

                watchItemTag.asset_available = False

                ' tagging info is updated on asset sort of a site change
                watchItemTag.healthImage = Nothing
                drWatchListDTO("OrderSeq") = orderSeq
                drWatchListDTO("AssetType") = NOT_AVAILABLE
                drWatchListDTO("AssetName") = drIndividualWatchListItem("name")  ' when site changed go for teh DI name
                drWatchListDTO("LastEmaxTestDate") = NOT_AVAILABLE
                drWatchListDTO("LastMCETestDate") = NOT_AVAILABLE
                drWatchListDTO("LastHealthLevelChange") = NOT_AVAILABLE
                drWatchListDTO("Criticality") = NOT_AVAILABLE
                drWatchListDTO("Health") = NOT_AVAILABLE
                drWatchListDTO("AssetLocation") = NOT_AVAILABLE
                drWatchListDTO("ImageIndex") = -100   ' unique index to represent this status row condition
                drWatchListDTO("LastEmaxTestDateGMT") = ""
                drWatchListDTO("LastMCETestDateGMT") = ""
                drWatchListDTO("LastHealthLevelChangeGMT") = ""

                ' If table meets watchlist filter criteria then...
                If rowArray.Length >= 1 Then
                    ' Now select the same watch-list item - based from the latest health change data but in a different asset site
                    ' If table meets watchlist site filter criteria then...
                    If _wlSiteCode <> rowArray(0).Item("segment_site") Then
                        ' ignored .. When site changes cannot find the latest health change data
                        drWatchListDTO("AssetType") = "Site Changed To " & rowArray(0).Item("segment_site")
                    End If
                End If

                ' Like the site-changed branch, this row is tagged as a placeholder with rowStatus
                ' 2.
                watchItemTag.rowStatus = 2
            End If

            ' The tag object travels with the data row, so whatever reads the grid rows later gets
            ' the asset identifiers along with the visible columns.
            drWatchListDTO("Tag") = watchItemTag

            ' Add a new row.
            _selectedWatchListLayoutDataDS.Tables("data").Rows.Add(drWatchListDTO)
        Next

        ' Assigning to the function name sets the return value; execution reaches here only after
        ' every item has been added.
        fillWatchListDSWithSelectedWatchListAssets = True
    End Function

    ''' <summary>
    ''' Maps a health level to an image: 5 gives index 3, 4 gives 4, 3 gives 5, 2 gives 6, and any
    ''' other value (1, 0 or negative) gives 7. If ImageList1 lacks the index, the Catch returns
    ''' Nothing instead of throwing.
    ''' </summary>
    Private Function getImageForWatchListHealthLevel(rank As Short) As Image
        Try
            Select Case rank
                Case 5
                    Return ImageList1.Images(3)
                Case 4
                    Return ImageList1.Images(4)
                Case 3
                    Return ImageList1.Images(5)
                Case 2
                    Return ImageList1.Images(6)
                Case Else
                    Return ImageList1.Images(7)
            End Select
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Selects row_count rows starting at start_row_index. It passes -1 for the column and column
    ''' count, the Spread convention for selecting whole rows.
    ''' </summary>
    Private Sub fpList_SelectionManuallyChange(ByVal start_row_index As Short, Optional ByVal row_count As Short = 1)
        ' Nothing is selected when the count is below 1 or the sheet is empty. Or evaluates both
        ' sides, which is harmless here.
        If row_count < 1 Or _sheetView.RowCount = 0 Then
            Exit Sub
        End If
        _sheetView.ClearSelection()  ' we only allow single row select mode for asset access
        If _sheetView.RowCount <> 0 Then
            _sheetView.AddSelection(start_row_index, -1, row_count, -1)

        End If
        ' A programmatic selection change is followed by direct calls to the selection handler and
        ' then the order-label update, so dependent UI refreshes as if the user had clicked.
        watchList_SelectionChanged()
        FpList_SelectionChanged_UpdateOrderLabel()
    End Sub

End Class
End Namespace
