using Newtonsoft.Json;

namespace eacDefinitions.image.processImageUpload
{
    /// <summary>
    /// Used when getting Image upload
    /// </summary>
    public class getUploadedImageBlock
    {
    }

    /// <summary>
    /// Upload request naming the target unit, the image path and the image version string.
    /// </summary>
    public class EamImage
    {
        #region Properties

        /// <summary>
        /// EAM serial number
        /// </summary>
        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        /// <summary>
        /// Image path
        /// </summary>
        [JsonProperty("image_path")]
        public string image_path { get; set; }

        /// <summary>
        /// Image version
        /// </summary>
        [JsonProperty("version")]
        public string version { get; set; }
        #endregion
    }
}
