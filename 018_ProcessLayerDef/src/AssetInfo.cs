using System;
using System.Linq;

namespace ProcessLayerDef
{
    // Object consisting of various types of  asset related info
    public class AssetInfo
    {
        // asset basic info, which tool DB(lcaap)  stores
        private string _AssetName;
        /// <summary>
        /// Every property starts as null and stores whatever it is given, including null or empty
        /// strings, with no checks, so readers must handle missing values themselves.
        /// </summary>
        public string AssetName { get => _AssetName; set => _AssetName = value; }
        private string _AssetLocation;
        public string AssetLocation { get => _AssetLocation; set => _AssetLocation = value; }
        private string _AssetOrgSite;
        public string AssetOrgSite { get => _AssetOrgSite; set => _AssetOrgSite = value; }

        ///  tool Id1:  AS_ID of Asset DB(assetdb)
        private string _AssetId;

        public string AssetId { get => _AssetId; set => _AssetId = value; }

        /// <summary>
        ///  tool Id2: AS_TYPE_ID of Asset DB(assetdb)
        /// </summary>
        private string _AssetTypeId;
        public string AssetTypeId { get => _AssetTypeId; set => _AssetTypeId = value; }

        //copy from AssetDBInfo
        private string _LcAaTmpId;
        public string LcAaTmpId { get => _LcAaTmpId; set => _LcAaTmpId = value; }

        /// <summary>
        ///  tool Id1(Expanded) : DB_ID of TMAT from AS_ID of AssetDB
        /// </summary>

        private string _AsDbId;
        /// <summary>
        /// Nothing here derives this from AssetId or keeps the two in step, so whoever sets AssetId
        /// must also set this and AsDbSite.
        /// </summary>
        public string AsDbId { get => _AsDbId; set => _AsDbId = value; }

        private string _AsDbSite;
        public string AsDbSite { get => _AsDbSite; set => _AsDbSite = value; }

        /// <summary>
        ///  tool Id2(Expanded) : PC_TYPE_CD of TMAT from AS_TYPE_ID of AssetDB
        /// </summary>
        private string _AsTypeCode;
        /// <summary>
        /// This is not computed from AssetTypeId, so the two can disagree unless the caller sets
        /// both.
        /// </summary>
        public string AsTypeCode { get => _AsTypeCode; set => _AsTypeCode = value; }

        // optional tool Id between EAP : USERDEFINEDID
        private string _UserAssetId;
        /// <summary>
        /// This is optional and stays null unless a caller sets it.
        /// </summary>
        public string UserAssetId { get => _UserAssetId; set => _UserAssetId = value; }
    }
}
