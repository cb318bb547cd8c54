/*
 * Holds one asset attribute as plain public fields: identity, tags, decimal and order text, a type
 * reference and its value content.
 */
using System;

namespace ProcessLayerDef.AssetSpace
{
    public class AssetAttribute
    {
        public Guid UUID;
        public string Tag;
        public string ShortTag;
        public string Decimal;
        public string Order;
        public PDMAASNCType oPDMAASNCType;
        public ValueContent oValueContent;

        public AssetAttribute() { }
    }
}
