/*
 * Acknowledgement returned after an EAM info update, holding only the JSON "message" object.
 */
using Newtonsoft.Json;

namespace eacDefinitions.state.acknowledgeUpdateEamInfo
{
    public class UpdateEAMInfoResponse
    {
        #region Properties

        [JsonProperty("message")]
        public Message message { get; set; }

        #endregion
    }
}
