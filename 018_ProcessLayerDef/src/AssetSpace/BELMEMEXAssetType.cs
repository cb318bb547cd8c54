/*
 * Plain holder pairing a Guid UUID with a type ID and a tag, both strings.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class BELMEMEXAssetType
    {
        public Guid UUID;
        public string BELMEMEXAssetTypeID;
        public string Tag;
        
        public BELMEMEXAssetType() { }
    }
}
