/*
 * Combines EAM info, image info, last installation info and a message into one response. Each part
 * is nested under its own camelCase JSON key.
 */
using Newtonsoft.Json;

namespace eacDefinitions.state.showEamInfo
{
    public class EamInfo
    {
        #region Properties

        [JsonProperty("eamInfo")]
        public EAMInfoBlock eamInfo { get; set; }

        [JsonProperty("imageInfo")]
        public ImageInfo imageInfo { get; set; }

        [JsonProperty("lastInstallationInfo")]
        public LastInstallationInfo lastInstallationInfo { get; set; }

        [JsonProperty("message")]
        public Message message { get; set; }

        #endregion
    }
}
