/*
 * Plain holder for a health level: a Guid UUID, plus tag, health scale and color code as strings.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class HealthLevelType
    {
        public Guid UUID;
        public string BELMEMEXTag;
        public string HealthScale;
        public string ColorCode;

        public HealthLevelType() { }
    }
}
