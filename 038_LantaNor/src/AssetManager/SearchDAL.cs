/*
 * Answers the interface's asset-name search on a site by calling the PdO object, taken from
 * ReferenceHolder, and copying each row of the first returned table into an AssetSearchResult.
 */
using System.Collections.Generic;
using System.Data;

using BelteDor.AssetManager.Repositories;
using ZenroLin;
using ZenroLin.AssetManager;

using belmemex.util;

namespace LantaNor.AssetManager {
    public class SearchDAL : ISearchDomain {
        public IPdL PdO { get; set; }

        public SearchDAL() {
            PdO = ReferenceHolder.Pdl;
        }

        IList<AssetSearchResult> ISearchDomain.SearchAssetsByNameOnSite(string searchQuery, string siteCode, int resultLimit) {
            DataSet dataResult = PdO.getSiteAssetandSegmentByLikeName(searchQuery, siteCode, resultLimit);
            IList<AssetSearchResult> searchResult = new List<AssetSearchResult>();

            // A null DataSet yields an empty list rather than null, so callers can iterate the
            // result without checking.
            if (dataResult != null) {
                foreach (DataRow row in dataResult.Tables[0].Select()) {
                    var result = new AssetSearchResult();
                    // Each cast assumes the column holds a string; a DBNull value makes the cast
                    // throw, and nothing here catches it.
                    result.AssetOrgSite = (string)row["entity_site"];
                    result.AssetUUID = (string)row["entity_id"];
                    result.Name = (string)row["user_tag_ident"];
                    result.SiteCode = (string)row["parent_site"];
                    result.ParentSite = (string)row["parent_site"];
                    result.ParentId = (string)row["parent_id"];
                    searchResult.Add(result);
                }
            }
            return searchResult;
        }
    }
}
