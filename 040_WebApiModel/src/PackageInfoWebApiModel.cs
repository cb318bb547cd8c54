namespace WebApiModel
{
    using System.Collections.Generic;

    using Entities;

    /// <summary>
    /// The class is being used as return data for Package Info Web API
    /// </summary>
    public class PackageInfoWebApiModel
    {
        /// <summary>
        /// Gets or sets the package information.
        /// </summary>
        /// <value>
        /// The package information.
        /// </value>
        public List<PackageInfo> PackageInfo { get; set; }

        /// <summary>
        /// Gets or sets the API message.
        /// </summary>
        /// <value>
        /// The API message.
        /// </value>
        public APIMessage APIMessage { get; set; }
    }
}
