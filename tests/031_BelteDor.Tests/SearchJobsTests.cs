/*
 * Checks that SearchBL finds assets and segments of one site by a fragment of their name. It also
 * checks that an asset with the same name at another site is left out, and that the asset comes
 * before the segment in the results.
 */
using System;
using System.Linq;
using BelteDor.AssetManager;
using Xunit;

namespace BelteDor.Tests
{
    /// <summary>The Analyst GUI's search by name: SearchBL over SearchDAL over the data layer (assets and segments of a site).</summary>
    [Collection("analyst")]
    public class SearchJobsTests
    {
        readonly AnalystFixture _f;

        public SearchJobsTests(AnalystFixture f)
        {
            _f = f;
        }

        [Fact]
        public void AssetsAndSegmentsOfTheSiteAreFoundByPartOfTheirName()
        {
            var search = new SearchBL(new LantaNor.AssetManager.SearchDAL());
            string asset = _f.AddAsset("S2", "Fan Motor 9");
            // The same name at site S3 must not match; the assertion on exactly two names proves
            // the site filter.
            _f.AddAsset("S3", "Fan Motor 9");
            string parent = Guid.NewGuid().ToString().ToUpper(), bay = Guid.NewGuid().ToString().ToUpper();
            // The segment row alone does not place the segment at S2; that is done by the
            // segment_on_site row that follows.
            _f.Exec("INSERT INTO segment (segment_UUID, sg_db_site, sg_db_id, sg_type_code, user_tag_ident, rstat_type_code) VALUES (@p0, '000003F0066FD34F', 0, 1, 'Motor 9 bay', 1)", bay);
            _f.Exec("INSERT INTO segment_on_site (site_code, segment_UUID, rstat_type_code) VALUES ('S2', @p0, 1)", bay);
            // The parent UUID has no segment row of its own; it is only what found[1].ParentId
            // must report.
            _f.Exec("INSERT INTO segment_child (segment_uuid, child_segment_uuid, Segment_site, Segment_id, rstat_type_code) VALUES (@p0, @p1, 'S2', 8, 1)", parent, bay);

            var found = search.SearchSiteForAssetsByName("Motor 9", "S2");

            // "Motor 9" sits inside "Fan Motor 9" and at the start of "Motor 9 bay", so both
            // matches need a substring search, not a prefix search.
            Assert.Equal(new[] { "Fan Motor 9", "Motor 9 bay" }, found.Select(r => r.Name).ToArray());
            Assert.Equal(asset, found[0].AssetUUID.ToUpper());
            Assert.Equal("S2", found[0].SiteCode);
            Assert.Equal(parent, found[1].ParentId.ToUpper());
        }
    }
}
