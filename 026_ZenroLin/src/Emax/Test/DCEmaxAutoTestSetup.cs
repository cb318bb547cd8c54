/*
 * Setup for the AC_DC_AUTO test, defaulting to the armature section. Besides the inherited EMAX
 * settings, it exposes a potential transformer scale via the numeric helper and a carrier
 * frequency kept under the DCLineFrequency list item, separate from the inherited LineFrequency.
 */
using System.Data;
using System.Windows.Forms;
using ZenroLin;

namespace ZenroLin.Emax.Test
{
	public class DCEmaxAutoTestSetup : BaseEmaxTestSetup
	{
		public DCEmaxAutoTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Armature,
			int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0)
			: base ( ref testSetupDataset, BelmemexTestTypes.AC_DC_AUTO, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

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
