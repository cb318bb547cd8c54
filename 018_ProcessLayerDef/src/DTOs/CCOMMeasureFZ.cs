/*
 * Holds a measured value with its unit of measure; both members are created up front, so the
 * setters only overwrite the text inside value.
 */
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
/*
  <xs:complexType name="CCOMMeasure">
      <xs:sequence>
        <xs:element minOccurs="0" name="unitOfMeasure" type="tns:DashboardType" />
        <xs:element minOccurs="0" name="value" type="tns:NumericType" />
      </xs:sequence*/

    public class CCOMMeasureFZ {
        public NumericType value = new NumericType();
        public DashboardType unitOfMeasure = new DashboardType();

        /// <summary>
        /// Formats with two decimals in the current culture, so 3.14159f becomes "3.14" and 2.5f
        /// becomes "2.50".
        /// </summary>
        public void setFloatValue(float _value)
        {
           value.AddString(string.Format("{0:0.00}", _value));
        }

        public void setStringValue(string _value)
        {
            value.AddString(_value);
        }

    }
}
