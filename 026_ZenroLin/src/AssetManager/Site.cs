/*
 * Holds a site's name, code, source row and watch lists; nothing here fills them, so all of them
 * start null.
 */
using System.Collections.Generic;
using System.Data;



namespace ZenroLin.AssetManager
{
    public class Site
    {
		public Site() { }
       
		public IList<WatchList> WatchLists { get; set; }
		public System.Data.DataRow SiteRow { get; set; }
		public string Name { get; set; }
		public string SiteCode { get; set; }

    }
}
