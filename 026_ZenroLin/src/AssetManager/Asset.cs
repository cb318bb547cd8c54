/*
 * Builds an asset record from one query result row, copying the named columns into properties and
 * keeping the row itself in AssetRow. The parameterless constructor leaves every property at its
 * default, for callers that fill them by hand. AssetDbSite and AsDbId are never set from the row.
 */
using System;
using System.Data;

using belmemex.util;


namespace ZenroLin.AssetManager
{
    public class Asset
    {
        public string AssetUUID { get; set; }
        public string AssetOrgSite { get; set; }
        public string UserTagIdent { get; set; }       
        public BelmemexAssetType AssetType { get; set; }
		public int HealthLevelID { get; set; }
        public string AssetDbSite { get; set; }
        public int AsDbId { get; set; }
        public String AssetTypeName { get; set; }
        public String ManufacturerName { get; set; }
		public String LcUserAsTag { get; set; }
		public DataRow AssetRow { get; set; }

        public Asset()
        {
        }

        public Asset(DataRow row)
        {
			this.AssetRow = row;
            // The direct casts here and on the org site, type id and health level columns throw
            // InvalidCastException when the column holds DBNull, while the ToString reads give an
            // empty string instead.
            this.UserTagIdent = (string)row["user_tag_ident"];
            this.AssetUUID = row["asset_UUID"].ToString();
            this.AssetOrgSite = (string)row["asset_org_site"];
            this.AssetType = (BelmemexAssetType)row["belmemex_as_type_id"];
			this.HealthLevelID = (int)row["lc_health_level_id"];
            this.AssetTypeName = row["belmemex_as_type_name"].ToString();
            this.ManufacturerName = row["manuf_trade_name"].ToString();
			this.LcUserAsTag = row["lc_user_as_tag"].ToString();
        }
    }
}
