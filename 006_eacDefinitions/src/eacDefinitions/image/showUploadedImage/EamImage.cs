/*
 * Holds an AvailableImage and a message as public fields for the uploaded-image response.
 */
using Newtonsoft.Json;

namespace eacDefinitions.image.showUploadedImage
{
    public class EamImage
    {
        #region Properties

        [JsonProperty("availableImage")]
        public AvailableImage availableImage;


        [JsonProperty("message")]
        public Message message;
        #endregion

    }
}
