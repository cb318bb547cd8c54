Namespace belmemex.util.selection

    ''' <summary>The test chosen for the selected asset.</summary>
    Public Class Test
        Public asset_UUID As String = ""
        Public asset_org_site As String = ""
        Public belmemex_as_sect_id As String = ""
        Public belmemex_as_sect_name As String = ""
        Public belmemex_class_name As String = ""
        Public tech_type_id As String = ""
        Public test_type_id As String = ""
        Public test_name As String = ""
        Public testSelectionMethodCall As String = ""
        Public test_setup As DataSet
        Public assetsummary As DataSet
        Public eacProgressDismissed As Boolean
        Public parent_eam_info_index As Integer
    End Class

End Namespace
