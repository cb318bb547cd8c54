/*
 * Setup for the POWER_ACTIVE test, defaulting to the stator section. It exposes four phase-related
 * settings as enums: missing currents, sequence, angle and configuration. It also exposes a float
 * potential transformer scale. The enums are kept as ints through the base list helper, and the
 * scale goes through the numeric helper. No setting is cached here, so every read goes back to the
 * base helpers.
 */
using ZenroLin;
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
    public class PowerTestSetup : BaseEmaxTestSetup
    {
        public PowerTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator, 
            int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0) :
            base(ref testSetupDataset, BelmemexTestTypes.POWER_ACTIVE, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

        /// <summary>
        /// The getter casts the stored int without a range check, and the setter stores the enum's
        /// underlying int, so unknown numbers survive a round trip unchanged.
        /// </summary>
        public MissingCurrents MissingCurrent
        {
            get
            {
                return (MissingCurrents)GetListValue(BelmemexTestSetupListItem.MissingCurrents);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.MissingCurrents, (int)value);
            }
        }

        public PhaseSequence PhaseSequence
        {
            get
            {
                return (PhaseSequence)GetListValue(BelmemexTestSetupListItem.PhaseSequence);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.PhaseSequence, (int)value);
            }
        }

        public PhaseAngle PhaseAngle
        {
            get
            {
                return (PhaseAngle)GetListValue(BelmemexTestSetupListItem.PhaseAngle);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.PhaseAngle, (int)value);
            }
        }

        public PhaseConfiguration PhaseConfiguration
        {
            get
            {
                return (PhaseConfiguration)GetListValue(BelmemexTestSetupListItem.PhaseConfiguration);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.PhaseConfiguration, (int)value);
            }
        }

        /// <summary>
        /// Float setting stored by item rather than in a list; the value passes straight to and
        /// from the numeric helper.
        /// </summary>
        public float PotentialTransformerScale
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale, value); }
        }
    }
}
