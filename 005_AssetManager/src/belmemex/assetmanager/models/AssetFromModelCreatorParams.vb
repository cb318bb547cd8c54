' All-string inputs for creating an asset from a model: asset and model ids, sites and name.
Namespace belmemex.assetmanager.models
Public Structure AssetFromModelCreatorParams
    Dim as_db_site As String
    Dim as_db_id As String
    Dim as_type_code As String
    Dim model_id As String
    Dim model_db_id As String
    Dim model_db_site As String
    Dim asset_name As String
End Structure
End Namespace
