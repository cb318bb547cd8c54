Namespace belmemex.util.methodInterfaceObjects

    ''' <summary>"FaultZonesByAsset": the fault zones of an asset, shown as a report (showreport) or returned as a dataset.</summary>
    Public Class FaultZonesByAsset
        Public showreport As Boolean
        Public AssetUUID As String = ""
        Public AssetOrgSite As String = ""
        Public BelmeMexAssetTypeID As String = ""
        Public AssetName As String = ""
        Public AssetLocation As String = ""
        Public as_db_site As String = ""
        Public as_db_id As String = ""
        Public as_Type_Code As String = ""
        Public UserAssetTag As String = ""
    End Class

End Namespace
