Imports belmemex.util

Partial Public Class clsUtil

    ''' <summary>
    ''' Builds the new asset's template for the copied asset's type from the server: the asset type's template, its
    ''' static fields from the source, the global test setup, probes and test locations of its technologies, and its alarm
    ''' settings from the global ones.
    ''' </summary>
    Private Sub initNPtabs()
        _dsAssetTemplate = _pdo.getAssetTemplateByAsType(_asTypeCode)
        _dsGlobalAA = _pdo.getAAPDMAGlobalByAsTypeList(_asDBSite, _asDBId, _asTypeCode)
        initializeStaticTabs()
        FillOutTSNumData()
        Dim tech_summary_dataset As DataSet = _pdo.getBelmeMexTechSummaryByAssetTypeList(_asDBSite, _asDBId, _asTypeCode, True)
        FillOutTSProbes(tech_summary_dataset)
        FillOutTestLocations(tech_summary_dataset)
        SetDefaultAAFromGlobal(_dsAssetTemplate)
    End Sub

    ''' <summary>
    ''' Copies an asset into a new one in the same folder (its nameplate values, test setup and alarm settings) and
    ''' merges the source's data into the copy. copy_dataset receives the new asset as stored. False when the copy
    ''' could not be made.
    ''' </summary>
    Public Function copyAndMerge(ByVal source_asset_type_code As String, ByVal source_segment_uuid As String, ByVal source_segment_site As String,
                                 ByVal source_db_id As String, ByVal source_db_site As String,
                                 ByVal source_org_site As String, ByVal source_asset_UUID As String,
                                 ByRef copy_dataset As DataSet, Optional ByVal new_asset_name As String = "") As Boolean
        Try
            initAssetCopy(source_asset_type_code, source_segment_uuid, source_segment_site, source_db_id, source_db_site, source_org_site, source_asset_UUID, new_asset_name)
            If _dsAssetTemplate Is Nothing Then Return False
            _dsAssetTemplate.Tables("asset").Rows(0)("user_tag_ident") = _copiedAssetName
            For Each group As DataRow In _dsAssetTemplate.Tables("asset_num_tmp").DefaultView.ToTable(True, "group_id").Rows
                setTabFieldDataOrder(CInt(group("group_id")), _dsAssetTemplate)
            Next
            FillOutAssetOnSegment()
            Dim keys As New DataSet
            _pdo.createAsset(_dsAssetTemplate, "", _segmentSite, keys)
            _copyAssetUUID = keys.Tables("keys").Rows(0)("value").ToString
            If _assetAARow IsNot Nothing Then
                _assetAARow("asset_UUID") = _copyAssetUUID
                Dim aa_dataset As DataSet = _dsAssetTemplate.Clone()
                aa_dataset.Tables("q_belmemex_aa_asset_tmp").ImportRow(_assetAARow)
                _pdo.createAssetAA(aa_dataset, _segmentSite)
            End If
            copy_dataset = _pdo.getAssetDataSet(_copyAssetUUID, _asDBSite, _asDBId, _asTypeCode)
            mergeAssets(source_org_site, source_asset_UUID, _asDBSite, _asDBId, _asTypeCode,
                        _segmentSite, _copyAssetUUID, _asDBSite, _asDBId, _asTypeCode, _segmentSite, _segmentUUID)
            Return True
        Catch ex As Exception
            Debug.DisplayError(ex, "copyAndMerge")
            Return False
        End Try
    End Function

End Class
