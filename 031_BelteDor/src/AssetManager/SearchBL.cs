using System;
using System.Collections.Generic;
using BelteDor.AssetManager.Repositories;
using ZenroLin.AssetManager;

namespace BelteDor.AssetManager
{
    /// <summary>
    /// Business Logic for asset searches
    /// </summary>
    public class SearchBL
    {
        /// <summary>
        /// Gets or sets the asset search domain used to perform search actions.
        /// </summary>
        /// <value>
        /// The search domain.
        /// </value>
        public ISearchDomain SearchDomain { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="SearchBL"/> class.
        /// </summary>
        /// <param name="searchDAL">The search data access for asset searchs.</param>
        public SearchBL(ISearchDomain searchDAL)
        {
            // The catch cannot trigger; a null domain fails only on first search.
            try
            {
                this.SearchDomain = searchDAL;

            }
            catch (System.Exception ex)
            {
                System.Console.WriteLine(ex);
            }
        }

        /// <summary>
        /// Searches the site for assets by name.
        /// </summary>
        /// <param name="searchString">The search string.</param>
        /// <param name="siteCode">The site code.</param>
        /// <returns></returns>
        public IList<AssetSearchResult> SearchSiteForAssetsByName(string searchString, string siteCode,int resultLimit=25)
        {

            // resultLimit defaults to 25 here and in the domain interface; keep both in step.
            return SearchDomain.SearchAssetsByNameOnSite(searchString, siteCode,resultLimit);            
        }
    }
}
