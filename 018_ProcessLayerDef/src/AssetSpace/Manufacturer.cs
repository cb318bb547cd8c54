/*
 * Plain holder for a manufacturer's Guid UUID, ID, trade name and tag.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class Manufacturer
    {
        public Guid UUID;
        public string ManuID;
        public string ManufTradeName;
        public string Tag;

        public Manufacturer() { }
    }
}
