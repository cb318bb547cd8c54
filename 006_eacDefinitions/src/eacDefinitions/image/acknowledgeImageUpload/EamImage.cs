/*
 * Acknowledges an image upload by returning the EAM serial number together with a message. Each
 * property maps to the JSON key named in its attribute.
 */
using Newtonsoft.Json;

namespace eacDefinitions.image.acknowledgeImageUpload
{
    public class EamImage
    {
        #region Properties

        /// <summary>
        /// EAM serial number
        /// </summary>
        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        [JsonProperty("message")]
        public Message message { get; set; }
        #endregion
    }
}
