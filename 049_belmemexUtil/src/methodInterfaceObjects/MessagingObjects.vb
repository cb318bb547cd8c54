Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>"composeDiagnosticMsg": a diagnostic note on an asset, preset to a type, section and test type when MsgTypeId is given.</summary>
    Public Class composeDiagnosticMsg
        Public AssetOrgSite As String = ""
        Public AssetUUID As String = ""
        Public AssetName As String = ""
        Public Property MsgTypeId As String
        Public BelmemexAssetSectionId As String
        Public TestTypeID As String
    End Class

    ''' <summary>"composeScheduleMsg": a schedule note, shown to the user or saved at once (show False).</summary>
    Public Class composeScheduleMsg
        Public TestsDS As DataSet
        Public Subject As String = ""
        Public Body As String = ""
        Public AgentID As String = ""
        Public AssetOrgSite As String = ""
        Public AssetUUID As String = ""
        Public MsgTypeId As String
        Public show As Boolean = True
        Public attachFile As Boolean
        Public ScheduleByAgentSite As String = ""
        Public ScheduleByAgentID As String = ""
    End Class

    ''' <summary>"insertNewAssetMsgs": the pretest notes of a new asset.</summary>
    Public Class insertNewAssetMsgs
        Public as_db_site As String = ""
        Public as_db_id As String = ""
        Public As_Type_Code As String = ""
        Public segment_site As String = ""
        Public AssetUUID As String = ""
    End Class

    ''' <summary>"composeHealthLevelChangeMsg": the note that an asset's health level changed.</summary>
    Public Class assethealthlevelchange
        Public new_HealthLevelID As String = ""
        Public new_HealthLevelName As String = ""
        Public old_HealthLevelID As String = ""
        Public old_HealthLevelName As String = ""
        Public asset_org_site As String = ""
        Public asset_UUID As String = ""
    End Class

    ''' <summary>"composeWarningLevelChangeMsg": the note that an asset's warning settings changed.</summary>
    Public Class composeWarningLevelChangeMsg
        Public msgText As String = ""
        Public AssetOrgSite As String = ""
        Public asset_UUID As String = ""
        Public belmemex_as_sect_id As String = ""
    End Class

End Namespace
