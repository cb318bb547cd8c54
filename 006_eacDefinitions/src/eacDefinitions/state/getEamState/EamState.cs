using Newtonsoft.Json;

namespace eacDefinitions.state.getEamState
{
    /// <summary>
    /// Request identifying a unit by serial number and IP address.
    /// </summary>
    public class EamState
    {
        #region Properties

        /// <summary>
        /// EAM serial number
        /// </summary>
        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        /// <summary>
        /// IP address of EAM
        /// </summary>
        [JsonProperty("ip_address")]
        public string ip_address { get; set; }

        #endregion
    }
}
