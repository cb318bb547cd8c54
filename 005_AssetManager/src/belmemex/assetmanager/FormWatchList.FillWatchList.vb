' Rebuilds the "data" table of _selectedWatchListLayoutDataDS, which holds one display row per
' watch-list asset, either from the prefilled asset objects in _plWatchlistFillObj or from
' database queries keyed by the items in _selectedWatchlistItemsDS. Each layout row gets display
' columns and a TagDataTreeList in its "Tag" column that carries the asset's identifiers and
' health data. Recorded timestamps are kept twice, as their first 19 characters in the GMT columns
' and as converted local display text in the matching plain columns. In the database path, an
' asset whose segment now lies on another site, or that has no health-change record, gets a
' placeholder row with rowStatus 2 instead of full details.
Imports belmemex.util
Imports BELMEMEX.BusinessLogic
Imports beltedor

Namespace belmemex.assetmanager
Partial Public Class FormWatchList
    Inherits BelmemexForm

    ''' <summary>
    ''' Returns True only when the whole table is rebuilt without an exception. Passing delete_row =
    ''' True forces the database path even when prefilled objects exist.
    ''' </summary>
    Private Function WatchList_FillWatchList(Optional delete_row As Boolean = False) As Boolean
        Dim rvalue = False
        Dim oCCDS As DataSet = New DataSet
        Dim oHCDS As DataSet = New DataSet
        Dim dRows() As DataRow
        Dim rows() As DataRow
        Dim dateRows() As DataRow
        Dim i As Integer
        Dim oWatchListRow As DataRow
        Dim oNewWatchListLayoutRow As DataRow
        Dim tag_idx As Integer
        Dim tag As TagDataTreeList
        Try
            dRows = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")
            ' Clearing first makes every call a full rebuild, so repeated calls never duplicate
            ' rows.
            _selectedWatchListLayoutDataDS.Tables("data").Rows.Clear()
            ' The prefilled path runs only when the fill object exists and delete_row is False;
            ' every other case queries the database.
            If (Nothing IsNot _plWatchlistFillObj) And (delete_row = False) Then
                For Each oAsset In _plWatchlistFillObj.oAssets
                    ' Assets without a BELMEMEX asset type get no row, so the grid can hold fewer
                    ' rows than oAssets.
                    If (oAsset.oBELMEMEXAssetType IsNot Nothing) Then
                        oNewWatchListLayoutRow = _selectedWatchListLayoutDataDS.Tables("data").NewRow()
                        ' In this path the asset's Order value becomes both the OrderSeq column
                        ' and the tag's ordering_seq, so display order follows the objects and not
                        ' the item table.
                        tag_idx = oAsset.Order
                        oNewWatchListLayoutRow("OrderSeq") = CInt(tag_idx)
                        tag = New TagDataTreeList()
                        tag.asset_org_site = oAsset.AssetOrgSite
                        tag.asset_UUID = oAsset.asset_UUID.ToString()
                        tag.as_db_site = oAsset.oAssetType.AssetDBSite
                        tag.as_db_id = oAsset.oAssetType.AssetDBID
                        ' Defaults to 0 and is replaced only when ModelCreated is non-empty.
                        tag.lc_model_created = 0
                        tag.ordering_seq = CInt(tag_idx)
                        If Not (oAsset.Circuit = "") Then
                            tag.circuit = oAsset.Circuit
                        End If
                        If Not (oAsset.UserTag = "") Then
                            tag.lc_user_as_tag = oAsset.UserTag
                        End If
                        If Not (oAsset.ModelCreated = "") Then
                            tag.lc_model_created = oAsset.ModelCreated
                        End If


                        oNewWatchListLayoutRow("AssetType") = oAsset.oBELMEMEXAssetType.Tag
                        oNewWatchListLayoutRow("AssetName") = oAsset.Tag
                        tag.name = oAsset.Tag
                        ' Tech class "1" fills the MCE columns and "2" fills the Emax columns;
                        ' other classes are skipped. If several measurements share a class, the
                        ' last one wins, and a class with no measurement leaves its columns at the
                        ' table default.
                        For Each oMeasurement In oAsset.oMeasurement
                            If oMeasurement.oTechClassType.TechClassID = "1" Then
                                Dim lastTestDate As String
                                Dim lastTestDateGMT As String
                                If oMeasurement.Recorded = "" Then
                                    lastTestDate = "No MCE"
                                    lastTestDateGMT = ""
                                Else
                                    ' Recorded must have at least 19 characters, or Substring
                                    ' throws and the whole fill returns False. The raw
                                    ' 19-character text goes to the GMT column and a converted
                                    ' copy to the display column.
                                    lastTestDateGMT = oMeasurement.Recorded.ToString.Substring(0, 19)
                                    lastTestDate = oMeasurement.Recorded.ToString.Substring(0, 19)
                                    lastTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(lastTestDate)
                                End If
                                oNewWatchListLayoutRow("LastMCETestDate") = lastTestDate
                                oNewWatchListLayoutRow("LastMCETestDateGMT") = lastTestDateGMT
                            ElseIf oMeasurement.oTechClassType.TechClassID = "2" Then
                                Dim lastTestDate As String
                                Dim lastTestDateGMT As String
                                If oMeasurement.Recorded = "" Then
                                    lastTestDate = "No Emax"
                                    lastTestDateGMT = ""
                                Else
                                    lastTestDateGMT = oMeasurement.Recorded.ToString.Substring(0, 19)
                                    lastTestDate = oMeasurement.Recorded.ToString.Substring(0, 19)
                                    lastTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(lastTestDate)
                                End If
                                oNewWatchListLayoutRow("LastEmaxTestDate") = lastTestDate
                                oNewWatchListLayoutRow("LastEmaxTestDateGMT") = lastTestDateGMT
                            End If
                        Next

                        ' An empty change time gives empty strings in both health-change columns
                        ' rather than a placeholder text.
                        If Not (oAsset.oHealthAssessment.gmtLastSevRankChange = "") Then
                            Dim oSevRankChangeDateLocal As String = oAsset.oHealthAssessment.gmtLastSevRankChange.ToString.Substring(0, 19)
                            Dim oSevRankChangeDate As String = oAsset.oHealthAssessment.gmtLastSevRankChange.ToString.Substring(0, 19)
                            oSevRankChangeDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(oSevRankChangeDate)
                            oNewWatchListLayoutRow("LastHealthLevelChange") = oSevRankChangeDate
                            oNewWatchListLayoutRow("LastHealthLevelChangeGMT") = oSevRankChangeDateLocal
                        Else
                            oNewWatchListLayoutRow("LastHealthLevelChange") = ""
                            oNewWatchListLayoutRow("LastHealthLevelChangeGMT") = ""
                        End If
                        Dim cric As String
                        If Not (oAsset.Criticality = "") Then
                            cric = oAsset.Criticality
                        Else
                            ' An empty criticality is shown as NOT_ASSIGNED.
                            cric = Me.NOT_ASSIGNED
                        End If

                        oNewWatchListLayoutRow("Criticality") = cric
                        oNewWatchListLayoutRow("Health") = oAsset.oHealthAssessment.oHealthLevelType.BELMEMEXTag
                        oNewWatchListLayoutRow("ImageIndex") = oAsset.oHealthAssessment.oHealthLevelType.HealthScale
                        oNewWatchListLayoutRow("AssetLocation") = ""
                        tag.asset_available = True
                        tag.asset_segmentsite = oAsset.oSegment.SegmentSite
                        tag.asset_segment_uuid = oAsset.oSegment.segmentUUID
                        tag.lc_health_level_id = oAsset.oHealthAssessment.oHealthLevelType.HealthScale
                        tag.belmemex_health_name = oAsset.oHealthAssessment.oHealthLevelType.BELMEMEXTag
                        tag.as_type_code = oAsset.oAssetType.AssetTypeCode
                        tag.belmemex_as_type_id = oAsset.oBELMEMEXAssetType.BELMEMEXAssetTypeID
                        tag.lc_color_code = oAsset.oHealthAssessment.oHealthLevelType.ColorCode
                        tag.lc_aa_tmp_id = oAsset.AATmpID
                        tag.lc_aa_local_as = oAsset.AALocalAS
                        ' rowStatus 1 marks a fully populated, available asset; the database path
                        ' uses 2 for placeholder rows.
                        tag.rowStatus = 1
                        ' The health image is picked from the same HealthScale value written to
                        ' ImageIndex, so the icon and the index stay consistent.
                        tag.healthImage = getImageForWatchListHealthLevel(oAsset.oHealthAssessment.oHealthLevelType.HealthScale)
                        oNewWatchListLayoutRow("Tag") = tag
                        _selectedWatchListLayoutDataDS.Tables("data").Rows.Add(oNewWatchListLayoutRow)
                    End If
                Next
            Else
                ' Both queries are run once for all selected items and then filtered per asset
                ' below, which avoids one health query per row.
                oCCDS = Me.PdO.getAssetLastTestDateByHealthLevel(True, , _selectedWatchlistItemsDS)
                oHCDS = Me.PdO.getAssetLastHealthLevelChange(True, , _selectedWatchlistItemsDS)
                ' Rows are read sorted ascending by ordering_seq, so layout rows are added in
                ' watch-list order.
                dRows = _selectedWatchlistItemsDS.Tables("item").Select("", "ordering_seq ASC")
                _selectedWatchListLayoutDataDS.Tables("data").Rows.Clear()
                For i = 0 To dRows.Length - 1
                    oWatchListRow = dRows(i)
                    oNewWatchListLayoutRow = _selectedWatchListLayoutDataDS.Tables("data").NewRow()
                    tag_idx = oWatchListRow("ordering_seq")
                    oNewWatchListLayoutRow("OrderSeq") = CInt(tag_idx)
                    tag = New TagDataTreeList()
                    tag.asset_org_site = oWatchListRow("asset_org_site")
                    tag.asset_UUID = oWatchListRow("asset_UUID").ToString()
                    tag.as_db_site = oWatchListRow("as_db_site")
                    tag.as_db_id = oWatchListRow("as_db_id")
                    tag.lc_model_created = 0
                    tag.ordering_seq = CInt(tag_idx)
                    ' This per-asset lookup supplies only circuit, user tag and model-created. It
                    ' is used only when exactly one asset row comes back; zero or several rows
                    ' leave those tag fields unset and lc_model_created at 0.
                    Dim dsAsset As DataSet = Me.PdO.getAssetslist(oWatchListRow("asset_org_site"), oWatchListRow("asset_UUID").ToString)
                    If (1 = dsAsset.Tables("asset").Rows.Count) Then
                        ' Each column is copied only when it is not DBNull, so a null field keeps
                        ' the tag's existing value.
                        If (Not dsAsset.Tables("asset").Rows(0).Item("circuit") Is DBNull.Value) Then
                            tag.circuit = dsAsset.Tables("asset").Rows(0).Item("circuit")
                        End If
                        If (Not dsAsset.Tables("asset").Rows(0).Item("lc_user_as_tag") Is DBNull.Value) Then
                            tag.lc_user_as_tag = dsAsset.Tables("asset").Rows(0).Item("lc_user_as_tag")
                        End If
                        If (Not dsAsset.Tables("asset").Rows(0).Item("lc_model_created") Is DBNull.Value) Then
                            tag.lc_model_created = dsAsset.Tables("asset").Rows(0).Item("lc_model_created")
                        End If
                    End If

                    ' The filter is built by concatenating the UUID into the expression. Only the
                    ' first match is used, and no match sends the item to the unavailable branch
                    ' below.
                    rows = oHCDS.Tables("q_belmemex_last_health_level_change").Select("asset_UUID = '" & oWatchListRow("asset_UUID").ToString & "'")
                    If rows.Length >= 1 Then
                        ' Full details are shown when the asset's segment is on the watch list
                        ' site, or when the watch list site is BELMEMEX_SITE_CODE. Otherwise the
                        ' row is marked as moved to another site.
                        If _wlSiteCode = rows(0).Item("segment_site") Or _wlSiteCode = BELMEMEX_SITE_CODE Then
                            oNewWatchListLayoutRow("AssetType") = rows(0).Item("belmemex_as_type_name")
                            oNewWatchListLayoutRow("AssetName") = rows(0).Item("user_tag_ident")
                            tag.name = rows(0).Item("user_tag_ident")


                            ' Tech class '2' rows feed the Emax columns; no match shows "No Emax"
                            ' with an empty GMT value.
                            dateRows = oCCDS.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & oWatchListRow("asset_UUID").ToString & "' AND belmemex_tech_class_id = '2'")
                            Dim lastTestDate As String
                            Dim lastTestDateGMT As String
                            If dateRows.Length = 0 Then
                                lastTestDate = "No Emax"
                                lastTestDateGMT = ""
                            Else
                                ' Latest_Test_Date is read late-bound and cut to its first 19
                                ' characters; a shorter value throws and aborts the fill.
                                lastTestDateGMT = dateRows(0).Item("Latest_Test_Date").Substring(0, 19)
                                lastTestDate = dateRows(0).Item("Latest_Test_Date").Substring(0, 19)
                                lastTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(lastTestDate)
                            End If
                            oNewWatchListLayoutRow("LastEmaxTestDate") = lastTestDate
                            oNewWatchListLayoutRow("LastEmaxTestDateGMT") = lastTestDateGMT

                            ' Same lookup for tech class '1', feeding the MCE columns or "No MCE".
                            dateRows = oCCDS.Tables("q_belmemex_last_test_date_by_asset_health").Select("asset_UUID = '" & oWatchListRow("asset_UUID").ToString & "' AND belmemex_tech_class_id = '1'")
                            If dateRows.Length = 0 Then
                                lastTestDate = "No MCE"
                                lastTestDateGMT = ""
                            Else
                                lastTestDateGMT = dateRows(0).Item("Latest_Test_Date").Substring(0, 19)
                                lastTestDate = dateRows(0).Item("Latest_Test_Date").Substring(0, 19)
                                lastTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(lastTestDate)
                            End If
                            oNewWatchListLayoutRow("LastMCETestDate") = lastTestDate
                            oNewWatchListLayoutRow("LastMCETestDateGMT") = lastTestDateGMT

                            ' A DBNull change time yields empty strings in both columns.
                            If (Not rows(0).Item("lc_gmt_last_health_level_chg") Is DBNull.Value) Then
                                lastTestDateGMT = rows(0).Item("lc_gmt_last_health_level_chg").Substring(0, 19)
                                lastTestDate = rows(0).Item("lc_gmt_last_health_level_chg").Substring(0, 19)
                                lastTestDate = Global.belmemex.util.BelmemexTimeZoneInformation.ConvertAndFormatDisplayDateTime(lastTestDate)
                            Else
                                lastTestDate = ""
                                lastTestDateGMT = ""
                            End If
                            oNewWatchListLayoutRow("LastHealthLevelChange") = lastTestDate
                            oNewWatchListLayoutRow("LastHealthLevelChangeGMT") = lastTestDateGMT

                            ' lastTestDate is reused here to hold the criticality text, falling
                            ' back to NOT_ASSIGNED on DBNull.
                            If (Not rows(0).Item("criticality") Is DBNull.Value) Then
                                lastTestDate = rows(0).Item("criticality")
                            Else
                                lastTestDate = Me.NOT_ASSIGNED
                            End If
                            oNewWatchListLayoutRow("Criticality") = lastTestDate

                            oNewWatchListLayoutRow("Health") = rows(0).Item("belmemex_health_name")
                            oNewWatchListLayoutRow("ImageIndex") = rows(0).Item("lc_health_level_id")
                            oNewWatchListLayoutRow("AssetLocation") = ""


                            tag.asset_available = True
                            ' These tag fields come straight from the first health-change row, so
                            ' a DBNull in any of them raises a conversion error and the method
                            ' returns False.
                            tag.asset_segmentsite = rows(0).Item("segment_site")
                            tag.asset_segment_uuid = rows(0).Item("segment_uuid").ToString
                            tag.lc_health_level_id = rows(0).Item("lc_health_level_id")
                            tag.belmemex_health_name = rows(0).Item("belmemex_health_name")
                            tag.as_type_code = rows(0).Item("as_type_code")
                            tag.belmemex_as_type_id = rows(0).Item("belmemex_as_type_id")
                            tag.lc_color_code = rows(0).Item("lc_color_code")
                            tag.lc_aa_tmp_id = rows(0).Item("lc_aa_tmp_id")
                            tag.lc_aa_local_as = rows(0).Item("lc_aa_local_as")
                            tag.rowStatus = 1
                            ' As in the prefilled path, the image follows the same
                            ' lc_health_level_id used for ImageIndex.
                            tag.healthImage = getImageForWatchListHealthLevel(rows(0).Item("lc_health_level_id"))
                        Else
                            Dim sNewSiteTagIdent As String
                            Dim sSites As String
                            ' The site list supplies a readable name for the new site. If no site
                            ' row matches segment_site, indexing (0) throws and the method returns
                            ' False with the table only partly filled.
                            loadSitesDataSet()
                            sSites = "site_code='" & rows(0).Item("segment_site") & "'"
                            ' The filter is built from segment_site, and the first matching site's
                            ' user_tag_ident is shown in the message.
                            sNewSiteTagIdent = _sitesDS.Tables("site").Select(sSites)(0).Item("user_tag_ident")
                            tag.asset_org_site = oWatchListRow("asset_org_site")
                            tag.asset_UUID = oWatchListRow("asset_UUID").ToString
                            ' The name comes from the watch-list item itself, because no asset
                            ' details are shown for a moved asset.
                            tag.name = oWatchListRow("name")
                            tag.asset_available = False
                            ' Unavailable rows carry no health image.
                            tag.healthImage = Nothing
                            oNewWatchListLayoutRow("OrderSeq") = CInt(tag_idx)
                            oNewWatchListLayoutRow("AssetType") = Me.NOT_AVAILABLE
                            oNewWatchListLayoutRow("AssetName") = oWatchListRow("name")
                            oNewWatchListLayoutRow("LastEmaxTestDate") = Me.NOT_AVAILABLE
                            oNewWatchListLayoutRow("LastMCETestDate") = Me.NOT_AVAILABLE
                            oNewWatchListLayoutRow("LastHealthLevelChange") = Me.NOT_AVAILABLE
                            oNewWatchListLayoutRow("Criticality") = Me.NOT_AVAILABLE
                            oNewWatchListLayoutRow("Health") = Me.NOT_AVAILABLE
                            oNewWatchListLayoutRow("AssetLocation") = Me.NOT_AVAILABLE
                            ' This overwrites the NOT_AVAILABLE type set above, so the type column
                            ' shows the translated site-change message.
                            oNewWatchListLayoutRow("AssetType") = MultiLang.TranslateFormat("Site Changed To {0}", sNewSiteTagIdent)
                            ' Every placeholder row uses -100 as its ImageIndex, in both the
                            ' site-changed and the unavailable branch.
                            oNewWatchListLayoutRow("ImageIndex") = -100
                            ' GMT columns are blanked while the display columns show
                            ' NOT_AVAILABLE.
                            oNewWatchListLayoutRow("LastEmaxTestDateGMT") = ""
                            oNewWatchListLayoutRow("LastMCETestDateGMT") = ""
                            oNewWatchListLayoutRow("LastHealthLevelChangeGMT") = ""
                            ' rowStatus 2 marks a placeholder row that has no health or asset-type
                            ' data in its tag.
                            tag.rowStatus = 2
                        End If
                    Else
                        ' Reached when no health-change row matches the UUID, so the row holds
                        ' only identifiers from the watch-list item.
                        tag.asset_org_site = oWatchListRow("asset_org_site")
                        tag.asset_UUID = oWatchListRow("asset_UUID").ToString
                        tag.name = oWatchListRow("name")
                        tag.asset_available = False
                        tag.healthImage = Nothing
                        oNewWatchListLayoutRow("OrderSeq") = CInt(tag_idx)
                        oNewWatchListLayoutRow("AssetType") = Me.NOT_AVAILABLE
                        oNewWatchListLayoutRow("AssetName") = oWatchListRow("name")
                        oNewWatchListLayoutRow("LastEmaxTestDate") = Me.NOT_AVAILABLE
                        oNewWatchListLayoutRow("LastMCETestDate") = Me.NOT_AVAILABLE
                        oNewWatchListLayoutRow("LastHealthLevelChange") = Me.NOT_AVAILABLE
                        oNewWatchListLayoutRow("Criticality") = Me.NOT_AVAILABLE
                        oNewWatchListLayoutRow("Health") = Me.NOT_AVAILABLE
                        oNewWatchListLayoutRow("AssetLocation") = Me.NOT_AVAILABLE
                        If rows.Length >= 1 Then
                            If _wlSiteCode <> rows(0).Item("segment_site") Then
                                oNewWatchListLayoutRow("AssetType") = "Site Changed To " & rows(0).Item("segment_site")
                            End If
                        End If
                        ' Uses the same -100 index, blank GMT columns and rowStatus 2 as the
                        ' site-changed placeholder.
                        oNewWatchListLayoutRow("ImageIndex") = -100
                        oNewWatchListLayoutRow("LastEmaxTestDateGMT") = ""
                        oNewWatchListLayoutRow("LastMCETestDateGMT") = ""
                        oNewWatchListLayoutRow("LastHealthLevelChangeGMT") = ""
                        tag.rowStatus = 2
                    End If
                    ' The tag is attached in every branch, so each layout row carries its
                    ' identifiers even when its display columns show NOT_AVAILABLE.
                    oNewWatchListLayoutRow("Tag") = tag
                    _selectedWatchListLayoutDataDS.Tables("data").Rows.Add(oNewWatchListLayoutRow)
                Next
            End If
            ' Set only after all rows are added; any exception skips this and leaves the result
            ' False.
            rvalue = True
        Catch ex As Exception
            ' Rows added before the failure stay in the table; the error is only reported, not
            ' rethrown.
            Debug.DisplayError(ex, "WatchList_FillWatchList")
        End Try
        Return rvalue
    End Function
End Class
End Namespace
