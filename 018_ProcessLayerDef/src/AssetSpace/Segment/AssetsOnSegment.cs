/*
 * Bundles a segment with the list of assets on it and the API message for the call; the list
 * starts null.
 */
using System.Collections.Generic;

namespace ProcessLayerDef.AssetSpace.Segment
{
    public class AssetsOnSegment
    {
        public Segment oSegment;
        public List<Asset> oAssetList;
        public APIMessage oMessage;

        public AssetsOnSegment() { }
    }
}
