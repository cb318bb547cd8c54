using System.Collections.Generic;
using ZenroLin.AssetManager;

namespace BelteDor.AssetManager.Repositories
{
    /// <summary>
    /// BLL-Repository interface contract to search assets using various properties
    /// </summary>
    public interface ISearchDomain
    {
        /// <summary>
        /// Searches for assets which have the searchQuery in their names.
        /// </summary>
        /// <remarks>Searches only the site in the SiteInfo object.</remarks>
        /// <param name="searchQuery">The query such as a partial asset name.</param>
        /// <param name="siteCode">The site code to search.</param>
        /// <returns>List of AssetSearchResult objects which correspond to the search query.</returns>
        IList<AssetSearchResult> SearchAssetsByNameOnSite(string searchQuery, string siteCode,int resultLimit = 25);
    }
}
