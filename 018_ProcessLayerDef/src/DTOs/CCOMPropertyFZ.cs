/*
 * Holds one property with an empty UUID, a default short name and an empty value content ready to
 * fill.
 */
using System.Net.Http;
namespace ProcessLayerDef.DTOs
{
    public class CCOMPropertyFZ
    {
        public string UUID = "";
        public string shortName = "User Asset ID";
        public ValueContent valueContent = new ValueContent();

        public CCOMPropertyFZ() { }
    }
}
