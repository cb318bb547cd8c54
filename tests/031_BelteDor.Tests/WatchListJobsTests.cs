/*
 * Reads watch lists through WatchListBL in two ways. The first groups lists under their sites. The
 * second opens one list, whose data_value holds an XML DataSet of items naming each asset's site,
 * UUID and ordering_seq. From those items the BL builds asset rows carrying the asset name,
 * location and condition change time. The tests share the analyst database, so each one picks out
 * its own rows by site code or list id.
 */
using System;
using System.Linq;
using System.Text;
using BelteDor.AssetManager;
using Xunit;

namespace BelteDor.Tests
{
    /// <summary>The Analyst GUI's watch lists by site: WatchListBL over WatchListDAL over the data layer.</summary>
    [Collection("analyst")]
    public class WatchListJobsTests
    {
        readonly AnalystFixture _f;

        public WatchListJobsTests(AnalystFixture f)
        {
            _f = f;
        }

        [Fact]
        public void WatchListsAreGroupedUnderTheirSitesByName()
        {
            var watchLists = new WatchListBL(new LantaNor.AssetManager.WatchListDAL());
            string agent = _f.AddAgent("wl", "Wendy", "Lister");
            // user_tag_ident has a trailing space and name has none; the expected site Name,
            // "North plant", has no trailing space.
            _f.Exec("INSERT INTO site (site_code, user_tag_ident, name, rstat_type_code) VALUES ('W1', 'North plant ', 'North plant', 1)");
            // An empty NewDataSet is enough here, because this test checks only the list's header
            // fields; description is NULL on purpose.
            _f.Exec("INSERT INTO belmemex_watch_list (watch_list_id, belmemex_agent_uuid, name, description, is_shared, site_code, data_value, gmt_created, gmt_last_updated, rstat_type_code) VALUES (71, @p0, 'Critical pumps', NULL, 1, 'W1', @p1, '2024-04-01', '2024-04-02', 1)",
                agent, Encoding.ASCII.GetBytes("<NewDataSet />"));

            // The result is filtered to W1 because other tests add sites to the same database.
            var site = watchLists.GetSitesWatchLists().Single(s => s.SiteCode == "W1");

            Assert.Equal("North plant", site.Name);
            var list = Assert.Single(site.WatchLists);
            Assert.Equal(71, list.Id);
            Assert.Equal("Critical pumps", list.Name);
            // Logon is the agent's logon given to AddAgent, which is joined in from the agent row.
            Assert.Equal("wl", list.Logon);
            Assert.True(list.IsShared);
            Assert.Equal(agent, list.AgentId.ToUpper());
        }

        [Fact]
        public void AWatchListListsItsAssetsInOrderWithTheirLocation()
        {
            var watchLists = new WatchListBL(new LantaNor.AssetManager.WatchListDAL());
            string agent = _f.AddAgent("wa", "Walt", "Asset");
            string pump = _f.AddAsset("W2", "Feed pump"), fan = _f.AddAsset("W2", "Cooling fan");
            // Only the pump gets a location; the fan's location is expected as an empty string,
            // not null.
            _f.Exec("UPDATE asset SET lc_location = 'Building 3 / Line 1' WHERE UUID = @p0", pump);
            // Each has been tested: the list reads the last test dates and health changes of its assets.
            foreach (string asset in new[] { pump, fan })
                _f.Exec("INSERT INTO belmemex_test_event (asset_UUID, gmt_event, test_type_id, belmemex_as_sect_id, asset_org_site, belmemex_tech_class_id) VALUES (@p0, '2024-03-05 06:07:08', 1, 1, 'W2', 1)",
                    asset);
            // The fan is listed first with ordering_seq 2 and the pump second with 1. The expected
            // result keeps this XML order (Cooling fan, Feed pump; orders 2, 1), not the
            // ordering_seq order.
            string items = "<NewDataSet>" +
                "<item><asset_org_site>W2</asset_org_site><asset_UUID>" + fan + "</asset_UUID><ordering_seq>2</ordering_seq></item>" +
                "<item><asset_org_site>W2</asset_org_site><asset_UUID>" + pump + "</asset_UUID><ordering_seq>1</ordering_seq></item></NewDataSet>";
            _f.Exec("INSERT INTO belmemex_watch_list (watch_list_id, belmemex_agent_uuid, name, is_shared, site_code, data_value, gmt_created, gmt_last_updated, rstat_type_code) VALUES (72, @p0, 'Line 1', 0, 'W2', @p1, '2024-04-01', '2024-04-02', 1)",
                agent, Encoding.ASCII.GetBytes(items));

            // The list is fetched by its fixed id 72, which was inserted above as not shared at
            // site W2.
            var list = watchLists.GetWatchlist(72);

            Assert.Equal(new[] { "Cooling fan", "Feed pump" }, list.Assets.Select(a => a.UserTagIdent).ToArray());
            Assert.Equal(new[] { 2, 1 }, list.Assets.Select(a => a.Order).ToArray());
            Assert.Equal("Building 3 / Line 1", list.Assets.Single(a => a.AssetUUID.ToUpper() == pump).Location);
            Assert.Equal("", list.Assets.Single(a => a.AssetUUID.ToUpper() == fan).Location);
            // The expected time is not the gmt_event written above, so LastConditionCodeChange
            // does not come from those test event rows.
            Assert.Equal(new DateTime(2024, 2, 1, 9, 10, 11), list.Assets[0].LastConditionCodeChange);
        }
    }
}
