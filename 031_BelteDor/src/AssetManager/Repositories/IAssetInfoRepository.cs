using System.Data;
using ZenroLin;

namespace BelteDor.AssetManager.Repositories
{
    /// <summary>
    /// Asset lookups return raw DataSets; callers expect table names such as "asset".
    /// </summary>
    public interface IAssetInfoRepository
    {
        /// <summary>
        /// Gets the BELMEMEX as sections by asset list.
        /// </summary>
        /// <param name="asset_org_site">The asset_org_site.</param>
        /// <param name="asset_UUID">The asset_ UUID.</param>
        /// <returns></returns>
        DataSet getBelmeMexSectionsByAssetList(string asset_org_site, string asset_UUID);

        /// <summary>
        /// Gets the BELMEMEX test types by section list.
        /// </summary>
        /// <param name="belmemex_as_sect_id">The belmemex_as_sect_id.</param>
        /// <returns></returns>
        DataSet getBelmeMexTestTypesBySectionList(string belmemex_as_sect_id);

        /// <summary>
        /// Gets the asset information set.
        /// </summary>
        /// <param name="selection">The selection.</param>
        /// <returns></returns>
        DataSet GetAssetInfo(SelectionIdentifier selection);

        /// <summary>
        /// Gets the BELMEMEX asset summary list.
        /// </summary>
        /// <param name="selection">The selection.</param>
        /// <returns></returns>
        DataSet GetBelmemexAssetSummaryList(SelectionIdentifier selection);
        
        /// <summary>
        /// Gets the BELMEMEX tech summary by asset list.
        /// </summary>
        /// <param name="selection">The selection.</param>
        /// <param name="forAllTests">if set to <c>true</c> [for all tests].</param>
        /// <returns></returns>
        DataSet GetBelmemexTechSummaryByAssetList(SelectionIdentifier selection, bool forAllTests);
        
    }
}
