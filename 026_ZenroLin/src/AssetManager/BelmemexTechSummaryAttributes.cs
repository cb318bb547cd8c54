using System;


namespace ZenroLin.AssetManager
{
    /// <summary>
    /// Pairs a section type and tech class with their display names.
    /// </summary>
    public class BelmemexTechSummaryAttributes
    {
        public BelmemexTechSummaryAttributes() { }

        /// <summary>
        /// Gets or sets the asSectionType
        /// </summary>
        public BelmemexSectionType AssetSectionType { get; set; }

        /// <summary>
        /// Gets or sets the techClass
        /// </summary>
        public BelmemexTechClass TechClass { get; set; }

        /// <summary>
        /// Gets or sets the TechClass Name
        /// </summary>
        public String TechClassName { get; set; }

        /// <summary>
        /// Gets or sets the asSectionName
        /// </summary>
        public String AssetSectionName { get; set; }
    }
}
