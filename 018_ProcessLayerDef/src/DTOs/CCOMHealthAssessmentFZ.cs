/*
 * Fault-zone health assessment whose time is reached as assessment.assessed.dateTime, a string;
 * every nested part starts constructed.
 */
using Newtonsoft.Json;

namespace ProcessLayerDef.DTOs
{
    public class CCOMHealthAssessmentFZ
    {
        public string UUID = "";
        public TextType shortName = new TextType();
        public string healthLevelPrecise = "";
        public InfoSource infoSource = new InfoSource();
        public CCOMAssessmentTimeFZ assessment = new CCOMAssessmentTimeFZ();
        public HealthLevelType healthLevelType = new HealthLevelType();
    }
}
