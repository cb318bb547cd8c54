/*
 * Holds a watchlist's header record as public fields: a Guid UUID and otherwise strings. Flags
 * such as IsShared and lc_isPending and times such as gmt_date and gmt_last_updated are all kept
 * as text, and nothing here parses or checks them.
 */
using System;

namespace ProcessLayerDef.AssetSpace.Watchlist
{
    public class WatchlistBase
    {
        public Guid UUID;
        public string ID;
        public string Desc;
        public string IsShared;
        public string Name;
        public string SiteCode;
        public string CreatorAgentID;
        public string gmt_date;
        public string CreatorName;
        public string SiteName;
        public string rstat_type_code;
        public string lc_isPending;
        public string gmt_last_updated;
        public string last_upd_db_site;
        public string last_upd_db_id;
        public string logon;
        public string data_value;

        public WatchlistBase() { }
    }
}
