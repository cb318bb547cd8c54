Namespace TagLoader
''' <summary>
''' Filled by FaultZoneTagLoader. Value and BelmemexMlocBaseTypeId are always set; every other field
''' stays Nothing when the source row's Tag is null.
''' </summary>
Public Class FaultZoneTag

    'Container Tag Info
    Public AssetOrgSite As String 'asset_org_site
    'Location Tag Info
    Public AsDbSite As String 'as_db_site
    Public AsDbId As String 'as_db_id
    Public AsTypeCode As String 'as_type_code
    Public AssetName As String 'asset_name
    Public BelmemexTechClassId As String 'belmemex_tech_class_id
    Public TestTypeId As String 'test_type_id
    Public BelmemexAsSectId As String 'belmemex_as_sect_id
    Public BelmemexAsSectName As String 'belmemex_as_sect_name
    Public BelmemexClassName As String 'belmemex_class_name
    Public TestName As String 'test_name
    Public MaxOfGmtEvent As String 'MaxOfgmt_event
    Public Value As String
    Public BelmemexMlocBaseTypeId As String
    Public TestTypeLabel As String
    Public AssetUUID As String

End Class
End Namespace
