/*
 * Setup for the INRUSH_DC test, defaulting to the armature section. It exposes the carrier
 * frequency and the inrush capture and trigger settings as enums cast from stored list values.
 * Capture type and trigger channel are read-only here, and the trigger channel comes from the
 * DCTriggerChannel item. The trigger factor can only be set; its current value is read back as a
 * float through GetTriggerFactor.
 */
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
    public class DCInRushTestSetup : BaseEmaxTestSetup
    {
        public DCInRushTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Armature, 
            int belmemexAsSectID = 0, int belmemexTechClassID = 0,int hasDrive = 0, int exciteType = 0) :
            base(ref testSetupDataset, BelmemexTestTypes.INRUSH_DC, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

        public int CarrierFrequency
        {
            get
            {
                return GetListValue(BelmemexTestSetupListItem.DCLineFrequency);
            }
            set
            {
                SetListValue(BelmemexTestSetupListItem.DCLineFrequency, value);
            }
        }

        /// <summary>
        /// The int-to-enum cast is not checked, so a stored number outside InRushCaptureTypes comes
        /// back as an unnamed enum value rather than an error.
        /// </summary>
        public InRushCaptureTypes CaptureType
        {
            get
            {
                return (InRushCaptureTypes)GetListValue(BelmemexTestSetupListItem.CaptureType);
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
        /// Reads DCTriggerChannel, not the TriggerChannel item that the AC inrush setup uses.
        /// </summary>
        public InRushTriggerChannels TriggerChannel
        {
            get
            {
                return (InRushTriggerChannels)GetListValue(BelmemexTestSetupListItem.DCTriggerChannel);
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
                // ZeroPointFive is written as the text "0.5" into the first row that
                // GetNumDataRows(3) returns, then committed with AcceptChanges. Every other factor
                // is stored as its int through the list helper.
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
        /// Parses data_value from that same first row, so after ZeroPointFive is set this returns
        /// 0.5f. An empty row array makes rows[0] throw IndexOutOfRangeException.
        /// </summary>
        public float GetTriggerFactor()
        {
            DataRow[] rows = GetNumDataRows(3);
            DataRow row = rows[0];
            return float.Parse(row["data_value"].ToString());
        }
    }
}
