/*
 * Turns DataSet query results into fault-zone lists for a response. The row constructors copy
 * named columns as text, and FaultZoneMessage's full constructor first indexes description rows by
 * id, then walks the list tables, attaching a matching description or an empty string.
 * Recommendations are copied row for row without filtering. Neither constructor touches the
 * inherited status fields, so they stay at their defaults.
 */
using System.Collections.Generic;
using System.Data;
using System;

namespace ProcessLayerDef.Diagnostic
{
    public class FaultZoneList
    {
        public FaultZoneList() { }
        /// <summary>
        /// Convert.ToString turns DBNull into an empty string; a missing column makes the row
        /// indexer throw.
        /// </summary>
        public FaultZoneList(DataRow row, string fzDescription)
        {
            FaultZoneId = Convert.ToString(row["faultzone_id"]);
            Name = Convert.ToString(row["name"]);
            Description = fzDescription;
        }

        public string FaultZoneId { get; set; }

        public string Name { get; set; }

        public string Description { get; set; }
    }

    public class FzRecommendation
    {
        public FzRecommendation() { }
        /// <summary>
        /// Each column is read as text, so a numeric severity_rank of 3 becomes "3".
        /// </summary>
        public FzRecommendation(DataRow row)
        {
            SeverityRank = Convert.ToString(row["severity_rank"]);
            Recommendation = Convert.ToString(row["recommendation"]);
            FaultZoneId = Convert.ToString(row["faultzone_id"]);
        }
        public string SeverityRank { get; set; }

        public string Recommendation { get; set; }

        public string FaultZoneId { get; set; }
    }

    public class MlocBaseType
    {
        public MlocBaseType() { }
        public MlocBaseType(DataRow row, string mlocDescription)
        {
            belmemexMlocBaseTypeId = Convert.ToString(row["belmemex_mloc_base_type_id"]);
            belmemexMlocTypeName = Convert.ToString(row["belmemex_mloc_type_name"]);
            Description = mlocDescription;
        }
        public string belmemexMlocBaseTypeId { get; set; }
        public string belmemexMlocTypeName { get; set; }
        public string Description { get; set; }
    }

    public class FaultZoneMessage : APIMessage
    {
        /// <summary>
        /// Starts with three empty lists so callers can add to them without null checks.
        /// </summary>
        public FaultZoneMessage()
        {
            FaultZone = new List<FaultZoneList>();
            Recommendation = new List<FzRecommendation>();
            MlocBaseType = new List<MlocBaseType>();
        }
        /// <summary>
        /// A table name not present in its DataSet gives a null table, so reading its Rows throws.
        /// </summary>
        public FaultZoneMessage(DataSet faultZoneMsg, DataSet mlocBaseTypeDescDS, DataSet mlocBaseTypeListDS, DataSet dsFaultZoneList, string fzDescTblName, string fzRecTblName, string _mlocDescTblName)
        {
            // Keys are the ids as text, so an int 4 and a string "4" match. For example,
            // descriptions for ids 3 and 5 with list rows 3 and 4 give zone 3 its text and zone 4
            // an empty one.
            Dictionary<string, string> fzDescDictList = new Dictionary<string, string>();
            foreach (DataRow faultZoneRow in faultZoneMsg.Tables[fzDescTblName].Rows)
            {
                fzDescDictList.Add(Convert.ToString(faultZoneRow["faultzone_id"]), Convert.ToString(faultZoneRow["description"]));
            }

            FaultZone = new List<FaultZoneList>();
            // Output order follows this table, not the description table, and rows with no
            // description are still kept.
            foreach (DataRow row in dsFaultZoneList.Tables["q_belmemex_faultzone_list"].Rows)
            {
                // Will Be Used For The Description (Logic Is Part Of Legacy Code No Clue As To Why)
                string key = Convert.ToString(row["faultzone_id"]);
                string value = "";
                if (fzDescDictList.ContainsKey(Convert.ToString(row["faultzone_id"])))
                {
                    value = fzDescDictList[key];
                }

                FaultZone.Add(new FaultZoneList(row, value));
            }

            Recommendation = new List<FzRecommendation>();
            // Every row is kept, in table order, including rows whose faultzone_id has no entry in
            // FaultZone.
            foreach (DataRow recommendationRow in faultZoneMsg.Tables[fzRecTblName].Rows)
            {
                Recommendation.Add(new FzRecommendation(recommendationRow));
            }

            Dictionary<string, string> MlocDescDictList = new Dictionary<string, string>();
            foreach (DataRow faultZoneRow in mlocBaseTypeDescDS.Tables[_mlocDescTblName].Rows)
            {
                // A duplicate belmemex_mloc_base_type_id throws here, just as with fault zone
                // descriptions.
                MlocDescDictList.Add(Convert.ToString(faultZoneRow["belmemex_mloc_base_type_id"]), Convert.ToString(faultZoneRow["description"]));
            }

            MlocBaseType = new List<MlocBaseType>();
            // Same matching as for fault zones: one MlocBaseType per list row, with an empty
            // description when the id is unknown.
            foreach (DataRow mlocBaseTypeDescRow in mlocBaseTypeListDS.Tables["q_belmemex_mloc_base_type_by_as_type_list"].Rows)
            {
                // Will Be Used For The Description (Logic Is Part Of Legacy Code No Clue As To Why)
                string belmemexMlocBaseTypeId = Convert.ToString(mlocBaseTypeDescRow["belmemex_mloc_base_type_id"]);
                string mlocDescription = "";
                if (MlocDescDictList.ContainsKey(belmemexMlocBaseTypeId))
                {
                    mlocDescription = MlocDescDictList[Convert.ToString(mlocBaseTypeDescRow["belmemex_mloc_base_type_id"])];
                }

                MlocBaseType.Add(new MlocBaseType(mlocBaseTypeDescRow, mlocDescription));
            }
        }
        public List<FaultZoneList> FaultZone { get; set; }

        public List<FzRecommendation> Recommendation { get; set; }

        public List<MlocBaseType> MlocBaseType { get; set; }
    }
}
