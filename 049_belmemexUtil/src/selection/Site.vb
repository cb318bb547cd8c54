' Holds the selected site: its codes, names and identifiers as text fields that start empty rather
' than Nothing, plus the has_eac flag and the target segment keys.
Namespace belmemex.util.selection

    Public Class Site
        Public site_code As String = ""
        Public name As String = ""
        Public UUID As String = ""
        Public site_name As String = ""
        Public site_uuid As String = ""
        Public virtual_segment_uuid As String = ""
        Public has_eac As Boolean
        Public site_name_for_search_form As String = ""
        Public targetSegmentSite As String = ""
        Public targetSegmentUUID As String = ""
        ' The site navigator that set this selection.
        Public formSiteNav As Object
    End Class

End Namespace
