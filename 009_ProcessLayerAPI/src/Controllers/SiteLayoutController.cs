using Newtonsoft.Json;
using DiagnosticLogger;
using Microsoft.CSharp.RuntimeBinder;
using NLog;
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
                dynamic webUI = Pdl.getComponentRef("processlayer");
                dynamic obj = webUI.SiteLayout.getSiteLayout_local(siteCode);
                jsonString= JsonConvert.SerializeObject(obj.SiteLayout_interface);

            }
            catch (Exception)
            {
                throw;
            }

            return jsonString;
        }
    }
}
