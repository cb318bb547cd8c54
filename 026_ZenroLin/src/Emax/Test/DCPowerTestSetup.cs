/*
 * Setup for the PMAC test, defaulting to the armature section. It adds a potential transformer
 * scale through the numeric helper and a carrier frequency stored under DCLineFrequency rather
 * than the inherited LineFrequency item.
 */
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
	public class DCPowerTestSetup : BaseEmaxTestSetup
	{
		public DCPowerTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Armature,
			int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0)
			: base(ref testSetupDataset, BelmemexTestTypes.PMAC, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

		public float PotentialTransformerScale
		{
			get { return GetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale); }
			set { SetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale, value); }
		}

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
	}
}
