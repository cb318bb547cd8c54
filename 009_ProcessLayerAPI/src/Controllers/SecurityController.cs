using Microsoft.CSharp.RuntimeBinder;
using Newtonsoft.Json;
using DiagnosticLogger;
using NLog;
using ProcessLayerAPI.Models;
using Microsoft.AspNet.Identity.Owin;
using Microsoft.IdentityModel.Tokens;
using Microsoft.Owin.Security.OAuth;
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security.Claims;
using System.Web;
using System.Web.Http;
using System.Web.WebSockets;

namespace ProcessLayerAPI.Controllers
{
    [RoutePrefix("api/Security")]
    public class SecurityController : ApiController
    {
        object Pdl = PdlClassSingleton.GetPdl();

        [Route("TokenRequest/{credentials}")]
        public string Get(string credentials)
        {
            string jsonString = string.Empty;
            try
            {
                dynamic webUI = Pdl.getComponentRef("processlayer");
                dynamic obj = webUI.Security.Login(credentials);
                jsonString = JsonConvert.SerializeObject(obj.Login_interface);

            }
            catch (Exception)
            {
                throw;
            }

            return jsonString;
        }
    }
}
