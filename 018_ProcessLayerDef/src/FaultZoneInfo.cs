/*
 * String-only shapes for fault-zone output: summary rows, detail rows that each carry a
 * FaultZoneTag, an MLoc list and merged zone rows. Every list starts null.
 */
using System.Collections.Generic;

namespace ProcessLayerDef
{
    public class FaultZoneAbstract
    {
        public string FaultZone { get; set; }
        public string Condition { get; set; }
        public string BackColor { get; set; }
        public string ForeColor { get; set; }
        /// <summary>
        /// Text here, unlike the bool Diagnostic.Abstract.Bold.
        /// </summary>
        public string Bold { get; set; }
        public string FaultZone_Id { get; set; }
        public string SeverityRank { get; set; }
    }

    public class FaultZoneDetails
    {
        public string FaultZoneId { get; set; }
        public string SubZone { get; set; }
        public string BackColor { get; set; }
        public string Value { get; set; }
        public string TestTypeLabel { get; set; }
        public string BelmemexMlocBaseTypeId { get; set; }
        public FaultZoneTag FaultZoneTag { get; set; }
    }

    public class FaultZoneInfo
    {
        public List<FaultZoneDetails> FaultZoneDetails { get; set; }
        public List<FaultZoneAbstract> FaultZoneAbstract { get; set; }

        public List<MLoc> MLocList { get; set; }

        public List<QBelmemexFaultZone> QBelmemexFaultZoneList { get; set; }
    }
    /// <summary>
    /// Has the same three fields as Diagnostic.MlocBaseType, without its DataRow constructor.
    /// </summary>
    public class MLoc
    {
        public string BelmemexMlocBaseTypeId { get; set; }
        public string BelmemexMlocTypeName { get; set; }
        public string Description { get; set; }
    }
    /// <summary>
    /// Joins the fields of Diagnostic.FaultZoneList and FzRecommendation into one row, so each zone
    /// holds one severity and one recommendation.
    /// </summary>
    public class QBelmemexFaultZone
    {
        public string FaultZoneId { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string SeverityRank { get; set; }
        public string Recommendation { get; set; }
    }
}
