/*
 * Describes a health level for JSON: an empty UUID, an info source, a name and a health scale held
 * as numeric text.
 */
using System.Net.Http;

namespace ProcessLayerDef.DTOs{
    public class HealthLevelType {
        public string UUID = "";
        public InfoSource infoSource = new InfoSource();
        public TextType shortName = new TextType();
        public NumericType healthScale = new NumericType();

        public HealthLevelType(){}
    }
}
