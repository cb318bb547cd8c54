/*
 * Setup for the RIC test, defaulting to the stator section. It overrides the test name to the
 * fixed text RIC and reports the low limit as disabled.
 */
using System.Data;
using System.Windows.Forms;
using ZenroLin;

namespace ZenroLin.Mce.Test
{
    public class RICTestSetup : BaseMceTestSetup
    {
        public RICTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator,
            int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0) : 
            base(ref testSetupDataset, BelmemexTestTypes.RIC, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType ) { }

        public override string TestName
        {
            get
            {
                return "RIC";
            }
        }

        /// <summary>
        /// Always false for this test type, whatever the stored settings hold.
        /// </summary>
        public override bool LowLimitEnabled 
        {
            get 
            {
                return false;
            }
        }
    }
}
