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
            _f.Exec("INSERT INTO site (site_code, user_tag_ident, name, rstat_type_code) VALUES ('W1', 'North plant ', 'North plant', 1)");
            _f.Exec("INSERT INTO belmemex_watch_list (watch_list_id, belmemex_agent_uuid, name, description, is_shared, site_code, data_value, gmt_created, gmt_last_updated, rstat_type_code) VALUES (71, @p0, 'Critical pumps', NULL, 1, 'W1', @p1, '2024-04-01', '2024-04-02', 1)",
                agent, Encoding.ASCII.GetBytes("<NewDataSet />"));

            var site = watchLists.GetSitesWatchLists().Single(s => s.SiteCode == "W1");

            Assert.Equal("North plant", site.Name);
            var list = Assert.Single(site.WatchLists);
            Assert.Equal(71, list.Id);
            Assert.Equal("Critical pumps", list.Name);
            Assert.Equal("wl", list.Logon);
            Assert.True(list.IsShared);
            Assert.Equal(agent, list.AgentId.ToUpper());
        }
    }
}
