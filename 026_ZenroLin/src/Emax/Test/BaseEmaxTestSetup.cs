/*
 * Common base for the EMAX test setups. It fixes the tech class to EMax and the tech class name to
 * EMAX, passes construction on to the shared setup base, and exposes the probe, current
 * transformer scale and line frequency. Scale and frequency go through the base list and numeric
 * helpers. The probe is read and written directly in the q_belmemex_ts_probe table of TestSetupDS.
 * Each subclass binds one test type and adds its own settings.
 */
using System;
using System.Data;
using System.Windows.Forms;
using ZenroLin;
using belmemex.util;

namespace ZenroLin.Emax.Test
{
	public class BaseEmaxTestSetup : AbstractBaseTestSetup
	{          
		public BaseEmaxTestSetup(ref DataSet testSetupDS,  BelmemexTestTypes testType, BelmemexSectionType sectionType, int belmemexAsSectID,  int belmemexTechClassID, int hasDrive, int exciteType)
			:base(ref testSetupDS, testType, sectionType, belmemexAsSectID, belmemexTechClassID, hasDrive, exciteType) { }

		/// <summary>
		/// A setup of any EMAX test type, with no section or tech class ids.
		/// </summary>
		public BaseEmaxTestSetup(ref DataSet testSetupDS, BelmemexTestTypes testType, BelmemexSectionType sectionType)
			: this(ref testSetupDS, testType, sectionType, 0, 0, 0, 0) { }

		public bool UseMtap2Voltage { get; set; }

		public override BelmemexTechClass TechClass
		{
			get { return BelmemexTechClass.EMax; }
		}

		public Probe Probe
		{
			get { return GetSelectedProbe(); }
			set { SetSelectedProbe(value); }
		}

		public float CurrentTransformerScale
		{
			get
			{
				return GetNumericListValue(BelmemexTestSetupNumericItem.CurrentTransformerScale);
			}
			set
			{
				SetNumericListValue(BelmemexTestSetupNumericItem.CurrentTransformerScale, value);
			}
		}

		public int LineFrequency
		{
			get
			{
				return GetListValue(BelmemexTestSetupListItem.LineFrequency);
			}
			set
			{
				SetListValue(BelmemexTestSetupListItem.LineFrequency, value);
			}
		}

		private Probe GetSelectedProbe()
		{
			Probe probe;
			// The enum values are formatted as ints. For example, test type 4 and section 1 give
			// "test_type_id=4 AND belmemex_as_sect_id=1". The filter uses AssetSectionType, not
			// the section id passed to the constructor.
			string criteria = string.Format("test_type_id={0} AND belmemex_as_sect_id={1}", (int)TestType, (int)AssetSectionType);
			DataRow[] rows = this.TestSetupDS.Tables["q_belmemex_ts_probe"].Select(criteria);

			// Exactly one matching row is required; zero rows or several rows both end in the
			// exception below.
			if (rows.Length == 1)
			{
				int valueId = int.Parse(rows[0]["probe_id"].ToString());
				probe = new Probe(valueId, rows[0]["probe_name"].ToString());
				return probe;
			}
			else
			{
				throw new Exception("Too many results for probe selection");
			}
		}

		private void SetSelectedProbe(Probe selectedProbe)
		{
			string criteria = string.Format("test_type_id={0} AND belmemex_as_sect_id={1}", (int)TestType, (int)AssetSectionType);
			DataRow[] rows = this.TestSetupDS.Tables["q_belmemex_ts_probe"].Select(criteria);

			if (rows.Length == 1)
			{
				rows[0]["probe_id"] = selectedProbe.Id;
				rows[0]["probe_name"] = selectedProbe.Name;
				// AcceptChanges commits the edit, so the row no longer shows as modified.
				TestSetupDS.AcceptChanges();
			}
			else
			{
				// Unlike the getter, a missing or duplicated row is only logged here, and the new
				// probe is dropped.
				Debug.Danger("Row does not exist for probe");
			}
		}

		public override string TechClassName { get { return "EMAX"; } }
	}
}
