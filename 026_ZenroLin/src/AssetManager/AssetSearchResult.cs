/*
 * Plain holder for one asset search hit: its org site and UUID, plus name, site code, parent site
 * and parent id.
 */
namespace ZenroLin.AssetManager
{
    public class AssetSearchResult
    {
		public string AssetOrgSite { get; set; }
		public string AssetUUID { get; set; }
       
		public string Name { get; set; }
		public string SiteCode { get; set; }
		public string ParentSite { get; set; }
		public string ParentId { get; set; }
    }
}
