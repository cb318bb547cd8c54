/*
 * Bundles an asset with the API message returned alongside it.
 */
namespace ProcessLayerDef.AssetSpace.Nameplate
{
    public class AssetNameplateSummary
    {
        public Asset oAsset;
        public APIMessage oMessage;

        public AssetNameplateSummary() { }
    }
}
