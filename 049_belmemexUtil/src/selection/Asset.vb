Namespace belmemex.util.selection

    ''' <summary>The selected asset, with the columns of its asset row the screens read.</summary>
    Public Class Asset
        Public asset_UUID As String = ""
        Public asset_org_site As String = ""
        Public name As String = ""
        Public user_tag_ident As String = ""
        Public as_db_site As String = ""
        Public as_db_id As String = ""
        Public as_type_code As String = ""
        Public belmemex_as_type_id As String = ""
        Public belmemex_as_type_name As String = ""
        Public asset_segmentsite As String = ""
        Public asset_segment_uuid As String = ""
        Public asset_location As String = ""
        Public model As New Model
        Public circuit As String = ""
        Public lc_model_created As String = ""
        Public lc_aa_local_as As String = ""
        ' The asset-summary panel the main window shows for this asset.
        Public assetSummaryPanel As Object
        Public lc_color_code As String = ""
        Public lc_health_level_id As String = ""
        Public belmemex_health_name As String = ""
        Public lc_user_as_tag As String = ""
        Public lc_aa_tmp_id As String = ""
        Public drive_on_asset As Integer
        Public excite_type As Integer
    End Class

    ''' <summary>The model an asset was made from (its keys and its asset type).</summary>
    Public Class Model
        Public model_id As String = ""
        Public model_db_site As String = ""
        Public model_db_id As String = ""
        Public user_tag_ident As String = ""
        Public as_db_site As String = ""
        Public as_db_id As String = ""
        Public as_type_code As String = ""
    End Class

End Namespace
