using System.Data;
using System.Linq;
using BelteDor.AssetManager.Repositories;
using ZenroLin;
using ZenroLin.AssetManager;

namespace BelteDor.AssetManager
{
    /// <summary>
    /// Asset lookups delegated straight to the asset info repository.
    /// </summary>
    public class AssetInfoBL
    {
        public IAssetInfoRepository AssetManagerRepository;

        public AssetInfoBL(IAssetInfoRepository assetManagerRepository)
        {
            // Assignment cannot throw, so a null repository is only found on first use.
            try
            {
                this.AssetManagerRepository = assetManagerRepository;
            }
            catch (System.Exception ex)
            {
                System.Console.WriteLine(ex);
            }
        }

        public DataSet getBelmeMexSectionsByAssetList(string asset_org_site, string asset_UUID)
        {
            return AssetManagerRepository.getBelmeMexSectionsByAssetList(asset_org_site, asset_UUID);
        }

        public DataSet getBelmeMexTestTypesBySectionList(string belmemex_as_sect_id)
        {
            return AssetManagerRepository.getBelmeMexTestTypesBySectionList(belmemex_as_sect_id);
        }

        /// <summary>
        /// BL method to retrieve information about a specific asset.
        /// </summary>
        /// <param name="selection">The selection meta</param>
        /// <returns>A representation of the asset.</returns>
        public Asset GetAssetInfo(SelectionIdentifier selection)
        {
            var dataset = this.AssetManagerRepository.GetAssetInfo(selection);

            // Expects at least one row in the "asset" table; an empty result throws
            // IndexOutOfRangeException.
            var dataRow = dataset.Tables["asset"].Select()[0];
            var asset = new Asset(dataRow);

            return asset;
        }

        /// <summary>
        /// Gets the BELMEMEX asset summary list.
        /// </summary>
        /// <param name="selection">The selection.</param>
        /// <returns></returns>
        public DataSet GetBelmemexAssetSummaryList(SelectionIdentifier selection)
        {
            return AssetManagerRepository.GetBelmemexAssetSummaryList(selection);
        }

        /// <summary>
        /// Gets the BELMEMEX asset tech summary list.
        /// </summary>
        /// <param name="selection">The selection.</param>
        /// <param name="forAllTests">if set to <c>true</c> [for all tests].</param>
        /// <returns></returns>
        public DataSet GetBelmemexAssetTechSummaryList(SelectionIdentifier selection, bool forAllTests)
        {
            // forAllTests is passed through to the repository.
            return AssetManagerRepository.GetBelmemexTechSummaryByAssetList(selection, forAllTests);
        }
    }
}
