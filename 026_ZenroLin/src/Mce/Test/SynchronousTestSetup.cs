/*
 * Setup for the SYNCH test, defaulting to the stator section. Test frequency, voltage and charge
 * time are enums kept as ints through the base list helper. Low limit shut-off and motor
 * temperature are floats kept through the numeric helper. Each property reads or writes its stored
 * item directly, so there is no order in which they must be set.
 */
using System.Data;
using System.Windows.Forms;
using ZenroLin.Enums;
using ZenroLin;

namespace ZenroLin.Mce.Test
{
    public class SynchronousTestSetup : BaseMceTestSetup
    {
        public SynchronousTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator,
            int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0) 
            : base(ref testSetupDataset, BelmemexTestTypes.SYNCH, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

        /// <summary>
        /// Casts the stored int to MceTestFrequency without a range check; the setter stores the
        /// enum's underlying int.
        /// </summary>
        public MceTestFrequency TestFrequency 
        { 
            get 
            { 
                return (MceTestFrequency)GetListValue(BelmemexTestSetupListItem.TestFrequency); 
            } 
            set 
            { 
                SetListValue(BelmemexTestSetupListItem.TestFrequency, (int)value); 
            }
        }

        public Voltage Voltage 
        { 
            get 
            { 
                return (Voltage)GetListValue(BelmemexTestSetupListItem.Voltage); 
            } 
            set 
            { 
                SetListValue(BelmemexTestSetupListItem.Voltage, (int)value); 
            }
        }

        public float LowLimitShutOff 
        { 
            get 
            { 
                return GetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff);
            } 
            set 
            { 
                SetNumericListValue(BelmemexTestSetupNumericItem.LowLimitShutOff, value); 
            }
        }

        /// <summary>
        /// Float value passed straight to and from the numeric helper under the MotorTemperature
        /// item, with no unit conversion or range check here.
        /// </summary>
        public float MotorTemperature 
        { 
            get 
            { 
                return GetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature);
            } 
            set { SetNumericListValue(BelmemexTestSetupNumericItem.MotorTemperature, value); }
        }

        public ChargeTime ChargeTime
        {
            get
            {
                return (ChargeTime)GetListValue(BelmemexTestSetupListItem.ChargeTime);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.ChargeTime, (int)value);
            }
        }
    }
}
