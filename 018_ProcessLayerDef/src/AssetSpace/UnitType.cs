/*
 * Plain holder for a unit's Guid UUID and two tag strings.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class UnitType
    {
        public Guid UUID;
        public string Tag;
        public string BELMEMEXTag;

        public UnitType() { }
    }
}
