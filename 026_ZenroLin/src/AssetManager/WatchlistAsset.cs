/*
 * Extends Asset with watch list fields. The row constructor fills only the base columns and sets
 * both segment keys to empty strings, while the parameterless one leaves them null.
 */
using System;
using System.Data;


namespace ZenroLin.AssetManager
{
	public class WatchlistAsset : Asset
	{
		public int Order { get; set; }
		public DateTime? LastTestTakenDate { get; set; }
		public DateTime? LastConditionCodeChange { get; set; }
		public string Criticality { get; set; }
		public string Location { get; set; }
	
		public string SegmentSite { get; set; }

		public string SegmentUUID { get; set; }
			   
		public WatchlistAsset(DataRow row)
			: base(row) 
		{			
			SegmentSite = "";
			SegmentUUID = "";
		}

		public WatchlistAsset() { }
	}
}
