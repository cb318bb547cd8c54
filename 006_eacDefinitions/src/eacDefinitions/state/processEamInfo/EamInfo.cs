/*
 * Wraps one EAMInfoBlock under the JSON key "eamInfo" for processing.
 */
using Newtonsoft.Json;

namespace eacDefinitions.state.processEamInfo
{
    public class EamInfo
    {
        #region Properties

        [JsonProperty("eamInfo")]
        public EAMInfoBlock eamInfo { get; set; }


        #endregion
    }
}
