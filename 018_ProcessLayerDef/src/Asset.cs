/*
 * Holds one asset's record: a Guid and org-site pair that identify it, descriptive text fields and
 * drive flags, plus links to its segment, type, health assessment, manufacturer, attributes and
 * measurements.
 */
using ProcessLayerDef.AssetSpace;
using ProcessLayerDef.AssetSpace.Segment;
using System;
using System.Collections.Generic;
namespace ProcessLayerDef {
    public class Asset
    {
        /// <summary>
        /// Together with AssetOrgSite, the only field TestEventInfo fills when it builds a bare
        /// asset key.
        /// </summary>
        public Guid asset_UUID;

        public string AssetOrgSite;
        public string AssetID;
        public string Tag;
        public string UserTag;
        public string Circuit;
        public string ModelCreated;
        public string AALocalAS;
        public string AATmpID;
        public string Criticality;
        public string GMTInstalled;
        public string Order;
        public bool DriveEnabled;
        public bool DriveAvailable;

        public Segment oSegment;
        public AssetType oAssetType;
        public BELMEMEXAssetType oBELMEMEXAssetType;
        public HealthAssessment oHealthAssessment;
        public Manufacturer oManuf;
        public List<AssetAttribute> oAttribute;

        public List<Measurement> oMeasurement;
    }
}
