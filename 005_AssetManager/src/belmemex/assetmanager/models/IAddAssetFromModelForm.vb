' Contract for a window that exposes the name, type, model, creator, date and location controls,
' toggles the model nameplate action, and is given its AddAssetFromModelView at initialization.
Imports System.Windows.Forms

Namespace belmemex.assetmanager.models
Public Interface IAddAssetFromModelForm
    Property AssetNameTextbox As TextBox
    Property AssetTypesComboBox As ComboBox
    Property ModelTypesComboBox As ComboBox
    Property CreatedByUserTextbox As TextBox
    Property DateCreatedTextbox As TextBox
    Property AssetLocationTextbox As TextBox
    Sub DisableViewModelNameplate()
    Sub EnableViewModelNameplate()
    Sub FormInitialize(ByRef view As AddAssetFromModelView)
    Sub BringToForeground()
    Sub Show()
    Sub Close()
End Interface
End Namespace
