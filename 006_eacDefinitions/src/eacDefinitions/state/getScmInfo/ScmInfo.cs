/*
 * Request shape that identifies an EAM by serial number and IP address when SCM info is fetched.
 */
using Newtonsoft.Json;

namespace eacDefinitions.state.getScmInfo
{
    public class ScmInfo
    {
        #region Properties

        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        [JsonProperty("ip_address")]
        public string ip_address { get; set; }

        #endregion
    }
}
