Imports belmemex.util

Namespace belmemex.assetmanager.models
Public Interface IAddAssetFromModelView
    ''' <summary>
    ''' Receives only the models of one asset type, already sorted by user_tag_ident.
    ''' </summary>
    Sub PopulateModelList(model_list As Generic.List(Of GuiItem))
    Sub UpdateAssetLocation(location As String)
    Sub BringToForeground()
    Sub Show()
    ''' <summary>Sets the window up with its controller, the asset types to choose from and the new asset's creation details.</summary>
    Sub FormInitialize(ByRef model_controller As ControllerAddAssetFromModel, asset_types_list As List(Of GuiItem), asset_creation_info As AssetCreationInformation)
End Interface
End Namespace
