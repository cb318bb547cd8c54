/*
 * Returns the layout for one site code, fetched from the processlayer component's
 * SiteLayout_interface and serialized to a JSON string; exceptions propagate unchanged.
 */
using Newtonsoft.Json;
using Microsoft.CSharp.RuntimeBinder;
using ProcessLayerAPI.Models;
using System;
using System.Net.Http;
using System.Web;
using System.Web.Http;
using System.Web.WebSockets;


namespace ProcessLayerAPI.Controllers {
    [RoutePrefix("api/SiteLayout")]
    public class SiteLayoutController : ApiController
    {
        object Pdl = PdlClassSingleton.GetPdl();
        [Route("{siteCode}")]
        public string Get(string siteCode)
        {


            string jsonString= String.Empty;
            try
            {
                dynamic webUI = global::webUI.getComponentRef("processlayer");
                dynamic obj = webUI.SiteLayout_interface.getSiteLayout_local(siteCode);
                // The result is serialized as returned, so a null layout yields the string "null"
                // rather than an empty response.
                jsonString= JsonConvert.SerializeObject(obj);

            }
            catch (Exception)
            {
                throw;
            }

            return jsonString;
        }
    }
}
