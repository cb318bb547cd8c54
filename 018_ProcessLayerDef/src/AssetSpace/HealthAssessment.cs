/*
 * Pairs a health level with the time of its last severity rank change, kept as a string.
 */
namespace ProcessLayerDef.AssetSpace
{
    public class HealthAssessment
    {
        public HealthLevelType oHealthLevelType;
        public string gmtLastSevRankChange;

        public HealthAssessment() { }
    }
}
