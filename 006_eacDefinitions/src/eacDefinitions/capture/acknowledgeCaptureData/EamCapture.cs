/*
 * Acknowledgement for capture data that echoes the EAM serial number, test type and capture
 * duration alongside a message. Newtonsoft.Json maps each property to the snake_case key named in
 * its attribute. The duration is a double, so fractional values are kept, and an absent key leaves
 * it at 0.
 */
using Newtonsoft.Json;

namespace eacDefinitions.capture.acknowledgeCaptureData
{
    public class EamCapture
    {
        #region Properties

        /// <summary>
        /// EAM serial number
        /// </summary>
        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        /// <summary>
        /// Duration time
        /// </summary>
        [JsonProperty("capture_duration")]
        public double capture_duration { get; set; }

        /// <summary>
        /// Test type
        /// </summary>
        [JsonProperty("test_type_id")]
        public string test_type_id { get; set; }

        [JsonProperty("message")]
        public Message message { get; set; }
        #endregion
    }
}
