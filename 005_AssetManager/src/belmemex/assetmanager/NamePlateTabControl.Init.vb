Imports belmemex.util

Namespace belmemex.assetmanager
    Partial Public Class NamePlateTabControl

        ''' <summary>
        ''' Loads the asset (getAsset) with the field definitions of its asset type (the asset template's
        ''' data definition) and builds the nameplate tabs; apply_button and ok_button are the host form's
        ''' buttons the tabs enable on a change, edit_rights whether the fields may be edited.
        ''' </summary>
        Public Sub init(ByVal asset_org_site As String, ByVal asset_uuid As String, ByVal apply_button As Button, ByVal ok_button As Button,
                        ByVal as_db_site As String, ByVal as_db_id As String, ByVal as_type_code As String, ByVal edit_rights As Boolean)
            _assetOrgSiteVal = asset_org_site
            _assetUUIDVal = asset_uuid
            _asDBSiteVal = as_db_site
            _asDBIDVal = as_db_id
            _asTypeCodeVal = as_type_code
            _buttonApply = apply_button
            _buttonOK = ok_button
            _modifyRight = edit_rights
            _charting = _ui.getComponentRef("Charting")

            _dataDefDS = New DataSet
            _pdo.getAssetTemplate(as_db_site, as_db_id, as_type_code, "", , , , _dataDefDS)
            _assetDS = _pdo.getAsset(asset_org_site, asset_uuid, as_db_site, as_db_id, as_type_code)
            _isPassed = _assetDS IsNot Nothing AndAlso _assetDS.Tables.Contains("asset") AndAlso _assetDS.Tables("asset").Rows.Count > 0
            If Not _isPassed Then Exit Sub

            If _assetDS.Tables.Contains("asset_on_segment") AndAlso _assetDS.Tables("asset_on_segment").Rows.Count > 0 Then
                _segmentSite = _assetDS.Tables("asset_on_segment").Rows(0)("segment_site").ToString
                _segmentUUID = _assetDS.Tables("asset_on_segment").Rows(0)("segment_uuid").ToString
            End If
            _isPending = _assetDS.Tables("asset").Rows(0)("lc_IsPending").ToString

            initializeStaticTabs()
            initializeDynamicTabs()
            _tabsInitialized = True
        End Sub

    End Class
End Namespace
