/*
 * Response body acknowledging a capture data clear, holding just the JSON "message" object.
 */
using Newtonsoft.Json;

namespace eacDefinitions.capture.acknowledgeCaptureClear
{
    public class ClearCaptureDataResponse
    {
        #region Properties

        [JsonProperty("message")]
        public Message message { get; set; }
        #endregion
    }
}
