/*
 * Defines the JSON shape of a site query: SiteRoot wraps getSites, which holds request parameters,
 * the returned sites and an API message, all created up front.
 */
using ProcessLayerDef.DTOs;
using System.Collections.Generic;



namespace ProcessLayerDef.DTOs.DTOs_Site
{
    public class SiteBase {
        public Param parameters = new Param();
        public SiteOnlyCCOMData CCOMData = new SiteOnlyCCOMData();
        public CCOMAPIMessage APIMessage = new CCOMAPIMessage();

        public SiteBase() {}
    }

    public class SiteOnlyCCOMData {

        /// <summary>
        /// Left out of the JSON only when set to null; by default it serializes as an empty array.
        /// </summary>
        [Newtonsoft.Json.JsonPropertyAttribute(NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]        
        public List<SiteDTO> sites = new List<SiteDTO>();
        public SiteOnlyCCOMData() { }
    }

    public class SiteRoot{
        public SiteBase getSites = new SiteBase();
        public SiteRoot() {}
    }

}
