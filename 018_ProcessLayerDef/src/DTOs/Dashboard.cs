/*
 * Describes a dashboard for JSON with a preset UUID, a name, an info source and optional parts.
 * Members that ignore nulls are omitted only while null: type and healthAssessment start null and
 * are left out until set, while the two lists start empty and serialize as empty arrays.
 */
using System.Collections.Generic;
using Newtonsoft.Json;
using System.Net.Http;


namespace ProcessLayerDef.DTOs
{
    public class Dashboard
    {
        public string UUID = "9c4bf1dc-da2b-48e1-9b67-fbd707aba91b";
        public TextType shortName = new TextType();
        public InfoSource infoSource = new InfoSource();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public DashboardType type = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<DashboardAssociation> dashboardAssociations = new List<DashboardAssociation>();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public List<MeasurementLocation> measurementLocations = new List<MeasurementLocation>();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public HealthAssessmentDTO healthAssessment = null;

        public Dashboard() { }
    }
}
