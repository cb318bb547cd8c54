using Newtonsoft.Json;

namespace eacDefinitions.state.getEamInfo
{
    /// <summary>
    /// Request for unit info, keyed by serial number and IP address like the state request.
    /// </summary>
    public class EamInfo
    {
        #region Properties

        /// <summary>
        /// EAM Serial Number
        /// </summary>
        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        /// <summary>
        /// EAM IP address
        /// </summary>
        [JsonProperty("ip_address")]
        public string ip_address { get; set; }

        #endregion
    }
}
