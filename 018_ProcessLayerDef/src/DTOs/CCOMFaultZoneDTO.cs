/*
 * Defines the JSON shape of a fault-zone reply: CCOMFaultZoneDTORoot names it
 * getAssetsWithMeasurementEvents, whose CCOMData lists CCOMAssetFZ assets, each with properties, a
 * dashboard and health assessments. Dashboards and dashboard associations can point at each other,
 * but those links start null and are omitted while null. Most nested objects start constructed, so
 * writers can fill fields without creating parents.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace ProcessLayerDef.DTOs
{
    public class CCOMAssessmentTimeFZ
    {
        public CCOMDateTime assessed = new CCOMDateTime();
    }

    public class CCOMAssetFZ
    {
        public string UUID = "";
        public TextType shortName = new TextType();
        /// <summary>
        /// Newtonsoft writes the field name as the key, so this appears as infoSourse; renaming it
        /// changes the JSON.
        /// </summary>
        public InfoSource infoSourse = new InfoSource();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<CCOMProperties> properties = new List<CCOMProperties>();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public Dashboard dashBoard = new Dashboard();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<HealthAssessmentDTO> healthAssessment = new List<HealthAssessmentDTO>();
    }
    public class CCOMAssetFZRoot
    {
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<CCOMAssetFZ> assets = new List<CCOMAssetFZ>();
    }

    /// <summary>
    /// Wraps one asset under the key asset, where CCOMAssetFZRoot carries a list under assets.
    /// </summary>
    public class CCOMAssetSingleFZRoot
    {
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMAssetFZ asset = new CCOMAssetFZ();
    }
    public class CCOMDashboardFZ
    {
        public string UUID = "9c4bf1dc-da2b-48e1-9b67-fbd707aba91b";
        public string shortName = "Fault Zone 0";
        public InfoSource infoSource = new InfoSource();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMDashboardType type = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<CCOMDashboardAssociationFZ> dashboardAssociation = new List<CCOMDashboardAssociationFZ>();
    }

    public class CCOMDashboardAssociationFZ
    {
        public string UUID = "9c4bf1dc-da2b-48e1-9b67-fbd707aba91b";
        public string shortName = "Fault Zone 0";
        public InfoSource infoSource = new InfoSource();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMDashboardType type = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public CCOMDashboardFZ dashboard = null;
    }

    public class CCOMDashboardType
    {
        public string UUID = "9c4bf1dc-da2b - HARDCODED";
        public string shortName = "Fault Zone 0";
        public InfoSource infoSource = new InfoSource();
    }

    /// <summary>
    /// Same shape as CCOMAssetSingleFZRoot but without the attribute, so a null asset is written as
    /// null.
    /// </summary>
    public class CCOMDataObjectFZ
    {
        public CCOMAssetFZ asset = new CCOMAssetFZ();
    }

    public class CCOMFaultZoneDTO
    {
        public Param parameter = new Param();
        public CCOMAssetFZRoot CCOMData = new CCOMAssetFZRoot();
        public CCOMAPIMessage APIMessage = new CCOMAPIMessage();
    }


    public class CCOMFaultZoneDTORoot
    {
        public CCOMFaultZoneDTO getAssetsWithMeasurementEvents = new CCOMFaultZoneDTO();
    }
}
