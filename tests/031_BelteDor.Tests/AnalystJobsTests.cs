/*
 * Exercises the agent and test-setup business layers over their real data-access classes, against
 * the database the shared "analyst" fixture creates and connects through ReferenceHolder. Rows are
 * inserted straight through the fixture. The test-setup cases build an in-memory DataSet, let
 * TestSetupBL read or rewrite it in place, and inspect the tables afterwards through small Select
 * helpers.
 */
using System;
using System.Data;
using BelteDor.Agent;
using BelteDor.AssetManager;
using Xunit;
using ZenroLin;
using ZenroLin.Emax.Test;

namespace BelteDor.Tests
{
    /// <summary>
    /// The business layers over their data-access classes over the data layer, each built as
    /// 016 MainForm.StartAnalystGUI builds it once ReferenceHolder.InitializePdo has run.
    /// </summary>
    [Collection("analyst")]
    public class AnalystJobsTests
    {
        /// <summary>
        /// Because of the collection, one fixture instance and its database are shared by every
        /// test class in "analyst", and rows from earlier tests remain.
        /// </summary>
        readonly AnalystFixture _f;

        public AnalystJobsTests(AnalystFixture f)
        {
            _f = f;
        }

        [Fact]
        public void AgentInfoReadsTheAgentAsTheScheduleCenterShowsIt()
        {
            // Only a belmemex_agent row is inserted, with no matching agent row, and that is
            // enough for the lookup.
            var agentBusinessLayer = new AgentInfoBL(new LantaNor.Agent.AgentInfoDAL());
            string agentUuid = Guid.NewGuid().ToString();
            _f.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, first_name, last_name, rstat_type_code) VALUES (@p0, 'jdoe', 'John', 'Doe', 1)", agentUuid);

            DataSet agent = agentBusinessLayer.getBelmemexAgent(agentUuid);

            // 025 ScheduleCenter reads the logon of the audit's agent from this table.
            Assert.Equal("jdoe", agent.Tables["q_belmemex_belmemex_agent"].Rows[0]["logon"].ToString());
            // An unknown UUID still yields the named table, just with zero rows, so callers get
            // neither null nor an exception.
            Assert.Empty(agentBusinessLayer.getBelmemexAgent(Guid.NewGuid().ToString()).Tables["q_belmemex_belmemex_agent"].Rows);
        }

        [Fact]
        public void SettingsMayBeForwardedOnlyUntilTheFirstTestOfThatSectionAndNeverForSurgeShaker()
        {
            // ReferenceHolder.Pdl is set only by the fixture's InitializePdo, so this constructor
            // depends on the fixture having run.
            var testSetupBusinessLayer = new TestSetupBL(new LantaNor.Emax.EmaxTestSetupDAL(), LantaNor.ReferenceHolder.Pdl);
            // A fresh UUID guarantees that the asset starts with no test events in the database.
            string assetUuid = Guid.NewGuid().ToString();
            var ds = SetupDataSet(assetUuid);
            // Both setup objects receive the same DataSet by ref, so they work on one shared set
            // of tables.
            var power = new PowerTestSetup(ref ds, BelmemexSectionType.Stator);
            var surgeShaker = new BaseEmaxTestSetup(ref ds, BelmemexTestTypes.SurgeShaker, BelmemexSectionType.Stator);

            Assert.True(testSetupBusinessLayer.AllowedToForwardSettings(power));
            Assert.False(testSetupBusinessLayer.AllowedToForwardSettings(surgeShaker));

            // A test of another tech class on the section does not count; an EMax test does.
            _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id) VALUES (@p0, '2020-01-02 03:04:05', 1, 1, 'S1', 1)", assetUuid);
            Assert.True(testSetupBusinessLayer.AllowedToForwardSettings(power));
            _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id) VALUES (@p0, '2020-01-02 03:04:06', 15, 1, 'S1', 2)", assetUuid);
            Assert.False(testSetupBusinessLayer.AllowedToForwardSettings(power));
        }

        [Fact]
        public void EmaxSettingsAreForwardedToTheSectionsOtherTestsButSurgeShakerKeepsItsProbeAndScale()
        {
            var testSetupBusinessLayer = new TestSetupBL(new LantaNor.Emax.EmaxTestSetupDAL(), LantaNor.ReferenceHolder.Pdl);
            var ds = SetupDataSet(Guid.NewGuid().ToString());
            var power = new PowerTestSetup(ref ds, BelmemexSectionType.Stator);

            // Forwarding rewrites rows of ds in place, and the asserts below read that same
            // instance.
            testSetupBusinessLayer.ForwardSettingsToAllTests(power);

            int demod = (int)BelmemexTestTypes.DEMOD, surge = (int)BelmemexTestTypes.SurgeShaker;
            Assert.Equal("60", Num(ds, demod, 1, (int)BelmemexTestSetupListItem.LineFrequency));
            // The power test's own DC row is 50, so this 60 comes from its line frequency, not
            // from its DC value.
            Assert.Equal("60", Num(ds, demod, 1, (int)BelmemexTestSetupListItem.DCLineFrequency));
            Assert.Equal("200", Num(ds, demod, 1, (int)BelmemexTestSetupNumericItem.CurrentTransformerScale));
            Assert.Equal("7", Row(ds, "q_belmemex_ts_probe", demod, 1)["probe_id"].ToString());
            Assert.Equal("3", Row(ds, "q_belmemex_ts_test_locations_by_asset_id", demod, 1)["test_loc_item_id"].ToString());

            // The surge shaker keeps its original 100 and probe 1 even though the stator's
            // demodulation row was changed.
            Assert.Equal("100", Num(ds, surge, 1, (int)BelmemexTestSetupNumericItem.CurrentTransformerScale));
            Assert.Equal("1", Row(ds, "q_belmemex_ts_probe", surge, 1)["probe_id"].ToString());
            // The rotor section keeps its own settings.
            Assert.Equal("100", Num(ds, demod, 2, (int)BelmemexTestSetupNumericItem.CurrentTransformerScale));
        }

        /// <summary>
        /// The test setup tables as the data layer returns them for one asset: the power test of
        /// the stator set to 60 Hz, CT scale 200, probe 7 and location 3; demodulation and surge
        /// shaker on the stator and demodulation on the rotor still at 50 Hz, 100, probe 1, location 1.
        /// </summary>
        static DataSet SetupDataSet(string assetUuid)
        {
            var ds = new DataSet();
            var num = ds.Tables.Add("q_belmemex_ts_num_data_by_asset");
            // The columns are added in the order in which Rows.Add below supplies its positional
            // values, so the two must stay aligned.
            foreach (var c in new[] { "test_type_id", "belmemex_as_sect_id", "belmemex_tech_class_id", "ts_nc_id" }) num.Columns.Add(c, typeof(int));
            foreach (var c in new[] { "data_value", "test_name", "asset_org_site", "asset_UUID" }) num.Columns.Add(c, typeof(string));
            var probe = ds.Tables.Add("q_belmemex_ts_probe");
            foreach (var c in new[] { "test_type_id", "belmemex_as_sect_id", "belmemex_tech_class_id", "probe_id" }) probe.Columns.Add(c, typeof(int));
            probe.Columns.Add("probe_name", typeof(string));
            var location = ds.Tables.Add("q_belmemex_ts_test_locations_by_asset_id");
            foreach (var c in new[] { "test_type_id", "belmemex_as_sect_id", "belmemex_tech_class_id", "test_loc_item_id" }) location.Columns.Add(c, typeof(int));

            // Each pair is a test type and a section id, where 1 is the stator and 2 is the rotor.
            var tests = new[] { new[] { (int)BelmemexTestTypes.POWER_ACTIVE, 1 }, new[] { (int)BelmemexTestTypes.DEMOD, 1 },
                                new[] { (int)BelmemexTestTypes.SurgeShaker, 1 }, new[] { (int)BelmemexTestTypes.DEMOD, 2 } };
            foreach (var t in tests)
            {
                // Only the power test is the source, with 60 Hz, scale 200, probe 7 and location
                // 3. Every other pair gets 50, 100, probe 1 and location 1.
                bool source = t[0] == (int)BelmemexTestTypes.POWER_ACTIVE;
                num.Rows.Add(t[0], t[1], 2, (int)BelmemexTestSetupListItem.LineFrequency, source ? "60" : "50", "", "S1", assetUuid);
                num.Rows.Add(t[0], t[1], 2, (int)BelmemexTestSetupListItem.DCLineFrequency, "50", "", "S1", assetUuid);
                num.Rows.Add(t[0], t[1], 2, (int)BelmemexTestSetupNumericItem.CurrentTransformerScale, source ? "200" : "100", "", "S1", assetUuid);
                probe.Rows.Add(t[0], t[1], 2, source ? 7 : 1, source ? "Probe 7" : "Probe 1");
                location.Rows.Add(t[0], t[1], 2, source ? 3 : 1);
            }
            // Marks every row Unchanged, so the tables start with no pending changes.
            ds.AcceptChanges();
            return ds;
        }

        static string Num(DataSet ds, int testType, int section, int ncId)
        {
            // The filter ignores tech class, since every row here has 2. Indexing [0] throws if no
            // row matches and takes the first row if several do.
            return ds.Tables["q_belmemex_ts_num_data_by_asset"]
                .Select(string.Format("test_type_id={0} AND belmemex_as_sect_id={1} AND ts_nc_id={2}", testType, section, ncId))[0]["data_value"].ToString();
        }

        static DataRow Row(DataSet ds, string table, int testType, int section)
        {
            // Picks the first row for the test type and section, whatever its tech class.
            return ds.Tables[table].Select(string.Format("test_type_id={0} AND belmemex_as_sect_id={1}", testType, section))[0];
        }
    }
}
