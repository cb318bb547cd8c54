using System.Data;
using ZenroLin;

namespace BelteDor.AssetManager.Repositories
{
    /// <summary>
    /// Provides access to possible stored procedures surrounding Test Setup 
    /// </summary>
    public interface ITestSetupRepository
    {
        /// <summary>
        /// Unchecks whether tests have beene performed for the provided asset selectionIdent.
        /// </summary>
        /// <param name="assetIdent">The asset selection ident.</param>
        /// <param name="techType">Technology type (eg. MCE, Emax etc.)</param>
        /// <param name="sectionType">Machine Section type (eg. Generator etc.)</param>
        /// <returns></returns>
        int TestPerformedCount(SelectionIdentifier assetIdent, BelmemexTechClass techType, BelmemexSectionType sectionType);

        /// <summary>
        /// Gets the testable asset sections.
        /// </summary>
        /// <param name="assetIdent">The asset ident.</param>
        /// <returns></returns>
        DataSet GetTestableAssetSections(SelectionIdentifier assetIdent);
        
        /// <summary>
        /// Gets the test setup dataset for asset.
        /// </summary>
        /// <param name="assetOrgSite">The asset org site.</param>
        /// <param name="assetUUID">The asset uuid.</param>
        /// <returns></returns>
        DataSet GetTestSetupForAsset(string assetOrgSite, string assetUUID);

        /// <summary>
        /// Updates the test setup.
        /// </summary>
        /// <param name="selectionIdent">The selection ident.</param>
        /// <param name="testSetup">The test setup.</param>
        void UpdateTestSetup(SelectionIdentifier selectionIdent, DataSet testSetup);

        /// <summary>
        /// Gets the BELMEMEX te sttypes by asset list.
        /// </summary>
        /// <param name="asset_org_site">The asset_org_site.</param>
        /// <param name="asset_UUID">The asset_ UUID.</param>
        /// <returns></returns>
        DataSet GetBelmeMexTestTypesByAsset(string asset_org_site, string asset_UUID);
    }
}
