/*
 * Carries only a source UUID, preset to the same value on every new instance.
 */
using System.Net.Http;


namespace ProcessLayerDef.DTOs{
    public class InfoSource{
        public string UUID = "19a137cf-a70d-2888-343a-bc1158bf7f9f";
    }
}
