/*
 * Plain holder for an asset type: a Guid UUID plus database site, database ID and type code as
 * strings.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class AssetType
    {
        public Guid UUID;
        public string AssetDBSite;
        public string AssetDBID;
        public string AssetTypeCode;

        public AssetType() { }
    }
}
