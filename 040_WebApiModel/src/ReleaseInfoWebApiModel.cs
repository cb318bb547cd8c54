namespace WebApiModel
{
    using System.Collections.Generic;

    using Entities;

    /// <summary>
    /// The ReleaseInfo class that stores the release information to be returned.
    /// </summary>
    public class ReleaseInfoWebApiModel
    {
        /// <summary>
        /// Gets or sets the release information.
        /// </summary>
        /// <value>
        /// The release information.
        /// </value>
        public List<ReleaseInfo> ReleaseInfo { get; set; }

        /// <summary>
        /// Gets or sets the API message.
        /// </summary>
        /// <value>
        /// The API message.
        /// </value>
        public APIMessage APIMessage { get; set; }
    }
}
