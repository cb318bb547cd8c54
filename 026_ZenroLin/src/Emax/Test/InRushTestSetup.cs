/*
 * Setup for the INRUSH_INV test, defaulting to the stator section. Unlike the DC inrush setup, it
 * lets every capture and trigger setting be both read and written. Its trigger channel uses the
 * TriggerChannel item instead of DCTriggerChannel. It also adds the phase settings and a potential
 * transformer scale. Enum settings are cast to and from ints through the base list helper. The
 * trigger factor is set through a property but read back as a float with GetTriggerFactor.
 */
using ZenroLin;
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
    public class InRushTestSetup : BaseEmaxTestSetup
    {
        public InRushTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator, 
            int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0) :
                base(ref testSetupDataset, BelmemexTestTypes.INRUSH_INV, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

        /// <summary>
        /// The cast does no range check; a stored int that matches no InRushCaptureTypes member
        /// comes back as an unnamed value.
        /// </summary>
        public InRushCaptureTypes CaptureType
        {
            get
            {
                return (InRushCaptureTypes)GetListValue(BelmemexTestSetupListItem.CaptureType);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.CaptureType, (int)value);
            }
        }

        public InRushTriggerTypes TriggerType
        {
            get
            {
                return (InRushTriggerTypes)GetListValue(BelmemexTestSetupListItem.TriggerType);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.TriggerType, (int)value);
            }
        }

        /// <summary>
        /// Uses the TriggerChannel list item, so it does not share storage with DCInRushTestSetup's
        /// DCTriggerChannel.
        /// </summary>
        public InRushTriggerChannels TriggerChannel
        {
            get
            {
                return (InRushTriggerChannels)GetListValue(BelmemexTestSetupListItem.TriggerChannel);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.TriggerChannel, (int)value);
            }
        }

        public InRushCaptureLength CaptureLength
        {
            get
            {
                return (InRushCaptureLength)GetListValue(BelmemexTestSetupListItem.CaptureLength);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.CaptureLength, (int)value);
            }
        }

        public InRushPreTriggerLength PreTriggerLength
        {
            get
            {
                return (InRushPreTriggerLength)GetListValue(BelmemexTestSetupListItem.PreTriggerLength);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.PreTriggerLength, (int)value);
            }
        }

        public InRushTriggerFactor TriggerFactor
        {
            set
            {
                // ZeroPointFive bypasses the list helper: the text "0.5" is written into the first
                // row from GetNumDataRows(3) and committed. Every other factor is stored as its
                // int through SetListValue.
                if (value == InRushTriggerFactor.ZeroPointFive)
                {
                    DataRow[] rows = GetNumDataRows(3);
                    rows[0]["data_value"] = "0.5";
                    TestSetupDS.AcceptChanges();
                }
                else
                {
                    SetListValue(BelmemexTestSetupListItem.TriggerFactor, (int)value);
                }
            }
        }

        /// <summary>
        /// Parses data_value of that first row, so setting ZeroPointFive and then calling this
        /// gives 0.5f. If GetNumDataRows returns no rows, rows[0] throws IndexOutOfRangeException.
        /// </summary>
        public float GetTriggerFactor()
        {
            DataRow[] rows = GetNumDataRows(3);
            DataRow row = rows[0];
            return float.Parse(row["data_value"].ToString());
        }

        /// <summary>
        /// Same list item as the other EMAX setups that expose missing currents; the enum is stored
        /// as its int.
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

        public float PotentialTransformerScale
        {
            get { return GetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale); }
            set { SetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale, value); }
        }
    }
}
