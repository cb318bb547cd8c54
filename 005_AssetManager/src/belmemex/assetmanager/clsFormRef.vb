' Keeps one Shared slot per form kind so code anywhere can reach the instance last stored there.
' Each slot is overwritten whenever code assigns a new instance. EACTestHistory, for example,
' replaces TestHistory or EACTestHistory each time it opens a history form, so a slot refers only
' to the latest form of that kind, not to every open one.
Namespace belmemex.assetmanager
Public Class clsFormRef

    Public Shared AssetSummary As FormAssetSummary
    Public Shared SiteCondition As FormSiteCondition
    Public Shared TestHistory As FormTestHistory
    Public Shared EACTestHistory As FormEACTestHistory
    Public Shared NamePlate As FormNamePlateChild
    Public Shared AssetAA As FormAssetAA
    Public Shared ModelAA As FormModelAA
    ''' <summary>
    ''' TestSelection, FormWatchList and FormAddAssetFromModel have no specific type, so each
    ''' accepts any object.
    ''' </summary>
    Public Shared TestSelection
    Public Shared Search As FormSearch
    Public Shared FormSiteNavigator As FormSiteNavigator
    Public Shared AdvancedSearch As FormAdvancedSearch
    Public Shared ManageTemplates As FormManageTemplates
    Public Shared FormWatchList
    Public Shared FormModelManager As FormManageModels
    Public Shared FormAddModel As FormAddModel
    Public Shared FormAddAsset As FormAddAsset
    Public Shared FormMoveAsset As FormMoveAsset
    Public Shared FormRemoveAsset As FormRemoveAsset
    Public Shared FormAddSegment As FormAddSegment
    Public Shared FormRemoveSegment As FormRemoveSegment
    Public Shared FormMoveSegment As FormMoveSegment
    Public Shared FormAssetHealth As FormAssetHealth
    Public Shared FormMergeAssets As FormMergeAssets
    Public Shared FormWatchListTemplate As FormWatchListTemplate
    Public Shared FormAdvancedSearchResults As FormAdvancedSearchResults
    ''' <summary>
    ''' FormModelNamePlate has the same type as FormAddModel but is a separate slot, so the two can
    ''' refer to different instances.
    ''' </summary>
    Public Shared FormModelNamePlate As FormAddModel
    Public Shared FormEACSiteManager As FormEACSiteManager
    Public Shared FormAddAssetFromModel As Object
    Public Shared SimpleSearchController As simplified.SimpleSearchController
End Class
End Namespace
