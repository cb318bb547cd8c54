Namespace belmemex.assetmanager
''' <summary>
''' Data carried by one node of the asset tree. itemtype tells which kind of node this is and stays
''' none until set.
''' </summary>
Public Class TagDataTreeList
    Public segment_id As String
    Public segment_uuid As String
    Public segment_site As String
    Public segment_name As String
    Public sg_db_site As String
    Public sg_db_id As String
    Public sg_type_code As String

    Public asset_segmentsite As String
    Public asset_segment_uuid As String
    Public asset_org_site As String
    Public asset_UUID As String
    Public name As String
    Public belmemex_as_type_name As String
    Public belmemex_as_type_id As String
    Public lc_color_code As String
    ''' <summary>
    ''' Kept separately from lc_color_code. Neither is derived from the other in this class.
    ''' </summary>
    Public Int_lc_color_code As Integer
    Public ItemImage As Image
    Public DriveImage As Image
    Public belmemex_health_name As String
    Public lc_health_level_id As String
    Public as_db_site As String
    Public as_db_id As String
    Public as_type_code As String
    Public lc_aa_tmp_id As String 'Attribute Assignment Template ID
    Public lc_aa_local_as As String 'group of non-eac Attributes id
    Public circuit As String
    Public lc_user_as_tag As String 'afs table, aa_as_tag displayed to the user, lc_as_tag = aa_as_tag
    Public lc_model_created As String 'afs table, is this model created by the user and not official? if it is a model
    Public itemtype As itemTypes = itemTypes.none 'toke is a site, segment, asset, or none of these
    Public site_id As String
    Public site_code As String
    Public site_name As String
    Public healthImage As Image
    Public ordering_seq As String
    Public rowStatus As Integer = 1 'used to determine if row has already been assigned to asset segment site

    ''' <summary>The values of rowStatus: 1 the asset is available, 2 it is not (moved away or no rights), 3 the row was removed from its list.</summary>
    Public Enum AssetRowStatus
        AccessGranted = 1
        AccessDenied = 2
        Deleted = 3
    End Enum
    Public criticality As String
    Public asset_available As Boolean 'false if asset has field reading_available set to 0 in database

    ''' <summary>
    ''' none is -1, so a node left at its default never equals site (0).
    ''' </summary>
    Enum itemTypes
        none = -1
        site = 0
        segment = 1
        asset = 2
        eam = 3
    End Enum
End Class
End Namespace
