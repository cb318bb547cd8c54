' Builds and fills the in-memory DataSet behind the navigator's segment and asset list, with a
' "layout" table that describes each column and a "data" table with one row per asset.
' createSegmentAndAssetListDataset makes both tables and then calls
' createSegmentAndAssetListLayoutTable, which adds one layout row per column through
' addLayoutTableRow and a shared sequence counter. fillSegmentAndAssetListDataset rebuilds that
' DataSet on every call, gets the assets of a segment from the "ProcessLayer" component, writes
' one data row per asset and updates the folder and asset count labels. Each row's Tag column
' holds a TagDataTreeList built by LoadTagDataFromProcessLayerObject. Errors are passed to
' Debug.DisplayError and make the Boolean functions return False.
Imports ZenroLin
Imports belmemex.ui
Imports belmemex.util
Imports ScottPlot
Imports System.Drawing.Imaging
Imports C1.C1Excel
Imports C1.Win.C1FlexGrid



Namespace belmemex.assetmanager
Partial Public Class FormSiteNavigator
    Inherits Global.belmemex.util.BelmemexForm

    ''' <summary>
    ''' Replaces _dsSegmentAndAssetList with a new DataSet on each call, so rows from an earlier
    ''' fill are dropped. It returns True once both tables exist and the layout call has run.
    ''' </summary>
    Private Function createSegmentAndAssetListDataset() As Boolean
        ' Assigning Nothing to a Boolean result gives False, so an exception that reaches the
        ' Catch makes the function return False.
        createSegmentAndAssetListDataset = Nothing
        Try


            _dsSegmentAndAssetList = New DataSet("SegmentAndAssetList")



            ' Each layout row names a column of the "data" table and gives its caption,
            ' visibility, alignment and default width. These column names are written again as
            ' string keys in addLayoutTableRow, including the spelling "VerticleAlignment", so
            ' both places must change together.
            Dim layout_table As DataTable = New DataTable("layout")
            layout_table.Columns.Add(New DataColumn("OrderSeq", GetType(Int16), ""))
            layout_table.Columns.Add(New DataColumn("DataColumnName", GetType(String), ""))
            layout_table.Columns.Add(New DataColumn("DisplayName", GetType(String), ""))
            layout_table.Columns.Add(New DataColumn("IsShowing", GetType(Boolean), ""))
            layout_table.Columns.Add(New DataColumn("HorizontalAlignment", GetType(String), ""))
            layout_table.Columns.Add(New DataColumn("VerticleAlignment", GetType(String), ""))
            layout_table.Columns.Add(New DataColumn("defColumnWidth", GetType(Int16), ""))
            _dsSegmentAndAssetList.Tables.Add(layout_table)

            'add local table definition for segment and asset data

            Dim data_table As DataTable = New DataTable("data")

            ' These column names must match the DataColumnName values written into the layout
            ' table. ItemID is Int16, which limits the row counter used in the fill loop to 32767.
            data_table.Columns.Add(New DataColumn("ItemType", GetType(Int16), ""))
            data_table.Columns.Add(New DataColumn("AssetType", GetType(String), ""))
            data_table.Columns.Add(New DataColumn("AssetName", GetType(String), ""))
            data_table.Columns.Add(New DataColumn("Criticality", GetType(String), ""))
            data_table.Columns.Add(New DataColumn("Tag", GetType(Object), ""))
            data_table.Columns.Add(New DataColumn("Condition", GetType(String), ""))
            data_table.Columns.Add(New DataColumn("ItemImage", GetType(Object), ""))
            data_table.Columns.Add(New DataColumn("DriveImage", GetType(Object), ""))
            data_table.Columns.Add(New DataColumn("ImageIndex", GetType(Int16), ""))
            data_table.Columns.Add(New DataColumn("Manufacturer", GetType(String), ""))
            data_table.Columns.Add(New DataColumn("InstalledTime", GetType(String), ""))
            data_table.Columns.Add(New DataColumn("ItemID", GetType(Int16), ""))
            data_table.Columns.Add(New DataColumn("InstalledTimeGMT", GetType(String), ""))
            _dsSegmentAndAssetList.Tables.Add(data_table)

            ' Runs only after both tables are added, because it looks up the "layout" table by
            ' name.
            createSegmentAndAssetListLayoutTable()


            createSegmentAndAssetListDataset = True

        Catch ex As Exception
            Debug.DisplayError(ex)

        End Try


    End Function

    Private Function createSegmentAndAssetListLayoutTable() As Boolean
        createSegmentAndAssetListLayoutTable = Nothing
        ' Starts at the Int16 default of 0. Each addLayoutTableRow call advances it by reference,
        ' so the thirteen rows below get OrderSeq 0 to 12 in call order, with Criticality last at
        ' 12.
        Dim order_seq As Int16

        Try

            Dim layout_table As DataTable
            layout_table = _dsSegmentAndAssetList.Tables("layout")

            ' The first three columns are listed but not shown. A width of -1 is the parameter's
            ' own default and is passed where no specific width is set.
            addLayoutTableRow(layout_table, order_seq, "ImageIndex", MultiLang.Translate("ImageIndex"), False, "", "", -1)
            addLayoutTableRow(layout_table, order_seq, "ItemID", MultiLang.Translate("Item"), False, "center", "center", -1)
            addLayoutTableRow(layout_table, order_seq, "ItemType", MultiLang.Translate("Item Type"), False, "center", "center", -1)

            ' The image column's caption is a single space, and "Drive" is the only caption here
            ' that is not passed through MultiLang.
            addLayoutTableRow(layout_table, order_seq, "ItemImage", " ", True, "", "", -1)
            addLayoutTableRow(layout_table, order_seq, "DriveImage", "Drive", True, "", "", -1)
            addLayoutTableRow(layout_table, order_seq, "Condition", MultiLang.Translate("Condition"), False, "", "", -1)
            addLayoutTableRow(layout_table, order_seq, "AssetName", MultiLang.Translate("Name"), True, "", "", 240)
            addLayoutTableRow(layout_table, order_seq, "AssetType", MultiLang.Translate("Asset Type"), True, "", "", -1)
            addLayoutTableRow(layout_table, order_seq, "InstalledTime", MultiLang.Translate("Installed Time"), False, "", "", 200)
            addLayoutTableRow(layout_table, order_seq, "Manufacturer", MultiLang.Translate("Manufacturer"), False, "", "", 200)
            addLayoutTableRow(layout_table, order_seq, "Tag", MultiLang.Translate("Tag"), False, "", "", -1)
            addLayoutTableRow(layout_table, order_seq, "InstalledTimeGMT", MultiLang.Translate("Installed Time GMT"), False, "", "", 200)
            addLayoutTableRow(layout_table, order_seq, "Criticality", MultiLang.Translate("Criticality"), True, "center", "center", -1)
            createSegmentAndAssetListLayoutTable = True


        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try

    End Function

    ''' <summary>
    ''' order_seq is ByRef so that the caller's counter moves forward with each row.
    ''' </summary>
    Private Sub addLayoutTableRow(ByRef layout_table As DataTable, ByRef order_seq As Int16, col_name As String, display_name As String, is_showing As Boolean, Optional horizontal_alignment As String = "", Optional vertical_alignment As String = "", Optional def_column_width As Int16 = -1)

        Try

            Dim dr As DataRow
            dr = layout_table.NewRow()
            dr("OrderSeq") = order_seq
            dr("DataColumnName") = col_name
            dr("DisplayName") = display_name
            dr("IsShowing") = is_showing
            dr("HorizontalAlignment") = horizontal_alignment
            dr("VerticleAlignment") = vertical_alignment
            dr("defColumnWidth") = def_column_width

            layout_table.Rows.Add(dr)
            ' The counter goes up only after Rows.Add succeeds, so a row that fails does not use
            ' up a sequence number.
            order_seq = order_seq + 1
        Catch ex As Exception
            Debug.DisplayError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A segment_uuid of "0" skips the process layer lookup. The fill then returns True with an
    ''' empty data table and both labels at zero.
    ''' </summary>
    Private Function fillSegmentAndAssetListDataset(segment_site As String, segment_uuid As String) As Boolean
        Dim item_id As Int16 = 0
        fillSegmentAndAssetListDataset = Nothing
        Try

            ' Rebuilding first means a failed fill never leaves rows from an earlier segment
            ' behind.
            If createSegmentAndAssetListDataset() = False Then Exit Function
            ' The labels are reset before the lookup, so an early exit leaves them showing zero.
            LabelFolderCount.Text = MultiLang.Translate("0 Folders")
            LabelAssetCount.Text = MultiLang.Translate("0 Assets")

            Cursor.Current = Cursors.WaitCursor
            Dim data_row As DataRow
            ' Declared without a type, so it is an Object, and every member used on it in the loop
            ' is resolved at run time. A missing member throws, and the outer Catch handles it.
            Dim ob_pl_asset
            Dim txt_folders As String = ""

            If segment_uuid <> "0" Then

                Debug.WriteLine("getting process layer assets on segment")
                Dim process_layer = UI.getComponentRef("ProcessLayer")
                ' A failure inside this block is logged, PLAssetsOnSegment is cleared and the
                ' fill returns False with no rows added.
                Try
                    Debug.WriteLine("retrieved PL")
                    PLAssetsOnSegment = process_layer.AssetsOnSegment
                    Dim AssetSeg = process_layer.AssetSeg

                    Debug.WriteLine("finished referencing PL obj")
                    PLAssetsOnSegment = AssetSeg.getAssetsOnSegment(segment_site, segment_uuid)
                    Dim assetList As IEnumerable(Of Object) = PLAssetsOnSegment.oAssetList
                    ' The asset count is stored as text and later shown on the folder label. For
                    ' example, a list of 5 assets gives "5 Folders" here and "5 Assets" after the
                    ' loop.
                    txt_folders = assetList.Count
                    Debug.WriteLine("returned from sucessful PL call")
                Catch ex As Exception
                    Debug.WriteLine("failed to retrieve PL" + ex.ToString)
                    PLAssetsOnSegment = Nothing
                    Exit Function
                End Try
            Else
                PLAssetsOnSegment = Nothing
            End If

            ' txt_folders stays empty when no segment was queried, and the label then keeps "0
            ' Folders".
            If txt_folders <> "" Then LabelFolderCount.Text = MultiLang.TranslateFormat("{0} Folders", txt_folders)

            If PLAssetsOnSegment IsNot Nothing Then

                ' The same list is read again after being counted in the lookup block.
                Dim ienum_assetList As IEnumerable(Of Object) = PLAssetsOnSegment.oAssetList

                For Each ob_pl_asset In ienum_assetList

                    data_row = _dsSegmentAndAssetList.Tables("data").NewRow()

                    ' Every row written by this loop is an asset item.
                    data_row("ItemType") = TagDataTreeList.itemTypes.asset
                    data_row("AssetType") = ob_pl_asset.oBELMEMEXAssetType.Tag

                    data_row("AssetName") = ob_pl_asset.Tag
                    ' DBNull is checked before the empty-string comparison is tried. Both cases
                    ' show the translated "Un-Assigned".
                    If ob_pl_asset.Criticality Is DBNull.Value Then
                        data_row("Criticality") = MultiLang.Translate("Un-Assigned")
                    ElseIf ob_pl_asset.Criticality = "" Then
                        data_row("Criticality") = MultiLang.Translate("Un-Assigned")
                    Else
                        data_row("Criticality") = ob_pl_asset.Criticality
                    End If

                    data_row("Condition") = ob_pl_asset.oHealthAssessment.oHealthLevelType.BELMEMEXTag
                    ' ImageIndex holds the health scale, the same value that selects the item
                    ' image in LoadTagDataFromProcessLayerObject.
                    data_row("ImageIndex") = ob_pl_asset.oHealthAssessment.oHealthLevelType.HealthScale
                    data_row("Manufacturer") = ob_pl_asset.oManuf.Tag

                    ' Defaults to a single space so the displayed time is never empty. When there
                    ' is no install time, InstalledTimeGMT is left unset.
                    Dim installed_time_display As String = " "
                    If ob_pl_asset.GMTInstalled IsNot DBNull.Value Then
                        If ob_pl_asset.GMTInstalled <> "" Then

                            ' Keeps the first 19 characters. A non-empty value shorter than that
                            ' throws in Substring, which ends the fill through the outer Catch.
                            installed_time_display = ob_pl_asset.GMTInstalled.Substring(0, 19)

                            data_row("InstalledTimeGMT") = installed_time_display

                            ' The raw GMT text goes to InstalledTimeGMT, and the converted display
                            ' text goes to InstalledTime.
                            installed_time_display = BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(installed_time_display)

                        End If
                    End If

                    data_row("InstalledTime") = installed_time_display

                    ' If the loader fails, it still returns a new empty TagDataTreeList, so the
                    ' Tag cell is not left unset.
                    data_row("Tag") = LoadTagDataFromProcessLayerObject(ob_pl_asset, segment_site, segment_uuid, TagDataTreeList.itemTypes.asset)
                    ' ItemID is the zero-based position within this fill. For example, the third
                    ' asset gets 2.
                    data_row("ItemID") = item_id
                    item_id = item_id + 1

                    _dsSegmentAndAssetList.Tables("data").Rows.Add(data_row)

                Next

                LabelAssetCount.Text = MultiLang.TranslateFormat("{0} Assets", ienum_assetList.Count)
            End If

            ' Reached only after every row is added. An exception part way through keeps the rows
            ' added so far but returns False.
            fillSegmentAndAssetListDataset = True

        Catch ex As Exception
            Debug.DisplayError(ex)

        End Try


    End Function

    ''' <summary>
    ''' Copies fields for segment or asset items only. Any other item type returns an empty
    ''' TagDataTreeList whose itemtype is not set.
    ''' </summary>
    Private Function LoadTagDataFromProcessLayerObject(incoming_process_layer_object As Object, segment_site_code As String, segment_uuid As String, item_type As TagDataTreeList.itemTypes) As TagDataTreeList
        LoadTagDataFromProcessLayerObject = Nothing
        Dim td_return As New TagDataTreeList
        Try
            Select Case item_type
                Case TagDataTreeList.itemTypes.segment
                    td_return.itemtype = item_type
                    ' Both sg_db_id and segment_uuid come from SegmentUUID, and both sg_db_site
                    ' and segment_site come from SegmentSite.
                    td_return.sg_db_site = incoming_process_layer_object.SegmentSite
                    td_return.sg_db_id = incoming_process_layer_object.SegmentUUID
                    td_return.sg_type_code = incoming_process_layer_object.as_type_code
                    td_return.segment_uuid = incoming_process_layer_object.SegmentUUID
                    td_return.segment_site = incoming_process_layer_object.SegmentSite
                    td_return.segment_name = incoming_process_layer_object.Tag
                    ' Segments always use health scale 0 when their image is chosen.
                    td_return.ItemImage = getImageForSegmentAndAssetsItem(item_type, 0)
                    td_return.DriveImage = getImageforDrive(incoming_process_layer_object)
                Case TagDataTreeList.itemTypes.asset
                    td_return.itemtype = item_type
                    td_return.asset_segmentsite = segment_site_code
                    td_return.asset_segment_uuid = segment_uuid
                    td_return.asset_org_site = incoming_process_layer_object.AssetOrgSite
                    td_return.name = incoming_process_layer_object.Tag
                    td_return.asset_UUID = incoming_process_layer_object.asset_UUID.ToString

                    ' OrElse skips the "" comparison when the value is DBNull. Both cases store 0.
                    If incoming_process_layer_object.ModelCreated Is DBNull.Value OrElse incoming_process_layer_object.ModelCreated = "" Then
                        td_return.lc_model_created = 0
                    Else
                        td_return.lc_model_created = incoming_process_layer_object.ModelCreated
                    End If

                    td_return.circuit = incoming_process_layer_object.Circuit
                    td_return.lc_user_as_tag = incoming_process_layer_object.UserTag
                    td_return.lc_color_code = incoming_process_layer_object.oHealthAssessment.oHealthLevelType.ColorCode
                    td_return.belmemex_health_name = incoming_process_layer_object.oHealthAssessment.oHealthLevelType.BELMEMEXTag
                    td_return.lc_health_level_id = incoming_process_layer_object.oHealthAssessment.oHealthLevelType.HealthScale
                    td_return.as_db_site = incoming_process_layer_object.oAssetType.AssetDBSite
                    td_return.as_db_id = incoming_process_layer_object.oAssetType.AssetDBID
                    td_return.as_type_code = incoming_process_layer_object.oAssetType.AssetTypeCode
                    td_return.lc_aa_local_as = incoming_process_layer_object.AALocalAS
                    td_return.lc_aa_tmp_id = incoming_process_layer_object.AATmpID
                    td_return.belmemex_as_type_id = incoming_process_layer_object.oBELMEMEXAssetType.BELMEMEXAssetTypeID

                    ' The same ColorCode string kept in lc_color_code is stored here in integer
                    ' form.
                    td_return.Int_lc_color_code = _util.convertRGBStringToInteger(incoming_process_layer_object.oHealthAssessment.oHealthLevelType.ColorCode)

                    td_return.ItemImage = getImageForSegmentAndAssetsItem(item_type, incoming_process_layer_object.oHealthAssessment.oHealthLevelType.HealthScale)
                    td_return.DriveImage = getImageforDrive(incoming_process_layer_object)

            End Select
            LoadTagDataFromProcessLayerObject = td_return

        Catch ex As Exception
            Debug.DisplayError(ex)
            ' Returns a fresh empty object rather than the partly filled td_return.
            LoadTagDataFromProcessLayerObject = New TagDataTreeList
        End Try
    End Function


End Class

End Namespace
