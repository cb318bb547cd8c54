/*
 * Setup for the AC_SV test, holding a float low limit shut-off through the numeric helper.
 */
using System.Data;
using System.Windows.Forms;
using ZenroLin;

namespace ZenroLin.Mce.Test
{    
    public class StepVoltageTestSetup : BaseMceTestSetup
    {
        /// <summary>
        /// Unlike the other setups, every argument is required here; there are no default section
        /// or ids.
        /// </summary>
        public StepVoltageTestSetup(ref DataSet testSetupDS, BelmemexSectionType sectionType, int belmemexAsSectID, int belmemexTechClassID, int hasDrive, int exciteType) :
            base(ref testSetupDS, BelmemexTestTypes.AC_SV, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType ) { }                    
    
        public float LowLimitShutOff 
        { 
            get 
            { 
                return GetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff);
            }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff, value); }}    
    }
}
