/*
 * Describes a fault-zone result: FaultZone extends APIMessage with summary rows (Abstract),
 * per-test rows (Details) and the asset's identity (AssetInfo). Each Details row carries a Source
 * holding the asset and test fields it came from. The helper classes sit directly in
 * ProcessLayerDef.Diagnostic, not inside FaultZone. All members are plain properties that start
 * null, including both lists.
 */
using System;
using System.Collections.Generic;

namespace ProcessLayerDef.Diagnostic
{
    public class FaultZone : ProcessLayerDef.APIMessage
    {
        public List<ProcessLayerDef.Diagnostic.Abstract> Abstract{ get; set; }

        public List<ProcessLayerDef.Diagnostic.Details> Details{ get; set; }

        public ProcessLayerDef.Diagnostic.AssetInfo AssetInfo { get; set; } 

    }
        public class Abstract
        {
            public string FaultZone { get; set; }
            public string Condition { get; set; }
            public string BackColor { get; set; }
            public string ForeColor { get; set; }
            /// <summary>
            /// A bool here, while Details.Bold and FaultZoneAbstract.Bold are strings, so copying
            /// between them needs conversion.
            /// </summary>
            public Boolean Bold { get; set; }
            public string FaultZone_ID { get; set; }
            public string SeverityRank { get; set; }
        }

        public class Details
        {
             /// <summary>
             /// Holds the zone name next to FaultZoneId; TestTypeLabel and TestTypeID appear here
             /// and again in Source.
             /// </summary>
             public string FaultZone { get; set; }
            public string TestTypeName { get; set; }
            public string FaultZoneId { get; set; }
            public string SubZone { get; set; }
            public string BackColor { get; set; }
            public string Value { get; set; }
            public string TestTypeLabel { get; set; }
            public string belmemex_mloc_base_type_id { get; set; }
            public string TestDate { get; set; }
            public string ForeColor { get; set; }
            public string Bold { get; set; }
            public string TestTypeID { get; set; }
            public string mlocUUID { get; set; }
            public string tech_class_name { get; set; }
            public ProcessLayerDef.Diagnostic.Source Source { get; set; }
        }

        public class AssetInfo
        {
            public string AssetName { get; set; }
            public string AssetLocation { get; set; }
            public string AssetOrgSite { get; set; }

            public string AssetUUID { get; set; }

            public string AssetTypeId { get; set; }

            public string LcAaTmpId { get; set; }
            public string AsDbId { get; set; }
            public string AsDbSite { get; set; }

            public string AsTypeCode { get; set; }
            public string UserAssetId { get; set; }

            public string UserAssetTypeId { get; set; }
    }

        /// <summary>
        /// Holds the same test identity fields as FaultZoneTag, with AssetUUID in place of that
        /// class's AssetId, BelmemexMlocBaseTypeId and Value.
        /// </summary>
        public class Source
        {
            public string AssetOrgSite { get; set; }
            public string AsDbSite { get; set; }
            public string AsDbId { get; set; }
            public string AsTypeCode { get; set; }
            public string AssetName { get; set; }
            public string BelmemexTechClassId { get; set; }
            public string TestTypeId { get; set; }
            public string BelmemexAsSectId { get; set; }
            public string BelmemexAsSectName { get; set; }
            public string BelmemexClassName { get; set; }
            public string TestName { get; set; }
            /// <summary>
            /// Kept as text, like every field here, so any date format passes through unchanged.
            /// </summary>
            public string MaxOfGmtEvent { get; set; }
            public string TestTypeLabel { get; set; }
            public string AssetUUID { get; set; }
        }
}
