/*
 * Exercises the data routes end to end over HTTP. Each test seeds rows with _site.Exec, requests
 * one route through Get, and checks chosen fields of the JSON answer. Get requires a 200 status
 * and undoes the double encoding of the body. Every test in the "site" collection shares one
 * ApiSite fixture, so each test seeds its own site code and new Guids. NewMotor builds the site,
 * line, motor and test event that the later tests start from.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Http;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Xunit;

namespace ProcessLayerAPI.Tests
{
    /// <summary>The data routes the desktop client reads in web-services mode, answered from the database through component "processlayer".</summary>
    [Collection("site")]
    public class RouteTests
    {
        /// <summary>
        /// The single ApiSite instance that xUnit hands to every test class in the "site"
        /// collection.
        /// </summary>
        readonly ApiSite _site;
        public RouteTests(ApiSite site) { _site = site; }

        /// <summary>The body of a data route: a JSON string that holds the serialized answer (the client reads it with ReadAsAsync&lt;string&gt;).</summary>
        JObject Get(string route)
        {
            // Blocks on .Result because these facts are synchronous; a status other than OK fails
            // the test before the body is read.
            HttpResponseMessage response = _site.Client.GetAsync(route).Result;
            Assert.Equal(HttpStatusCode.OK, response.StatusCode);
            // Two parses: DeserializeObject<string> strips the outer JSON string literal, and
            // JObject.Parse reads the text inside it. A body such as "{\"Token\":\"x\"}" wrapped
            // in quotes becomes the object {Token: x}.
            return JObject.Parse(JsonConvert.DeserializeObject<string>(response.Content.ReadAsStringAsync().Result));
        }

        [Fact]
        public void SiteCondition_CountsTheSitesAssetsByClassAndHealthLevel()
        {
            Guid line = Guid.NewGuid(), motor = Guid.NewGuid();
            _site.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, name, rstat_type_code) VALUES ('W100', 7, 401, 'W100', 'W100', 1)");
            _site.Exec("INSERT INTO segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) VALUES (@p0, '000003F0066FD34F', 0, 1, 'Line 1', 'Line 1', 1, 0)", line);
            _site.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES ('W100', @p0, 1)", line);
            // The asset's as_type_code 1 and lc_health_level_id 2 are what the asserts below find
            // as the "Motor" class and health scale "2".
            _site.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, 'W100', 'Fan motor', 2, 1)", motor);
            // Gives the motor a test event, so it takes part in the health counts.
            _site.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, lc_test_status) VALUES (@p0, '2024-03-01 10:00:00', 13, 1, 'W100', 1, 1, 1)", motor);
            // Mounts the motor on the line, which ties it to W100 through segment_on_site.
            _site.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, rstat_type_code, asset_org_site) VALUES (@p0, @p1, '2024-01-01', 1, 'W100')", motor, line);

            JObject condition = Get("api/Site/SiteCondition/W100/0");
            // Counts come back as strings, so "1" is compared as text. Single fails on zero
            // matches and on several matches, so a duplicated class entry also fails the test.
            Assert.Equal("1", (string)condition["AssetClasses"].Single(c => (string)c["Tag"] == "Motor")["Count"]);
            Assert.Equal("1", (string)condition["AssetConditions"].Single(c => (string)c["HealthScale"] == "2")["Count"]);
        }
    

        [Fact]
        public void SiteLayout_GivesTheSegmentTreeOfTheSite()
        {
            Guid plant = Guid.NewGuid(), line = Guid.NewGuid();
            _site.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, name, rstat_type_code) VALUES ('W200', 7, 402, 'W200', 'W200', 1)");
            foreach (var sg in new[] { (plant, "Plant"), (line, "Line 1") })
            {
                // Each segment's name is passed as @p1 and used for both user_tag_ident and name.
                _site.Exec("INSERT INTO segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) VALUES (@p0, '000003F0066FD34F', 0, 1, @p1, @p1, 1, 0)", sg.Item1, sg.Item2);
                _site.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES ('W200', @p0, 1)", sg.Item1);
            }
            // Makes the plant the parent of the line; both are still linked to the site directly.
            _site.Exec("INSERT INTO segment_child (segment_uuid, child_segment_uuid, rstat_type_code, ordering_seq) VALUES (@p0, @p1, 1, 1)", plant, line);

            JObject layout = Get("api/SiteLayout/W200");
            Assert.Equal(1, (int)layout["Message"]["Success"]);
            // Assert.Single requires exactly one entry: the layout lists the line under its parent
            // link, not the plant as a separate entry.
            JToken segment = Assert.Single(layout["oSegment"]);
            Assert.Equal("Line 1", (string)segment["Tag"]);
            // Guid.ToString gives lowercase text, so the comparison ignores case and accepts the
            // server's Guid text in either case.
            Assert.Equal(line.ToString(), (string)segment["oChildLink"]["SegmentUUID"], StringComparer.OrdinalIgnoreCase);
        }

        [Fact]
        public void TokenRequest_GivesTheTokenOfTheCredentials()
        {
            JObject login = Get("api/Security/TokenRequest/wl;secret");
            string expected;
            using (var sha = System.Security.Cryptography.SHA256.Create())
                expected = Convert.ToBase64String(sha.ComputeHash(System.Text.Encoding.ASCII.GetBytes("wl;secret")));
            Assert.Equal(expected, (string)login["Token"]);
        }

        [Fact]
        public void RecentSeriesByDays_GivesTheAssetsDailyValues_FromItsFirstReadingsDay()
        {
            Guid motor = Guid.NewGuid();
            // Three readings: one on the first day and two on the second.
            foreach (var (at, value) in new[] { ("2024-06-01 08:00:00", 10.0), ("2024-06-02 08:00:00", 11.0), ("2024-06-02 16:00:00", 13.0) })
                _site.Exec("INSERT INTO time_series_data (gmt_event, asset_UUID, belmemex_mloc_type_id, belmemex_as_sect_id, test_type_id, data_value) VALUES (@p0, @p1, 5, 1, 13, @p2)", at, motor, value);

            // After the asset come measurement type 5, section 1 and test type 13, matching the
            // seeded rows. The 3 that follows matches the three daily rows expected below.
            JObject series = Get("api/timeseries/recentseriesbydays/asset/" + motor + "/5/1/13/3/1/NA/0/0");
            // The data field holds Base64 of UTF-8 XML. Each child of the root is one day, with
            // og_interval and Value.
            var rows = System.Xml.Linq.XDocument.Parse(System.Text.Encoding.UTF8.GetString(Convert.FromBase64String((string)series["data"]))).Root.Elements()
                .Select(e => (DateTime.Parse((string)e.Element("og_interval")), (string)e.Element("Value"))).ToList();
            // The second day averages its two readings, (11 + 13) / 2 = 12. The third day has no
            // reading and gets -99999.
            Assert.Equal(new[] { (new DateTime(2024, 6, 1), "10"), (new DateTime(2024, 6, 2), "12"), (new DateTime(2024, 6, 3), "-99999") }, rows);
        }

        /// <summary>A motor on a line of a site, with one MCE test, rows as the program writes them.</summary>
        Guid NewMotor(string site, int site_id)
        {
            Guid line = Guid.NewGuid(), motor = Guid.NewGuid();
            // Site code and site_id are parameters, so each caller gets a site of its own.
            _site.Exec("INSERT INTO site (site_code, enterprise_id, site_id, user_tag_ident, name, rstat_type_code) VALUES (@p0, 7, @p1, @p0, @p0, 1)", site, site_id);
            _site.Exec("INSERT INTO segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, name, rstat_type_code, is_virtual) VALUES (@p0, '000003F0066FD34F', 0, 1, 'Line 1', 'Line 1', 1, 0)", line);
            _site.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES (@p0, @p1, 1)", site, line);
            _site.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, @p1, 'Fan motor', 2, 1)", motor, site);
            _site.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id, measurement_source, lc_test_status) VALUES (@p0, '2024-05-02 08:30:00', 13, 1, @p1, 1, 1, 1)", motor, site);
            _site.Exec("INSERT INTO asset_on_segment (asset_UUID, segment_uuid, gmt_installed, rstat_type_code, asset_org_site) VALUES (@p0, @p1, '2024-01-01', 1, @p2)", motor, line, site);
            // Only the motor's Guid is returned; callers never need the line.
            return motor;
        }

        [Fact]
        public void NameplateSummary_GivesTheAssetsTagAndType()
        {
            Guid motor = NewMotor("W300", 403);
            JObject summary = Get("api/Asset/NPSummary/W300/" + motor);
            Assert.Equal(1, (int)summary["oMessage"]["Success"]);
            Assert.Equal("Fan motor", (string)summary["oAsset"]["Tag"]);
            Assert.Equal("1", (string)summary["oAsset"]["oAssetType"]["AssetTypeCode"]);
        }

        [Fact]
        public void LastTestEvents_GiveTheLastMceTest()
        {
            Guid motor = NewMotor("W400", 404);
            JObject last = Get("api/Test/TestEvents/W400/" + motor);
            Assert.Equal(1, (int)last["oAPIMessage"]["Success"]);
            JToken mce = last["oMeasurement"].Single(m => (string)m["oTechClassType"]["Tag"] == "MCE");
            // Recorded must equal the time of the test event NewMotor seeded.
            Assert.Equal(new DateTime(2024, 5, 2, 8, 30, 0), DateTime.Parse((string)mce["Recorded"]));
        }

        [Fact]
        public void FaultZones_OfAMotorWithoutResults_AreItsTypesZones_NotTested_WithTheAssetsInfo()
        {
            Guid motor = NewMotor("W500", 405);
            JObject zones = Get("api/Diagnostic/Asset/W500/" + motor + "/FaultZone");
            Assert.Equal(1, (int)zones["Success"]);
            // With no results seeded, the motor type's five zones come back in this order, each
            // "Not Tested". Joining zone and condition lets one ordered comparison check both.
            Assert.Equal(new[] { "Stator|Not Tested", "Insulation|Not Tested", "Power Circuit|Not Tested", "Air Gap|Not Tested", "Power Quality|Not Tested" },
                zones["Abstract"].Select(z => (string)z["FaultZone"] + "|" + (string)z["Condition"]).ToArray());
            Assert.Equal("Fan motor", (string)zones["AssetInfo"]["AssetName"]);
        }

        [Fact]
        public void WatchlistFill_GivesTheListAndItsAssetsInOrder()
        {
            Guid motor = NewMotor("W600", 406), pump = Guid.NewGuid(), agent = Guid.NewGuid();
            _site.Exec("INSERT INTO asset (UUID, as_type_code, as_db_site, as_db_id, asset_org_site, user_tag_ident, lc_health_level_id, rstat_type_code) VALUES (@p0, 1, 'BELMEMEX', 1, 'W600', 'Feed pump', 3, 1)", pump);
            _site.Exec("INSERT INTO agent (agent_uuid, name, agent_db_site, agent_db_id, agent_type_code, rstat_type_code) VALUES (@p0, 'Wendy Lister', '0000000000000000', 1, 3, 1)", agent);
            _site.Exec("INSERT INTO belmemex_agent (agent_uuid, logon, rstat_type_code) VALUES (@p0, 'wl', 1)", agent);
            // The list's items are an XML dataset kept as bytes in data_value. The motor carries
            // ordering_seq 2 and the pump 1, so the expected order reverses the XML order.
            string items = "<NewDataSet>" +
                "<item><asset_org_site>W600</asset_org_site><asset_UUID>" + motor + "</asset_UUID><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><ordering_seq>2</ordering_seq></item>" +
                "<item><asset_org_site>W600</asset_org_site><asset_UUID>" + pump + "</asset_UUID><as_db_site>BELMEMEX</as_db_site><as_db_id>1</as_db_id><ordering_seq>1</ordering_seq></item></NewDataSet>";
            // The list belongs to the agent seeded above, through belmemex_agent_uuid.
            _site.Exec("INSERT INTO belmemex_watch_list (watch_list_id, belmemex_agent_uuid, name, is_shared, site_code, data_value, gmt_created, gmt_last_updated, rstat_type_code) VALUES (91, @p0, 'Line 1 motors', 1, 'W600', @p1, '2024-04-01', '2024-04-02', 1)",
                agent, System.Text.Encoding.ASCII.GetBytes(items));

            JObject fill = Get("api/Watchlist/Fill/91");
            Assert.Equal("Line 1 motors", (string)fill["oWatchlistBase"]["Name"]);
            // The pump comes before the motor: assets are ordered by ordering_seq, not by their
            // place in the XML.
            Assert.Equal(new[] { pump, motor }, fill["oAssets"].Select(a => (Guid)a["asset_UUID"]).ToArray());
        }
}
}
