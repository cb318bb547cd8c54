namespace WebApiModel
{
    using Entities;

    /// <summary>
    /// The class being used for return data using Auto Config Web API.
    /// </summary>
    public class AutoConfigWebApiModel
    {
        /// <summary>
        /// Gets or sets the auto config.
        /// </summary>
        /// <value>
        /// The auto config.
        /// </value>
        public AutoConfig autoConfig { get; set; }

        /// <summary>
        /// Gets or sets the API message.
        /// </summary>
        /// <value>
        /// The API message.
        /// </value>
        public APIMessage APIMessage { get; set; }
    }
}
