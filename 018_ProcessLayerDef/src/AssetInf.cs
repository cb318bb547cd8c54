/*
 * Flat, string-only asset description; Diagnostic.AssetInfo has the same fields, spells its id
 * AssetUUID and adds UserAssetTypeId, so copying between them needs mapping.
 */
namespace ProcessLayerDef
{
    public class AssetInf
    {
        public string AssetName { get; set; }
        public string AssetLocation { get; set; }
        public string AssetOrgSite { get; set; }
        public string AssetUUId { get; set; }
        public string AssetTypeId { get; set; }
        public string LcAaTmpId { get; set; }
        public string AsDbId { get; set; }
        public string AsDbSite { get; set; }
        public string AsTypeCode { get; set; }
        public string UserAssetId { get; set; }
    }
}
