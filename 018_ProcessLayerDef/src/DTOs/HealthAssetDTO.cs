/*
 * Describes an asset for health reporting with a preset UUID, a name, an info source, properties
 * and a list of health assessments, both lists starting empty.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class HealthAssetDTO {
        public string UUID = "33d05011-466d-4563-b079-01703e787ae9";
        public TextType shortName = new TextType();
        public InfoSource infoSource = new InfoSource();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<CCOMProperties> properties = new List<CCOMProperties>();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<HealthAssessmentDTO> healthAssessments = new List<HealthAssessmentDTO>();

        /// <summary>
        /// Appends in call order and keeps duplicates; the list must not have been set to null
        /// beforehand.
        /// </summary>
        public void add(HealthAssessmentDTO HA) {
            healthAssessments.Add(HA);
        }
    }
}    
