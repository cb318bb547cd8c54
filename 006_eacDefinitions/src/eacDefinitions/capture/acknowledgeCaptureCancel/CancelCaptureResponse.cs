/*
 * Response body for a capture cancel acknowledgement, carrying only the JSON "message" object.
 */
using Newtonsoft.Json;

namespace eacDefinitions.capture.acknowledgeCaptureCancel
{
    public class CancelCaptureResponse
    {
        #region Properties

        [JsonProperty("message")]
        public Message message { get; set; }
        #endregion
    }
}
