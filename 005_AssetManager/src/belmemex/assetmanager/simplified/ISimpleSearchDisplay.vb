Imports Microsoft.VisualBasic.Logging
Imports System.Windows.Forms

Namespace belmemex.assetmanager.simplified
''' <summary>
''' Interface contract for simplified Search View.
''' </summary>
Public Interface ISimpleSearchDisplay

    ''' <summary>
    ''' Makes the window visible to the user.
    ''' </summary>
    ''' <remarks></remarks>
    Sub Display()

    ''' <summary>
    ''' The interface needs the controller's reference in order to pass it all of the incoming user actions. 
    ''' </summary>
    ''' <param name="controller"></param>
    ''' <remarks></remarks>
    Sub SetController(ByRef controller As ISearchController)

    ''' <summary>
    ''' Requires data to be supplied by controller before the view is able to populate its UI.
    ''' </summary>
    ''' <param name="siteList"></param>
    ''' <remarks></remarks>
    Sub SetupSites(siteList As Generic.List(Of SiteInfo))

    ''' <summary>
    ''' Preferences (System and user defined) are pass by the controller to View.
    ''' </summary>
    ''' <param name="systemPreferences">Dataset containing system-wise preferences</param>
    ''' <param name="agentPreferences">Dataset containing User/Agent-wise preferences</param>
    ''' <remarks>This approach allows the View to have no reference to any business logic at any given point.</remarks>
    Sub SetPreferences(ByRef systemPreferences As SystemPreferencesDS.StationTesterRow, ByRef agentPreferences As AgentPreferences.SearchOptionsRow)

    ''' <summary>
    ''' Asset from Templage and Asset creation are an administrative task which only a few users can perform.
    ''' The controller determines the type of accounts which can perform this task. This method will enable or disable the buttons to create assets.
    ''' </summary>
    ''' <param name="assetFromModel">True will disable the button to create asset from template. False will enable it.</param>
    ''' <param name="singleAsset">True will disable the botton thta creates an asset. False will enable it.</param>
    ''' <remarks></remarks>
    Sub DisableAssetCreation(addAssetFromModel As Boolean, addSingleAsset As Boolean)

    ''' <summary>
    ''' Asset from Templage and Asset creation are an administrative task which only a few users can perform.
    ''' The controller determines the type of accounts which can perform this task and enables the view if the 
    ''' account if permitted to do so.
    ''' </summary>
    ''' <remarks></remarks>
    Sub EnableAssetCreation(addAssetFromModel As Boolean, addSingleAsset As Boolean)

    ''' <summary>
    ''' Whenever a search is performed and an Asset from the given Resulsts gets selected, the UI displays the 
    ''' name of the asset just above the buttons.
    ''' </summary>
    ''' <param name="assetName">Name of the selected asset.</param>
    ''' <remarks></remarks>
    Sub SetActiveAsset(assetName As String, assetUUID As String)


    ''' <summary>
    ''' Each time an Asset is selected, the system needs to calculate and display its Criticality code and Condition.
    ''' <param name="nameplatePanel">Reference to the Panel where dynamically created controls will live.</param>
    ''' <param name="severityName">Used for both Tooltips and Labels.</param>
    ''' <param name="color">Used as background color for Labels.</param>
    ''' <remarks></remarks>
    Sub DisplayNameplateAndConditionCode(nameplatePanel As Panel, severityName As String, color As Drawing.Color)

    ''' <summary>
    ''' Display the results after a search
    ''' </summary>
    ''' <param name="resultsList">List of results</param>
    ''' <remarks></remarks>
    Sub DisplaySearchResults(resultsList As List(Of SearchResultObject))

End Interface

''' <summary>
''' One row of search output handed to DisplaySearchResults. AssetOrgSite and AssetUUID are the same
''' pair that ISearchController.AssetSelectionChanged takes, so a selected result can be passed on
''' as it is. Dim fields in a structure are public.
''' </summary>
Public Structure SearchResultObject

    ''' <summary>
    ''' Uses the same user_tag_ident naming that the controller reads from model and segment rows.
    ''' </summary>
    Dim UserTagIdent As String
    Dim AssetOrgSite As String
    Dim AssetUUID As String
End Structure

End Namespace
