/*
 * Carries only a site UUID, preset to a fixed value that callers may replace.
 */
using System.Net.Http;
using ProcessLayerDef.DTOs;


namespace ProcessLayerDef.DTOs{
    public class CCOMSiteDTO{
        public string UUID = "20224ef7-3331-4fbd-a1a1-56ea4d05ce17";
    }
}
