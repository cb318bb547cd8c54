/*
 * Bundles a segment, its parent segments and the API message returned with them.
 */
namespace ProcessLayerDef.AssetSpace.Segment
{
    public class SegmentParents
    {
        public Segment oSegment;
        public Parents oParents;
        public APIMessage oMessage;

        public SegmentParents() { }
    }
}
