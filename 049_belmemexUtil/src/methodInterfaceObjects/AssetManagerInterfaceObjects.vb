Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>What a spread cell dragged onto a report stands for (a test of an asset section).</summary>
    Public Class BelmemexRefType
        Public ObjectType As String = ""
        Public ObjectID As String = ""
        Public ComponentID As String = ""
        Public SiteID As String = ""
        Public AssetUUID As String = ""
        Public SectionID As String = ""
        Public SectionName As String = ""
        Public TestTypeID As String = ""
        Public TestName As String = ""
        Public GMTEvent As String = ""
        Public DisplayEventType As String = ""
    End Class

    ''' <summary>Datasets handed between the asset manager and the MCE/EMAX components (the asset and the global warning limits).</summary>
    Public Class mceEmaxInterfaceObject
        Public asset_dataset As DataSet
        Public global_aa_dataSet As DataSet
    End Class

    ''' <summary>A diagnostic message to compose (component "Messaging").</summary>
    Public Class composeDiagnosticMsg
        Public AssetOrgSite As String = ""
        Public AssetUUID As String = ""
        Public AssetName As String = ""
        Public BelmemexAssetSectionId As String = ""
        Public TestTypeID As String = ""
        Public MsgTypeId As String = ""
    End Class

    ''' <summary>A warning-level change message to compose (component "Messaging").</summary>
    Public Class composeWarningLevelChangeMsg
        Public AssetOrgSite As String = ""
        Public asset_UUID As String = ""
        Public belmemex_as_sect_id As String = ""
        Public msgText As String = ""
    End Class

    ''' <summary>The asset whose fault zones component "Diagnostic" shows.</summary>
    Public Class FaultZonesByAsset
        Public AssetOrgSite As String = ""
        Public AssetUUID As String = ""
        Public AssetName As String = ""
        Public AssetLocation As String = ""
        Public UserAssetTag As String = ""
        Public BelmeMexAssetTypeID As String = ""
        Public as_db_site As String = ""
        Public as_db_id As String = ""
        Public as_Type_Code As String = ""
        Public showreport As Boolean
    End Class

    ''' <summary>The test of an asset's test history another component asks to show.</summary>
    Public Class TestHistoryActiveSelection
        Public AssetOrgSite As String = ""
        Public AssetUUID As String = ""
        Public as_db_site As String = ""
        Public as_db_id As String = ""
        Public as_Type_Code As String = ""
        Public date_time As String = ""
        Public belmemex_as_sect_id As String = ""
        Public belmemex_as_sect_name As String = ""
        Public belmemex_class_name As String = ""
        Public test_name As String = ""
        Public test_type_id As String = ""
        Public techTypeId As String = ""
        Public dataMethodCall As String = ""
    End Class

    ''' <summary>A user warning template that messages are written for (component "Messaging").</summary>
    Public Class userAAMessageInterfaceObject
        Public user_g_aa_id As String = ""
        Public belmemex_as_type_id As String = ""
    End Class

End Namespace
