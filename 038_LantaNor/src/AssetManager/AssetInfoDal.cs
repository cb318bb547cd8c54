/*
 * Repository methods for asset data, each passing its arguments to the shared IPdL captured at
 * construction and returning the DataSet it gives back. SelectionIdentifier arguments are split
 * into AssetOrgSite and AssetUUID before the call. The two section and test-type lookups wrap the
 * call in a catch that rethrows unchanged, so every failure reaches the caller as thrown.
 */
using BelteDor.AssetManager.Repositories;
using ZenroLin;
using belmemex.util.selection;
using System;
using System.Data;


namespace LantaNor.AssetManager
{
	public class AssetInfoDal : IAssetInfoRepository
    {
        public IPdL PdO { get; set; }
        /// <summary>
        /// Copies ReferenceHolder.Pdl once, so ReferenceHolder.InitializePdo must run before this
        /// object is built; replacing the holder's value later does not reach an existing instance.
        /// </summary>
        public AssetInfoDal()
        {
            PdO = ReferenceHolder.Pdl ;
        }

        public DataSet getBelmeMexSectionsByAssetList(string asset_org_site, string asset_UUID)
        {
            try
            {
                return PdO.getBelmeMexSectionsByAssetList(asset_org_site, asset_UUID);
            }
            catch(Exception)
            {
                throw;
            }
        }

        public DataSet getBelmeMexTestTypesBySectionList(string belmemex_as_sect_id)
        {
            try
            {
                return PdO.getBelmeMexTestTypesBySectionList(belmemex_as_sect_id);
            }
            catch (Exception)
            {
                throw;
            }
        }


   
        public DataSet GetAssetInfo(SelectionIdentifier selection)
        {
            return PdO.getAssetsList(selection.AssetOrgSite, selection.AssetUUID.ToString());
        }


        public DataSet GetBelmemexAssetSummaryList(SelectionIdentifier selection)
        {
            return PdO.getBelmemexAssetSummaryList(selection.AssetOrgSite, selection.AssetUUID.ToString());
        }


        public DataSet GetBelmemexTechSummaryByAssetList(SelectionIdentifier selection, bool forAllTests)
        {
            return PdO.getBelmeMexTechSummaryByAssetList(selection.AssetUUID, forAllTests);
        }
    }
}
