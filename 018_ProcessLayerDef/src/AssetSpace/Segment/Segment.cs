/*
 * Plain holder for a segment: a Guid UUID, plus site, a second UUID kept as a string, tag and
 * order as text.
 */
using System;

namespace ProcessLayerDef.AssetSpace.Segment
{
    public class Segment
    {
        public Guid UUID;
        public string SegmentSite;
        public string SegmentUUID;
        public string Tag;
        public string Order;

        public Segment() { }
    }
}
