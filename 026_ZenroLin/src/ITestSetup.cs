using ZenroLin.AssetManager;
using System.Data;

namespace ZenroLin {
    /// <summary>
    /// an abstract representation of a motor test
    /// </summary>
    public interface ITestSetup {
        /// <summary>
        /// the unique selection identifiers
        /// </summary>
        SelectionIdentifier SelectionIdentification { get; set; }

        /// <summary>
        /// the type of test, like surge, megger, etc.
        /// </summary>
        BelmemexTestTypes TestType { get; }

        /// <summary>
        /// the assumed location to test on the asset
        /// </summary>
        BelmemexSectionType AssetSectionType { get; set; }

        /// <summary>
        /// the tecnology class, like MCE or EMAX
        /// </summary>
        BelmemexTechClass TechClass { get; }

        /// <summary>
        /// the human readable string for TechClass
        /// </summary>
        string TechClassName { get; }

        /// <summary>
        /// a human readable string representation of the test type
        /// </summary>
        string TestName { get; }

        /// <summary>
        /// the ultimate source data representation of this entity
        /// </summary>
        DataSet TestSetupDS { get; }
        /// <summary>
        /// Raw integer ids that sit beside the typed AssetSectionType and TechClass members.
        /// </summary>
        int belmemexAsSectID { get; }
        int belmemexTechClassID { get; }
        /// <summary>
        /// Exposed as an int rather than a bool.
        /// </summary>
        int hasDrive { get; }
        int exciteType { get; }
        /// <summary>
        /// Replaces the source data returned by TestSetupDS.
        /// </summary>
        void ResetTestSetupDataSet(DataSet ds);
    }

}
