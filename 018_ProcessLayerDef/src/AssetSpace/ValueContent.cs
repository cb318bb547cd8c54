/*
 * Pairs a value, kept as a string, with the unit type it is measured in.
 */
namespace ProcessLayerDef.AssetSpace
{
    public class ValueContent
    {
        public string Value;
        public UnitType oUnitType;

        public ValueContent() { }
    }
}
