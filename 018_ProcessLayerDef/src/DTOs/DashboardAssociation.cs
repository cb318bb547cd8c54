/*
 * Defines a dashboard association, following the schema in the block comment, together with the
 * DashboardType record it references. The association's type and dashboard start null and are
 * omitted from the JSON until set. A Dashboard holds associations and an association can hold a
 * Dashboard, so the two types nest inside each other.
 */
using Newtonsoft.Json;
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
/*
  <xs:complexType name="DashboardAssociation">
      <xs:sequence>
        <xs:element minOccurs="0" name="UUID" type="xs:string" />
        <xs:element minOccurs="0" name="dashboard" type="tns:Dashboard" />
        <xs:element minOccurs="0" name="type" type="tns:DashboardType" />
      </xs:sequence>
    </xs:complexType>
*/

    public class DashboardAssociation {
        public string UUID = "9c4bf1dc-da2b-48e1-9b67-fbd707aba91b";
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public DashboardType type = null;
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public Dashboard dashboard = null;

        public DashboardAssociation() { }
    }

    /// <summary>
    /// Type record used by dashboards, associations, measures and measurement locations; its name
    /// and info source are created up front, and its UUID starts as a preset string.
    /// </summary>
    public class DashboardType {
        public string UUID = "9c4bf1dc-da2b - HARDCODED";
        public TextType shortName = new TextType();
        public InfoSource infoSource = new InfoSource();

        public DashboardType() { }
    }
}
