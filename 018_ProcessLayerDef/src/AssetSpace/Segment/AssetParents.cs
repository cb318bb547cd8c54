/*
 * Bundles an asset, its parent segments and the API message returned with them.
 */
namespace ProcessLayerDef.AssetSpace.Segment
{
    public class AssetParents
    {
        public Asset oAsset;
        public Parents oParents;
        public APIMessage oMessage;

        public AssetParents() { }
    }
}
