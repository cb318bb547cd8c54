/*
 * Calls the process layer component in-process through ProgramComponents.ProcessLayer, a dynamic
 * reference, instead of over HTTP. Each test seeds rows with _p.Exec, calls one getter, and reads
 * the answer through dynamic member access. Returned collections are cast to IEnumerable and then
 * Cast<dynamic>, because LINQ extension methods cannot bind on a dynamic receiver. NewSite builds
 * a site where a plant segment holds a line with one tested motor, and returns the Guids so tests
 * can add rows or UPDATE the motor. Before reading series, the time-series tests point the data
 * layer's _TSDconnectToken at the test database.
 */
using System;
using System.Linq;
using Xunit;

namespace ProcessLayer.Tests
{
    /// <summary>
    /// The process layer's calls on the local path (_local: the data layer over the SQL Server stand-in), as the site
    /// navigator, site condition, watch lists, historian and diagnostics read them through component "ProcessLayer".
    /// </summary>
    [Collection("program")]
    public class LocalPathTests
    {
        /// <summary>
        /// The one ProgramComponents instance shared by every test in the "program" collection; its
        /// constructor has already loaded and wired the components.
        /// </summary>
        readonly ProgramComponents _p;
        public LocalPathTests(ProgramComponents p) { _p = p; }

        /// <summary>A site with a plant segment and under it a line segment with one motor, rows as the program writes them.</summary>
        (string site, Guid plant, Guid line, Guid motor) NewSite(string site)
        {
            Guid plant = Guid.NewGuid(), line = Guid.NewGuid(), motor = Guid.NewGuid();
            // Every NewSite site gets site_id 400; only the site code differs between callers.
            _p.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, name, rstat_type_code) VALUES (@p0, 7, 400, @p0, @p0, 1)", site);
            foreach (var sg in new[] { (plant, "Plant"), (line, "Line 1") })
            {
                _p.Exec("INSERT INTO segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) VALUES (@p0, '000003F0066FD34F', 0, 1, @p1, @p1, 1, 0)", sg.Item1, sg.Item2);
                _p.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES (@p0, @p1, 1)", site, sg.Item1);
            }
            // The plant becomes the line's parent. This segment_child link is what the layout and
            // parent lookups follow.
            _p.Exec("INSERT INTO segment_child (segment_uuid, child_segment_uuid, rstat_type_code, ordering_seq) VALUES (@p0, @p1, 1, 1)", plant, line);
            _p.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, 'Fan motor', 2, 1)", motor, site);
            // One MCE test of the motor (the health counts take tested assets only).
            _p.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, lc_test_status) VALUES (@p0, '2024-03-01 10:00:00', 13, 1, @p1, 1, 1, 1)", motor, site);
            // The motor sits on the line, not on the plant, so the line is its nearest folder.
            _p.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, rstat_type_code, asset_org_site) VALUES (@p0, @p1, '2024-01-01', 1, @p2)", motor, line, site);
            // Returned as a named tuple so tests can reach s.line, s.motor and the others by name.
            return (site, plant, line, motor);
        }

        [Fact]
        public void Parents_OfAnAssetAndOfASegment_AreTheFoldersFromTheSitesTopDown()
        {
            var s = NewSite("P100");
            // The site's virtual segment above its top folder, as the site's creation makes it.
            Guid top = Guid.NewGuid();
            // sg_type_code 3 and is_virtual 1 make this segment differ from the two NewSite
            // creates.
            _p.Exec("INSERT INTO segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) VALUES (@p0, 'R', 0, 3, 'Virtual Segment', 'Virtual Segment', 1, 1)", top);
            _p.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES (@p0, @p1, 1)", s.site, top);
            // Links the top segment above the plant, giving the chain top, plant, line.
            _p.Exec("INSERT INTO segment_child (segment_uuid, child_segment_uuid, rstat_type_code, ordering_seq) VALUES (@p0, @p1, 1, 1)", top, s.plant);
            // Another motor on the same line, whose place is no parent of the first.
            var other = NewSite("P101");
            // The second site's motor is mounted on the first site's line. That line then holds
            // two assets, and the expected parents must stay the same.
            _p.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, rstat_type_code, asset_org_site) VALUES (@p0, @p1, '2024-01-01', 1, @p2)", other.motor, s.line, s.site);
            // Ordered from the top down. The list ends with the line itself, both for the motor on
            // it and for the line queried directly.
            var expected = new[] { (top, "Virtual Segment"), (s.plant, "Plant"), (s.line, "Line 1") };
            var asset = _p.ProcessLayer.AssParents.getSegmentParents(s.site, s.motor.ToString());
            Assert.Equal(1, (int)asset.oMessage.Success);
            // Each SegmentUUID string is parsed into a Guid, so the comparison does not depend on
            // the case of the text.
            Assert.Equal(expected, ((System.Collections.IEnumerable)asset.oParents.SegmentList).Cast<dynamic>().Select(g => (new Guid((string)g.SegmentUUID), (string)g.Tag)).ToArray());
            var segment = _p.ProcessLayer.SegParents.getSegmentParents(s.site, s.line.ToString());
            // The same expected chain applies to the line segment as to the motor on it.
            Assert.Equal(expected, ((System.Collections.IEnumerable)segment.oParents.SegmentList).Cast<dynamic>().Select(g => (new Guid((string)g.SegmentUUID), (string)g.Tag)).ToArray());
        }

        [Fact]
        public void SiteLayout_GivesTheSegmentTreeOfTheSite()
        {
            var s = NewSite("L100");
            // Reads the layout straight from the component with the site code only.
            var layout = _p.ProcessLayer.SiteLayout_interface.getSiteLayout(s.site);
            Assert.Equal(1, (int)layout.Message.Success);
            var segments = ((System.Collections.IEnumerable)layout.oSegment).Cast<dynamic>().ToList();
            // Only the line appears; the plant is not listed on its own.
            Assert.Single(segments);
            Assert.Equal("Line 1", (string)segments[0].Tag);
            Assert.Equal(s.line.ToString(), (string)segments[0].oChildLink.SegmentUUID, StringComparer.OrdinalIgnoreCase);
        }

        [Fact]
        public void SiteCondition_CountsTheAssetsByClassAndHealthLevel()
        {
            var s = NewSite("C100");
            // The second argument is passed as false, as in the other condition test.
            var condition = _p.ProcessLayer.SiteCondition_interface.getSiteCondition(s.site, false);
            var classes = ((System.Collections.IEnumerable)condition.AssetClasses).Cast<dynamic>().ToList();
            // The class count arrives as a string, so "1" is compared as text.
            Assert.Equal("1", (string)classes.Single(c => (string)c.Tag == "Motor").Count);
            // The motor was seeded with lc_health_level_id 2, so exactly one health row with scale
            // "2" must hold it.
            var bad = ((System.Collections.IEnumerable)condition.AssetConditions).Cast<dynamic>().Single(c => (string)c.HealthScale == "2");
            Assert.Equal("1", (string)bad.Count);
        }

        [Fact]
        public void SiteCondition_OfANewSiteWithoutAssets_GivesZeroPercents()
        {
            // A bare site with no segments, assets or tests.
            _p.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, name, rstat_type_code) VALUES ('C200', 7, 401, 'C200', 'C200', 1)");
            var condition = _p.ProcessLayer.SiteCondition_interface.getSiteCondition("C200", false);
            // Every health row must report 0.0 percent when there are no assets. Assert.All also
            // passes if AssetConditions is empty.
            Assert.All(((System.Collections.IEnumerable)condition.AssetConditions).Cast<dynamic>(), c => Assert.Equal(0.0, (double)c.percent));
        }

        [Fact]
        public void FaultZones_OfAMotorWithoutReadings_AreItsTypesZones_NotTested_WithTheAssetsInfo()
        {
            var s = NewSite("F100");
            var zones = _p.ProcessLayer.Diagnostic.getFaultZone(s.site, s.motor.ToString());
            Assert.Equal(1, (int)zones.Success);
            // Zone names must come back in exactly this order, not just as a set.
            Assert.Equal(new[] { "Stator", "Insulation", "Power Circuit", "Air Gap", "Power Quality" },
                ((System.Collections.IEnumerable)zones.Abstract).Cast<dynamic>().Select(z => (string)z.FaultZone).ToArray());
            Assert.All(((System.Collections.IEnumerable)zones.Abstract).Cast<dynamic>(), z => Assert.Equal("Not Tested", (string)z.Condition));
            Assert.Equal("Fan motor", (string)zones.AssetInfo.AssetName);
            // AssetInfo carries both the name and the Guid of the asset asked for; the Guid text
            // is compared ignoring case.
            Assert.Equal(s.motor.ToString(), (string)zones.AssetInfo.AssetUUID, StringComparer.OrdinalIgnoreCase);
        }

        [Fact]
        public void FaultZoneTexts_OfAMotor_AreItsWarningTemplatesTexts_WithTheTypesMeasurements()
        {
            var s = NewSite("F200");
            // The motor's own warning template (77), with the texts its administrator wrote.
            _p.Exec("UPDATE asset SET lc_aa_tmp_id = 77, lc_aa_local_as = '0' WHERE UUID = @p0", s.motor);
            // One recommendation for fault zone 1 with severity rank '10'.
            _p.Exec("INSERT INTO user_faultzone_rec (user_g_aa_id, faultzone_id, severity_rank, recommendation, rstat_type_code) VALUES (77, 1, '10', 'Rewind the stator', 1)");
            // One description, for measurement base type 82.
            _p.Exec("INSERT INTO user_mloc_base_type_desc (user_g_aa_id, belmemex_mloc_base_type_id, description, rstat_type_code) VALUES (77, 82, 'Line voltage imbalance', 1)");
            var texts = _p.ProcessLayer.FaultZoneMessage.getFaultZoneMessage(s.site, s.motor.ToString(), "1");
            Assert.Equal(1, (int)texts.Success);
            // Joining with ";" means any second recommendation would add text, so exactly one is
            // expected.
            Assert.Equal("1|10|Rewind the stator", string.Join(";", ((System.Collections.IEnumerable)texts.Recommendation).Cast<dynamic>().Select(r => (string)r.FaultZoneId + "|" + (string)r.SeverityRank + "|" + (string)r.Recommendation)));
            // Single picks type 82 out of the MlocBaseType entries; other entries may exist beside
            // it.
            Assert.Equal("Line voltage imbalance", (string)((System.Collections.IEnumerable)texts.MlocBaseType).Cast<dynamic>().Single(m => (string)m.belmemexMlocBaseTypeId == "82").Description);
        }

        [Fact]
        public void LastTestEvents_GiveTheLastMceTest_AndNoEmaxTest()
        {
            var s = NewSite("T100");
            // A second MCE event, later than NewSite's, so the last test is this one.
            _p.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, lc_test_status) VALUES (@p0, '2024-05-02 08:30:00', 13, 1, @p1, 1, 1, 1)", s.motor, s.site);
            var last = _p.ProcessLayer.Test.getLastTestEvents(s.site, s.motor.ToString());
            Assert.Equal(1, (int)last.oAPIMessage.Success);
            var measurements = ((System.Collections.IEnumerable)last.oMeasurement).Cast<dynamic>().ToList();
            var mce = measurements.Single(m => (string)m.oTechClassType.Tag == "MCE");
            Assert.Equal(new DateTime(2024, 5, 2, 8, 30, 0), DateTime.Parse((string)mce.Recorded));
            // An EMAX entry is present even though no test of that class exists; its Recorded is
            // null.
            Assert.Null((string)measurements.Single(m => (string)m.oTechClassType.Tag == "EMAX").Recorded);
        }

        [Fact]
        public void NameplateSummary_GivesTheAssetsTagAndType()
        {
            var s = NewSite("N100");
            var summary = _p.ProcessLayer.AssetNP.getAssetNPSummary(s.site, s.motor.ToString());
            Assert.Equal(1, (int)summary.oMessage.Success);
            Assert.Equal("Fan motor", (string)summary.oAsset.Tag);
            // as_type_code 1 from NewSite shows up as AssetTypeCode "1".
            Assert.Equal("1", (string)summary.oAsset.oAssetType.AssetTypeCode);
        }

        [Fact]
        public void NameplateSummary_GivesTheAssetsManufacturer()
        {
            var s = NewSite("N200");
            // The motor's manufacturer as chosen for it: the schema's "Unknown" (0).
            _p.Exec("UPDATE asset SET lc_manu_id = 0 WHERE UUID = @p0", s.motor);
            var summary = _p.ProcessLayer.AssetNP.getAssetNPSummary(s.site, s.motor.ToString());
            Assert.Equal(1, (int)summary.oMessage.Success);
            // The id comes back as text "0", with the tag "Unknown" resolved from it.
            Assert.Equal("0", (string)summary.oAsset.oManuf.ManuID);
            Assert.Equal("Unknown", (string)summary.oAsset.oManuf.Tag);
        }
    

        [Fact]
        public void AssetsOnSegment_GivesTheSegmentsAssetWithItsSummary()
        {
            var s = NewSite("S100");
            // Lists the assets on the line segment that NewSite created.
            var onSegment = _p.ProcessLayer.AssetSeg.getAssetsOnSegment(s.site, s.line.ToString());
            Assert.Equal(1, (int)onSegment.oMessage.Success);
            // Single: the line carries only the motor here.
            var asset = ((System.Collections.IEnumerable)onSegment.oAssetList).Cast<dynamic>().Single();
            // asset_UUID converts to a Guid directly, not through string parsing.
            Assert.Equal(s.motor, (Guid)asset.asset_UUID);
            Assert.Equal("Fan motor", (string)asset.Tag);
            Assert.Equal(s.site, (string)asset.AssetOrgSite);
            // Health level 2 from the NewSite insert appears as HealthScale "2" in the nested
            // health assessment.
            Assert.Equal("2", (string)asset.oHealthAssessment.oHealthLevelType.HealthScale);
            Assert.Equal("1", (string)asset.oAssetType.AssetTypeCode);
        }

        [Fact]
        public void RecentSeriesByDays_GivesTheDailyValuesOfTheAsset_AndMarksTheDaysWithoutReadings()
        {
            var s = NewSite("D100");
            // Readings on three days: one on the first, two on the second, one on the third.
            foreach (var (at, value) in new[] { ("2024-06-01 08:00:00", 10.0), ("2024-06-02 08:00:00", 11.0), ("2024-06-02 16:00:00", 13.0), ("2024-06-03 09:00:00", 14.5) })
                _p.Exec("INSERT INTO time_series_data (gmt_event, asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, data_value) VALUES (@p0, @p1, 5, 1, 13, @p2)", at, s.motor, value);
            // The historian's start (FormHistorian.setTSDConnection): the series database from mcegold.dbc's tsd_connect_string.
            dynamic tsd = _p.Pdl._TSDconnectToken;
            tsd.connectMode = belmemex.util.ConnectionToken.connectionType.SQL_Authentication;
            // Server is given as "address,port", the SQL Server form, using the fixture's port.
            tsd.Server = "127.0.0.1," + _p.Port;
            tsd.Database = ProgramComponents.Database;
            tsd.Login = "sa";
            tsd.Password = SqlServerStandIn.StandInFixture.Password;
            // useDynamicPort is turned off, as the port is already part of Server.
            tsd.useDynamicPort = false;
            // Measurement type 5, section 1 and test type 13 match the seeded rows, and 5 is the
            // number of days.
            var series = _p.ProcessLayer.TimeSeries_interface.getRecentSeriesByDays(s.motor.ToString(), 5, 1, 13, 5, 0, 0);
            var xml = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String((string)series.data));
            var rows = System.Xml.Linq.XDocument.Parse(xml).Root.Elements().Select(e => (DateTime.Parse((string)e.Element("og_interval")), (string)e.Element("Value"))).ToList();
            // The series starts at its first reading's day and runs on for the days asked, one row a day.
            Assert.Equal(new[] { (new DateTime(2024, 6, 1), "10"), (new DateTime(2024, 6, 2), "12"), (new DateTime(2024, 6, 3), "14.5"), (new DateTime(2024, 6, 4), "-99999"), (new DateTime(2024, 6, 5), "-99999") }, rows);
        }

        [Fact]
        public void NewerSeriesByDays_GivesTheValuesOfTheAskedSection()
        {
            var s = NewSite("D200");
            // Readings of measurement type 5 on section 2 (section and type differ).
            foreach (var (at, value) in new[] { ("2024-06-01 08:00:00", 10.0), ("2024-06-02 08:00:00", 11.0) })
                _p.Exec("INSERT INTO time_series_data (gmt_event, asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, data_value) VALUES (@p0, @p1, 5, 2, 13, @p2)", at, s.motor, value);
            dynamic tsd = _p.Pdl._TSDconnectToken;
            tsd.connectMode = belmemex.util.ConnectionToken.connectionType.SQL_Authentication;
            tsd.Server = "127.0.0.1," + _p.Port;
            tsd.Database = ProgramComponents.Database;
            tsd.Login = "sa";
            tsd.Password = SqlServerStandIn.StandInFixture.Password;
            tsd.useDynamicPort = false;
            // Here 2 is both the section and the number of days; the start text lies before the
            // first reading.
            var series = _p.ProcessLayer.TimeSeries_interface.getNewerSeriesByDays(s.motor.ToString(), 5, 2, 13, 2, "2024-05-31T00:00:00", 0, 0);
            var xml = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String((string)series.data));
            var values = System.Xml.Linq.XDocument.Parse(xml).Root.Elements().Select(e => (string)e.Element("Value")).ToArray();
            // One value a day, in day order: 10, then 11.
            Assert.Equal(new[] { "10", "11" }, values);
        }

        [Fact]
        public void WatchlistFill_GivesTheListAndItsAssetsInOrder()
        {
            var s = NewSite("L200");
            Guid pump = Guid.NewGuid(), agent = Guid.NewGuid();
            _p.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, 'Feed pump', 3, 1)", pump, s.site);
            _p.Exec("INSERT INTO agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, rstat_type_code) VALUES (@p0, 'Wendy Lister', '0000000000000000', 1, 3, 1)", agent);
            _p.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, rstat_type_code) VALUES (@p0, 'wl', 1)", agent);
            string items = "<NewDataSet>" +
                "<item><asset_org_site>" + s.site + "</asset_org_site><asset_UUID>" + s.motor + "</asset_UUID><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><ordering_seq>2</ordering_seq></item>" +
                "<item><asset_org_site>" + s.site + "</asset_org_site><asset_UUID>" + pump + "</asset_UUID><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><ordering_seq>1</ordering_seq></item></NewDataSet>";
            // Watch list 81 belongs to the agent above and lists its items as ASCII bytes of the
            // XML.
            _p.Exec("INSERT INTO belmemex_watch_list (watch_list_id, belmemex_agent_uuid, name, is_shared, site_code, data_value, gmt_created, gmt_last_updated, rstat_type_code) VALUES (81, @p0, 'Line 1 motors', 1, @p1, @p2, '2024-04-01', '2024-04-02', 1)",
                agent, s.site, System.Text.Encoding.ASCII.GetBytes(items));
            var fill = _p.ProcessLayer.Watchlist_interface.getWatchlistFill("81");
            Assert.Equal("Line 1 motors", (string)fill.oWatchlistBase.Name);
            // The pump, with ordering_seq 1, comes before the motor, with 2.
            Assert.Equal(new[] { pump, s.motor }, ((System.Collections.IEnumerable)fill.oAssets).Cast<dynamic>().Select(a => (Guid)a.asset_UUID).ToArray());
        }

        [Fact]
        public void WatchlistFill_GivesEachAssetItsOwnTagAndCircuit_InNumericOrder()
        {
            var s = NewSite("L300");
            Guid pump = Guid.NewGuid(), agent = Guid.NewGuid();
            // Gives the motor its own user tag and circuit, which the watch list must report.
            _p.Exec("UPDATE asset SET lc_user_as_tag = 'M-1', lc_circuit = 'MCC 1' WHERE UUID = @p0", s.motor);
            _p.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code, lc_user_as_tag, lc_circuit) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, 'Feed pump', 3, 1, 'P-9', 'MCC 2')", pump, s.site);
            _p.Exec("INSERT INTO agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, rstat_type_code) VALUES (@p0, 'Wendy Lister', '0000000000000000', 1, 3, 1)", agent);
            // The logon differs from the one in the earlier watch-list test.
            _p.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, rstat_type_code) VALUES (@p0, 'wl3', 1)", agent);
            string items = "<NewDataSet>" +
                "<item><asset_org_site>" + s.site + "</asset_org_site><asset_UUID>" + s.motor + "</asset_UUID><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><ordering_seq>10</ordering_seq></item>" +
                "<item><asset_org_site>" + s.site + "</asset_org_site><asset_UUID>" + pump + "</asset_UUID><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><ordering_seq>9</ordering_seq></item></NewDataSet>";
            _p.Exec("INSERT INTO belmemex_watch_list (watch_list_id, belmemex_agent_uuid, name, is_shared, site_code, data_value, gmt_created, gmt_last_updated, rstat_type_code) VALUES (83, @p0, 'Line 3 motors', 1, @p1, @p2, '2024-04-01', '2024-04-02', 1)",
                agent, s.site, System.Text.Encoding.ASCII.GetBytes(items));
            var fill = _p.ProcessLayer.Watchlist_interface.getWatchlistFill("83");
            // Each asset keeps its own UserTag and Circuit, and the pump (9) comes before the
            // motor (10).
            Assert.Equal(new[] { (pump, "P-9", "MCC 2"), (s.motor, "M-1", "MCC 1") },
                ((System.Collections.IEnumerable)fill.oAssets).Cast<dynamic>().Select(a => ((Guid)a.asset_UUID, (string)a.UserTag, (string)a.Circuit)).ToArray());
        }
}
}
