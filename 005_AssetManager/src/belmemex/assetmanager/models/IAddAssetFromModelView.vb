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
End Interface
End Namespace
