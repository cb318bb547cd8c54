/*
 * String-valued status block whose defaults, code "0" and text "Failed", report failure until a
 * caller overwrites them.
 */
using Newtonsoft.Json;

namespace ProcessLayerDef.DTOs
{
    public class CCOMAPIMessage
    {
        public string success = "0";
        public string messageCode = "0";
        public string messageText = "Failed";
        public string rowCount = "";
        public InfoSource infoSource = new InfoSource();
    }
}
