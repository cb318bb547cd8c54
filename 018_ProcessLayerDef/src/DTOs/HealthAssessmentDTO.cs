/*
 * Describes a health assessment for JSON with a type name field, a preset UUID, a name, a source,
 * created and assessed times, a precise health level and a health level type.
 * HealthAssessmentRootDTO wraps one under the key healthAssessment. Both times start allocated, so
 * they are written unless set to null.
 */
using Newtonsoft.Json;
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class HealthAssessmentDTO {
        public string NornevioDeclaredTypeName8  = "HealthAssessment";
        public string UUID  = "64922b24-5fcf-91f3-2488-7f1c38739355";
        public TextType shortName = new TextType();
        public InfoSource infoSource = new InfoSource();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMDateTime created = new CCOMDateTime();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMDateTime assessed = new CCOMDateTime();
        public NumericType healthLevelPrecise = new NumericType();
        public HealthLevelType healthLevelType = new HealthLevelType();

        public HealthAssessmentDTO() {}
    }

    public class HealthAssessmentRootDTO{
        public HealthAssessmentDTO healthAssessment = new HealthAssessmentDTO(); 

        public HealthAssessmentRootDTO(){}
    }
}
