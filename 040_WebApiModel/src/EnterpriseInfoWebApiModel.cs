namespace WebApiModel
{
    using System.Collections.Generic;

    using Entities;

    /// <summary>
    /// Class being used as the return data of Enterprise Info Web API
    /// </summary>
    public class EnterpriseInfoWebApiModel
    {
        /// <summary>
        /// Gets or sets the enterprise information.
        /// </summary>
        /// <value>
        /// The enterprise information list.
        /// </value>
        public List<EnterpriseInfo> EnterpriseInfo { get; set; }

        /// <summary>
        /// Gets or sets the GoldServer status.
        /// </summary>
        /// <value>
        /// The GoldServer status.
        /// </value>
        public MCEGoldServerStatus MCEGoldServerStatus { get; set; }

        /// <summary>
        /// Gets or sets the API message.
        /// </summary>
        /// <value>
        /// The API message.
        /// </value>
        public APIMessage APIMessage { get; set; }
    }
}
