/*
 * Wraps a list of segments; the list stays null until a caller assigns one.
 */
using System.Collections.Generic;

namespace ProcessLayerDef.AssetSpace.Segment
{
    public class Parents
    {
        public List<Segment> SegmentList;

        public Parents() { }
    }
}
