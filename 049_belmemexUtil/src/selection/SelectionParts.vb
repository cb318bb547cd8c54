Namespace belmemex.util.selection

    ''' <summary>The test of the test history the user is on (its asset, section, test and PdMAEYE data).</summary>
    Public Class TestHistory
        Public asset_org_site As String = ""
        Public asset_UUID As String = ""
        Public asset_name As String = ""
        Public asset_location As String = ""
        Public as_db_site As String = ""
        Public as_db_id As String = ""
        Public as_type_code As String = ""
        Public belmemex_as_type_id As String = ""
        Public belmemex_as_sect_id As String = ""
        Public belmemex_as_sect_name As String = ""
        Public belmemex_class_name As String = ""
        Public belmemex_health_name As String = ""
        Public lc_aa_tmp_id As String = ""
        Public lc_color_code As String = ""
        Public lc_health_level_id As String = ""
        Public test_name As String = ""
        Public test_type_id As String = ""
        Public test_event_uuid As String = ""
        Public gmt_date_time As Object
        Public assetSummaryPanel As Object
        Public eamTest As Boolean
        Public EAMLastTestEvent As Boolean
        Public SCMConfigChanged As Boolean
        Public eacTestHistory As Object
        Public testEventUUIDs As Object
    End Class

    ''' <summary>What the Historian chart shows: an asset or a segment.</summary>
    Public Class Historian
        Public AssetSelected As Boolean
        Public AssetUUID As String = ""
        Public AssetName As String = ""
        Public SegmentSelected As Boolean
        Public SegmentUUID As String = ""
        Public SegmentName As String = ""
        Public HistorianTestTypeID As Integer
        Public FromSiteCondition As Boolean
    End Class

    ''' <summary>The PdMAEYE controller (EAC) the user is on.</summary>
    Public Class Eac
        Public UUID As String = ""
    End Class

    ''' <summary>What is being dragged onto a report: the spread, its data and the items.</summary>
    Public Class ReportItemsDragDrop
        Public Spread As Object
        Public SpreadInfo As DataSet
        Public DragItemID As Object
        Public dragitemslist As Object
    End Class

End Namespace
