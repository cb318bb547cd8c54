/*
 * Holds one condition bucket for display: tag, health scale, count and color code as text, plus a
 * numeric percent.
 */
namespace ProcessLayerDef.AssetSpace.Conditions
{
    public class AssetCondition
    {
        public string Tag;
        public string HealthScale;
        public string Count;
        public string colorCode;
        public double percent;

        public AssetCondition() { }
    }
}
