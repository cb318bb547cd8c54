/*
 * Named property record; valueContent starts null and is left out of JSON until set.
 */
using Newtonsoft.Json;

namespace ProcessLayerDef.DTOs
{
    public class CCOMProperties
    {
        public string UUID = "";
        public TextType shortName = new TextType();
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public ValueContent valueContent = null;
    }
}
