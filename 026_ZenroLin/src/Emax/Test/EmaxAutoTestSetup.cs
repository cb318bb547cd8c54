/*
 * Setup for the AC_AUTO test, defaulting to the stator section. It exposes missing currents, phase
 * sequence, angle and configuration as enums. These are round-tripped as ints through the base
 * list helper, and the potential transformer scale goes through the numeric helper. It also
 * carries a stand-alone flag that is held only in memory.
 */
using ZenroLin;
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
	public class EmaxAutoTestSetup : BaseEmaxTestSetup
	{
		public EmaxAutoTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Stator,
			int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0)
			: base(ref testSetupDataset, BelmemexTestTypes.AC_AUTO, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType)
		{
			// Each new setup starts as not stand-alone; callers change the flag after
			// construction.
			IsStandAloneAutoTest = false;
		}

		/// <summary>
		/// Plain property; unlike the settings below, it is not stored through the list helpers.
		/// </summary>
		public bool IsStandAloneAutoTest { get; set; }
		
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

		public float PotentialTransformerScale
		{
			get { return GetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale); }
			set { SetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale, value); }
		}
	}
}
