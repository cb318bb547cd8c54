/*
 * Acknowledgement returned after an SCM info update, holding only the JSON "message" object.
 */
using Newtonsoft.Json;

namespace eacDefinitions.state.acknowledgeUpdateScmInfo
{
    public class UpdateSCMInfoResponse
    {
        #region Properties

        [JsonProperty("message")]
        public Message message { get; set; }

        #endregion
    }
}
