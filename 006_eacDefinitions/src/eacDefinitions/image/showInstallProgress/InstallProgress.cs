/*
 * Reports install progress as a completion percentage, output text and a message. These are public
 * fields, which Newtonsoft.Json still serializes through their attributes.
 */
using Newtonsoft.Json;

namespace eacDefinitions.image.showInstallProgress
{
    public class InstallProgress
    {
        #region Properties

        [JsonProperty("pct_completed")]
        public int pct_completed;

        [JsonProperty("output")]
        public string output;

        [JsonProperty("message")]
        public Message message;
        #endregion

    }
}
