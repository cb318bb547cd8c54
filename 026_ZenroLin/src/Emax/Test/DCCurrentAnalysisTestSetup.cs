/*
 * Setup for the HIPOT_DCCURANLYSIS test, defaulting to the armature section. It adds a potential
 * transformer scale through the numeric helper. Its carrier frequency is stored under the
 * DCLineFrequency list item, not the LineFrequency item that the inherited LineFrequency property
 * uses.
 */
using ZenroLin;
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
	public class DCCurrentAnalysisTestSetup : BaseEmaxTestSetup
	{
		public DCCurrentAnalysisTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Armature,
			int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0)
			: base ( ref testSetupDataset, BelmemexTestTypes.HIPOT_DCCURANLYSIS, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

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
