/*
 * Holds the PI test's voltage choice and low limit shut-off. The voltage is an enum kept as an int
 * through the base list helper, and the shut-off is a float through the numeric helper. The stator
 * section is the default.
 */
using System.Data;
using System.Windows.Forms;
using ZenroLin.Enums;
using ZenroLin;

namespace ZenroLin.Mce.Test
{
    /// <summary>
    /// Setup for the PI test type, keyed in the shared data set by BelmemexTestTypes.PI and the
    /// given section.
    /// </summary>
    public class PITestSetup : BaseMceTestSetup    
    {
        public PITestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator,
            int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0) : 
            base(ref testSetupDataset, BelmemexTestTypes.PI, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

        /// <summary>
        /// The getter casts without a range check, so a stored int with no Voltage member comes
        /// back as an unnamed value.
        /// </summary>
        public Voltage Voltage 
        { 
            get 
            { 
                return (Voltage)GetListValue(BelmemexTestSetupListItem.Voltage); 
            }
            set { SetListValue(BelmemexTestSetupListItem.Voltage, (int)value); }}

        public float LowLimitShutOff 
        { 
            get 
            { 
                return GetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff);
            } 
            set { SetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff, value); }}
    }
}
