/*
 * Plain holder for an asset class: a Guid UUID, plus class ID, tag and a count, all kept as text.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class AssetClass
    {
        public Guid UUID;
        public string ClassID;
        public string Tag;
        public string Count;

        public AssetClass() { }
    }
}
