namespace WebApiModel
{
    using Entities;

    /// <summary>
    /// The class is being used for return of Package Sections Web API
    /// </summary>
    public class PackageSectionsWebApiModel
    {
        /// <summary>
        /// Gets or sets the package sections.
        /// </summary>
        /// <value>
        /// The package sections.
        /// </value>
        public PackageSections PackageSections { get; set; }

        /// <summary>
        /// Gets or sets the API message.
        /// </summary>
        /// <value>
        /// The API message.
        /// </value>
        public APIMessage APIMessage { get; set; }
    }
}
