using System;
using System.Collections.Generic;
using System.Xml;
using System.IO;
using System.Data;

namespace ZenroLin.AssetManager
{
    /// <summary>
    /// Watch list record built from a database row; the optional pending and XML columns are read
    /// only when present.
    /// </summary>
    public class WatchList
    {
        public WatchList() { }

        public WatchList(DataRow row)
        {          
            // Stays 0 when the column is absent or null.
            int isPendingind = 0;

            if (row.Table.Columns.Contains("lc_IsPending"))
            {
                 Object t = row["lc_IsPending"];

                 if (t == DBNull.Value)
                     isPendingind = 0;
                 else
                     isPendingind = int.Parse(t.ToString());
            }

            // Required columns are cast directly and throw if null or of another type; only
            // description accepts null.
            Id = (int)row["watch_list_id"];
            AgentId = (string)row["belmemex_agent_uuid"];
            // Date text is parsed with the current culture, so the stored format must match it.
            DateCreated = DateTime.Parse(row["gmt_created"].ToString());
            Description = row["description"] == DBNull.Value ?
                "" : (string)row["description"];            
            IsShared = (Boolean)row["is_shared"];
            Name = (string)row["watch_list_name"];
            Logon = (string)row["logon"];
            DateLastUpdated = DateTime.Parse(row["gmt_last_updated"].ToString());
            IsPending = isPendingind;

            // A null data_value throws InvalidCastException on the string cast.
            if(row.Table.Columns.Contains("data_value"))
            {
                DataValue = new System.Data.DataSet();
                // DTD processing is prohibited, so XML carrying a DTD throws instead of being
                // expanded.
                DataValue.ReadXml(new XmlTextReader(new StringReader((string)row["data_value"])) { DtdProcessing = DtdProcessing.Prohibit });
            }
   
            // Keeps a reference to the data set that owns the row, not a copy.
            WatchlistDS = row.Table.DataSet;
        }

        /// <summary>
        /// Gets or sets the WatchList ID
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// Gets or sets the AgentId
        /// </summary>
        public String AgentId { get; set; }

        /// <summary>
        /// Gets or sets the DateCreated
        /// </summary>
        public DateTime DateCreated { get; set; }

        /// <summary>
        /// Gets or sets the Watchlist Name
        /// </summary>
        public String Name { get; set; }

        /// <summary>
        /// Gets or sets the Watchlist Description
        /// </summary>
        public String Description { get; set; }

        /// <summary>
        /// Gets or sets the Shared Indicator
        /// </summary>
        public Boolean IsShared { get; set; }

        /// <summary>
        /// Gets or sets the DateLastUpdated
        /// </summary>
        public DateTime DateLastUpdated { get; set; }

        /// <summary>
        /// Gets or sets the Logon
        /// </summary>
        public String Logon { get; set; }

        /// <summary>
        /// Gets or sets the IsPending
        /// </summary>
        public int IsPending { get; set; }

        /// <summary>
        /// Gets or sets the DataValue
        /// </summary>
        public DataSet DataValue { get; set; }

        /// <summary>
        /// Gets or sets the List of Watchlist Assets
        /// </summary>
		public IList<WatchlistAsset> Assets { get; set; }

        /// <summary>
        /// Gets or sets the Recordset
        /// </summary>
		public DataSet WatchlistDS { get; set; }
    }
}
