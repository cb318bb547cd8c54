Imports System.Array

Namespace belmemex.assetmanager.simplified
''' <summary>
''' Interface contract for the simplified Search Controller.
''' </summary>
Public Interface ISearchController

    ''' <summary>
    ''' Gets a string parameter from the View and uses it to perform a search in every available site using the 
    ''' stored procedure  [q_belmemex_asset_list], and passes the results back to the View.
    ''' </summary>
    ''' <param name="searchString">User input from the View</param>
    ''' <param name="siteCode">Get the specific site_code</param>
    ''' <remarks></remarks> 
    Sub Search(searchString As String, siteCode As String)

    ''' <summary>
    ''' Gets a string parameter from the View and search a Mimosa ID using the SQL over the strings that 
    ''' builds the MIMOSA Asset Identifier string
    ''' </summary>
    ''' <param name="searchString">User input from the View</param>
    ''' <param name="siteCode">Get the specific site_code</param>
    ''' <remarks></remarks>
    Sub SearchByID(searchString As String, siteCode As String)

    ''' <summary>
    ''' Passes all posible sites to the View.
    ''' </summary>
    ''' <returns>List Of SitesInfo to the View</returns>
    ''' <remarks></remarks>
    Function GetSiteList() As List(Of SiteInfo)

    ''' <summary>
    ''' Create an asset from a existing template
    ''' </summary>
    ''' <param name="siteCode">Site where the assets live.</param>
    ''' <param name="assetName">Optional Parameter where we can pass a known name.</param>
    ''' <remarks></remarks>
    Sub CreateAssetFromModel(siteCode As String, Optional assetName As String = "")

    ''' <summary>
    ''' Takes the same parameters as CreateAssetFromModel. An omitted assetName arrives as an empty
    ''' string, not Nothing.
    ''' </summary>
    Sub CreateAsset(siteCode As String, Optional assetName As String = "")


    ''' <summary>
    ''' Based on the type of account the user has in the system, certain buttons need to be enable.
    ''' </summary>
    ''' <remarks></remarks>
    Sub EnableButtonsForAssetSelection()

    ''' <summary>
    ''' Based on the type of account the user has in the system, certain buttons need to be disabled.
    ''' </summary>
    ''' <remarks></remarks>
    Sub DisableButtonsForAssetSelection()

    ''' <summary>
    ''' Has no parameters and no return value, so any outcome must reach the view through the view's
    ''' own methods.
    ''' </summary>
    Sub DisplayAssetCreationOptions()

    ''' <summary>
    ''' Every time a result is selected, the variables are modified with the value of the current selection
    ''' </summary>
    ''' <param name="assetOrgSite">Asset org_site</param>
    ''' <param name="assetUUID">Asset uuid</param>
    ''' <remarks></remarks>
    Sub AssetSelectionChanged(assetOrgSite As String, assetUUID As String)


End Interface
End Namespace
