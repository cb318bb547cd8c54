/*
 * Setup for the DEMOD test, defaulting to the stator section. It adds nothing beyond the inherited
 * EMAX probe, scale and frequency settings.
 */
using ZenroLin;
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
    public class DemodTestSetup : BaseEmaxTestSetup
    {
        public DemodTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator, 
            int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0) :
            base(ref testSetupDataset, BelmemexTestTypes.DEMOD, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }        
    }
}
