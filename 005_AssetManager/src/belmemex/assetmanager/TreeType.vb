' Enums for the form hosting a tree and for a node's kind.
Namespace belmemex.assetmanager
Public Enum tree_form_type
    none
    frmAssetManagerChild
    frmSiteNavigator
    frmTreeListView
End Enum

Public Enum node_type
        site
        segment
        asset
End Enum
End Namespace
