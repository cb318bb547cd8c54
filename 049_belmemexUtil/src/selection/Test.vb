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
        ''' <summary>The channel test set-up of the selected test (SCM tests), when the selection holds one.</summary>
        Public test_setup As DataSet
        ''' <summary>Set while the toolbar's auto test runs: the calculations then hand the current chart on to it.</summary>
        Public isToolbarAutoTest As Boolean
        Public assetsummary As DataSet
        Public eacProgressDismissed As Boolean
        Public parent_eam_info_index As Integer
    End Class

End Namespace
