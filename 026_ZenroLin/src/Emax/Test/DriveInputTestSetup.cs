/*
 * Setup for the PA_WAV_DRIVE_IN test, defaulting to the armature section. It exposes missing
 * currents, phase sequence, phase angle and phase configuration as enums. Each getter casts the
 * int from the base list helper, and each setter stores the enum's int value. The potential
 * transformer scale goes through the numeric helper.
 */
using ZenroLin;
using System.Data;
using System.Windows.Forms;

namespace ZenroLin.Emax.Test
{
	public class DriveInputTestSetup : BaseEmaxTestSetup
	{
		public DriveInputTestSetup(ref DataSet testSetupDataset, BelmemexSectionType sectionType = BelmemexSectionType.Armature,
			int belmemexAsSectID = 0, int belmemexTechClassID = 0, int hasDrive = 0, int exciteType = 0)
			: base(ref testSetupDataset, BelmemexTestTypes.PA_WAV_DRIVE_IN, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

		/// <summary>
		/// Casting from int does not check the range, so a stored number with no matching
		/// MissingCurrents member is returned as an unnamed value.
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

		public float PotentialTransformerScale
		{
			get { return GetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale); }
			set { SetNumericListValue(BelmemexTestSetupNumericItem.PotentialTransformerScale, value); }
		}
	}
}
