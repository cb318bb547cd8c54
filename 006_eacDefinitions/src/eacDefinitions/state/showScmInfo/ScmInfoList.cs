/*
 * Response listing SCM info entries under the JSON key "ScmInfo", plus a message. The list stays
 * null if that key is absent.
 */
using System.Collections.Generic;
using Newtonsoft.Json;

namespace eacDefinitions.state.showScmInfo
{
    public class ScmInfoList
    {
        #region Properties

        [JsonProperty("ScmInfo")]
        public List<ScmInfo> ScmInfo { get; set; }

        [JsonProperty("message")]
        public Message message { get; set; }

        #endregion
    }
}
