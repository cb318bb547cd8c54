/*
 * Shapes a JSON reply: the root wraps one AssetHealthAssessmentDTO under the key
 * getAssetAssessments, and that object holds parameters, an asset list and a status block, each
 * created at construction so callers can fill them directly.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace ProcessLayerDef.DTOs
{
    public class AssetHealthAssessmentDTO
    {
        public Param parameter = new Param();
        public CCOMData CCOMData = new CCOMData();
        public CCOMAPIMessage APIMessage = new CCOMAPIMessage();
    }

    public class AssetHealthAssessmentRootDTO
    {
        public AssetHealthAssessmentDTO getAssetAssessments;
        public AssetHealthAssessmentRootDTO()
        {
            getAssetAssessments = new AssetHealthAssessmentDTO();
        }
    }

    public class CCOMData
    {
        /// <summary>
        /// Null is left out when writing; when reading, a JSON null keeps the existing empty list.
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<HealthAssetDTO> assets = new List<HealthAssetDTO>();
        public void add(HealthAssetDTO HA)
        {
            this.assets.Add(HA);
        }
    }
}
