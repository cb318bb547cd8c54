/*
 * FaultZoneTag records, as text, the asset and test behind one FaultZoneDetails row;
 * FaultZoneSummary declares no fields.
 */
namespace ProcessLayerDef
{
    public class FaultZoneSummary
    {
        public FaultZoneSummary() { }
    }
    /// <summary>
    /// Diagnostic.Source without AssetUUID, plus BelmemexMlocBaseTypeId, Value and AssetId.
    /// </summary>
    public class FaultZoneTag
    {
        public string BelmemexMlocBaseTypeId { get; set; }
        public string Value { get; set; }
        public string AssetOrgSite { get; set; }
        public string AssetId { get; set; }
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
        public string MaxOfGmtEvent { get; set; }
        public string TestTypeLabel { get; set; }
    }
}
