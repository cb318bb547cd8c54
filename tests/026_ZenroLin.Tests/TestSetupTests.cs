/*
 * Rebuilds the two tables of the test-setup data set in memory, adds rows keyed by test type,
 * section and item id, and builds a setup object over the set with `ref`. The setup reads and
 * writes those rows in place, so the `Value` helper can check a setter's effect directly in the
 * same set. The tests cover three things: only the rows of the setup's own test type and section
 * change, a missing row throws, and the stored text maps to and from enum values.
 */
using System;
using System.Data;
using Xunit;
using ZenroLin;
using ZenroLin.Emax.Test;
using ZenroLin.Enums;
using ZenroLin.Mce.Test;

namespace ZenroLin.Tests
{
    /// <summary>
    /// The test-setup classes over the shared test-setup dataset, each setting one row keyed by
    /// test_type_id, belmemex_as_sect_id and ts_nc_id.
    /// </summary>
    public class TestSetupTests
    {
        /// <summary>
        /// The key columns are ints so that numeric `Select` filters match. The probe table is kept
        /// apart, keyed by test type and section.
        /// </summary>
        static DataSet NewSetupDataSet()
        {
            var ds = new DataSet();
            var t = ds.Tables.Add("q_belmemex_ts_num_data_by_asset");
            foreach (var c in new[] { "test_type_id", "belmemex_as_sect_id", "ts_nc_id" }) t.Columns.Add(c, typeof(int));
            foreach (var c in new[] { "data_value", "ts_list_value", "test_name", "asset_org_site", "asset_UUID" }) t.Columns.Add(c, typeof(string));
            var p = ds.Tables.Add("q_belmemex_ts_probe");
            foreach (var c in new[] { "test_type_id", "belmemex_as_sect_id", "probe_id" }) p.Columns.Add(c, typeof(int));
            p.Columns.Add("probe_name", typeof(string));
            return ds;
        }

        /// <summary>
        /// Values follow the column order: three keys, the value, a null list value, a test name,
        /// then a fixed site and UUID, so every row belongs to one asset.
        /// </summary>
        static void AddRow(DataSet ds, BelmemexTestTypes test, BelmemexSectionType sect, int ncId, string value, string name = "")
        {
            ds.Tables["q_belmemex_ts_num_data_by_asset"].Rows.Add((int)test, (int)sect, ncId, value, null, name, "SITE1", "UUID-1");
        }

        /// <summary>
        /// `Select` returns the rows matching all three keys. `[0]` throws
        /// `IndexOutOfRangeException` when none match and takes the first when several do.
        /// </summary>
        static string Value(DataSet ds, BelmemexTestTypes test, BelmemexSectionType sect, int ncId)
        {
            return ds.Tables["q_belmemex_ts_num_data_by_asset"]
                .Select(string.Format("test_type_id={0} AND belmemex_as_sect_id={1} AND ts_nc_id={2}", (int)test, (int)sect, ncId))[0]["data_value"].ToString();
        }

        [Fact]
        public void McaSetupReadsAndWritesItsOwnRowsOnly()
        {
            var ds = NewSetupDataSet();
            // The text "1000" is expected to read back as `Voltage.OneThousand`, and "300" as the
            // 300 frequency.
            AddRow(ds, BelmemexTestTypes.AC_STANDARD, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.Voltage, "1000", "AC Standard");
            AddRow(ds, BelmemexTestTypes.AC_STANDARD, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.TestFrequency, "300");
            AddRow(ds, BelmemexTestTypes.AC_STANDARD, BelmemexSectionType.Stator, (int)BelmemexTestSetupNumericItem.MotorTemperature, "40");
            // The same item of the rotor section and of another test type must stay as they are.
            AddRow(ds, BelmemexTestTypes.AC_STANDARD, BelmemexSectionType.Rotor, (int)BelmemexTestSetupListItem.Voltage, "500");
            AddRow(ds, BelmemexTestTypes.PI, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.Voltage, "250");

            // The setup works on `ds` itself, so the setters below change these very rows.
            var setup = new ACStandardTestSetup(ref ds);

            Assert.Equal(Voltage.OneThousand, setup.Voltage);
            Assert.Equal(MceTestFrequency.ThreeHundred, setup.TestFrequency);
            Assert.Equal(40f, setup.MotorTemperature);
            Assert.Equal("AC Standard", setup.TestName);
            Assert.Equal(BelmemexTechClass.MCE, setup.TechClass);
            Assert.Equal("SITE1", setup.SelectionIdentification.AssetOrgSite);

            // Expected to be stored as the text "5000" and "1200" in the stator rows of AC
            // Standard only.
            setup.Voltage = Voltage.FiveThousand;
            setup.TestFrequency = MceTestFrequency.OneThousandTwoHundred;

            Assert.Equal("5000", Value(ds, BelmemexTestTypes.AC_STANDARD, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.Voltage));
            Assert.Equal("1200", Value(ds, BelmemexTestTypes.AC_STANDARD, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.TestFrequency));
            Assert.Equal("500", Value(ds, BelmemexTestTypes.AC_STANDARD, BelmemexSectionType.Rotor, (int)BelmemexTestSetupListItem.Voltage));
            Assert.Equal("250", Value(ds, BelmemexTestTypes.PI, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.Voltage));

            // A setting with no row for this test type and section fails rather than inventing a value.
            Assert.Throws<IndexOutOfRangeException>(() => setup.ChargeTime);
        }

        [Fact]
        public void EmaxSetupReadsItsProbeAndTriggerSettings()
        {
            var ds = NewSetupDataSet();
            // A capture-type code of "6" is expected to read as six channels, and a trigger factor
            // of "2" as 2f.
            AddRow(ds, BelmemexTestTypes.INRUSH_INV, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.CaptureType, "6");
            AddRow(ds, BelmemexTestTypes.INRUSH_INV, BelmemexSectionType.Stator, (int)BelmemexTestSetupListItem.TriggerFactor, "2");
            AddRow(ds, BelmemexTestTypes.INRUSH_INV, BelmemexSectionType.Stator, (int)BelmemexTestSetupNumericItem.CurrentTransformerScale, "100");
            var setup = new InRushTestSetup(ref ds);

            // No probe row for this test: the getter refuses, the setter leaves the data alone.
            Assert.ThrowsAny<Exception>(() => setup.Probe);
            // Once a probe row with the same test type and section exists, the getter finds it.
            // The setter then overwrites that row's name.
            ds.Tables["q_belmemex_ts_probe"].Rows.Add((int)BelmemexTestTypes.INRUSH_INV, (int)BelmemexSectionType.Stator, 7, "CT 1000A");
            Assert.Equal(7, setup.Probe.Id);
            setup.Probe = new Probe(9, "CT 3000A");
            Assert.Equal("CT 3000A", ds.Tables["q_belmemex_ts_probe"].Rows[0]["probe_name"]);

            Assert.Equal(InRushCaptureTypes.SixChannels, setup.CaptureType);
            Assert.Equal(BelmemexTechClass.EMax, setup.TechClass);
            Assert.Equal(100f, setup.CurrentTransformerScale);
            Assert.Equal(2f, setup.GetTriggerFactor());

            // `Four` is expected to be stored so that it reads back as 4f.
            setup.TriggerFactor = InRushTriggerFactor.Four;
            Assert.Equal(4f, setup.GetTriggerFactor());
            // One half has no integer code (its enum value is 0): it is stored as 0.5 and read back so.
            setup.TriggerFactor = InRushTriggerFactor.ZeroPointFive;
            Assert.Equal(0.5f, setup.GetTriggerFactor());
        }

        [Fact]
        public void DCInRushSetupStoresTheHalfTriggerFactor()
        {
            var ds = NewSetupDataSet();
            // DC in-rush uses the armature section, not the stator.
            AddRow(ds, BelmemexTestTypes.INRUSH_DC, BelmemexSectionType.Armature, (int)BelmemexTestSetupListItem.TriggerFactor, "2");
            var setup = new DCInRushTestSetup(ref ds);

            // The half factor is expected to be handled as in `InRushTestSetup`: stored and read
            // back as 0.5.
            setup.TriggerFactor = InRushTriggerFactor.ZeroPointFive;
            Assert.Equal(0.5f, setup.GetTriggerFactor());
        }
    }
}
