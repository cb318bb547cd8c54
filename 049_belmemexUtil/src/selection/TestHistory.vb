Namespace belmemex.util.selection

    ''' <summary>
    ''' The test picked in the test history: its asset (as the history lists it), section, test event
    ''' and the technology and test type it was taken with.
    ''' </summary>
    Public Class TestHistory
        Public asset_UUID As String = ""
        Public asset_org_site As String = ""
        Public asset_name As String = ""
        Public asset_location As String = ""
        Public as_db_id As String = ""
        Public as_db_site As String = ""
        Public as_type_code As String = ""
        Public belmemex_as_type_id As String = ""
        Public belmemex_class_name As String = ""
        Public belmemex_as_sect_id As String = ""
        Public belmemex_as_sect_name As String = ""
        Public belmemex_health_name As String = ""
        Public lc_color_code As String = ""
        Public lc_health_level_id As String = ""
        Public eam_config_uuid As String = ""
        Public eamTest As Boolean
        Public SCMConfigChanged As Boolean
        Public gmt_date_time As String = ""
        Public test_event_uuid As String = ""
        Public test_name As String = ""
        Public test_type_id As Integer
        Public tech_type_id As Integer
        Public assetSummaryPanel As Object
        Public lc_aa_tmp_id As String = ""
        Public EAMLastTestEvent As Boolean
        Public eacTestHistory As Object
        Public testEventUUIDs As Object
    End Class

End Namespace
