' Carries the data for one node of a tree as public fields with no behaviour. itemtype tells
' whether the node is a site, a segment or an asset, and there are separate groups of fields for
' segment, asset and site data.
Option Explicit On
Option Strict On

Namespace belmemex.costanalysis
'''** Class: TagDataTreeList
'''** Description: Used to store tree data from the TagSelectForm
'''** Notes:
'''** Modification: New class 03/03/2014
Public Class TagDataTreeList
    'Picture box views 
    Enum itemTypes
        ''' <summary>
        ''' none (-1) is the default of itemtype, for a node whose type has not been set.
        ''' </summary>
        none = -1
        site = 0
        segment = 1
        asset = 2
    End Enum
    Public segment_id As String
    Public segment_uuid As String
    Public segment_site As String
    Public segment_name As String
    Public sg_db_site As String
    Public sg_db_id As String
    Public sg_type_code As String

    Public asset_segmentsite As String
    Public asset_segmentid As String
    Public asset_segment_uuid As String
    Public asset_org_site As String
    Public asset_UUID As String
    Public name As String
    Public belmemex_as_type_name As String
    Public belmemex_as_type_id As String
    Public lc_color_code As String
    ''' <summary>
    ''' An Integer kept alongside the string lc_color_code; nothing in this class keeps the two in
    ''' step.
    ''' </summary>
    Public Int_lc_color_code As Integer
    Public ItemImage As Image
    Public belmemex_health_name As String
    Public lc_health_level_id As String
    Public as_db_site As String
    Public as_db_id As String
    Public as_type_code As String
    Public lc_aa_tmp_id As String
    Public lc_aa_local_as As String
    Public itemtype As TagDataTreeList.itemTypes = TagDataTreeList.itemTypes.none
    Public site_id As String
    Public site_code As String
    Public site_name As String
    Public healthImage As Image
    Public ordering_seq As String
    ''' <summary>
    ''' Starts at 1 on every new instance.
    ''' </summary>
    Public rowStatus As Integer = 1
    Public criticality As String
    Public asset_available As Boolean        'if asset is in db and not yet copied to project
End Class
End Namespace
