/*
 * Passes a route-supplied credentials string to the processlayer component's Security.Login and
 * returns its result serialized to a JSON string; any exception propagates unchanged.
 */
using Microsoft.CSharp.RuntimeBinder;
using Newtonsoft.Json;
using ProcessLayerAPI.Models;
using Microsoft.IdentityModel.Tokens;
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
        dynamic Pdl = PdlClassSingleton.GetPdl();

        [Route("TokenRequest/{credentials}")]
        public string Get(string credentials)
        {
            string jsonString = string.Empty;
            try
            {
                dynamic webUI = global::webUI.getComponentRef("processlayer");
                // Bound at runtime through dynamic, so a missing member fails here with
                // RuntimeBinderException rather than at compile time.
                dynamic obj = webUI.Security.Login(credentials);
                jsonString = JsonConvert.SerializeObject(obj);

            }
            catch (Exception)
            {
                // Bare throw keeps the original stack trace.
                throw;
            }

            return jsonString;
        }
    }
}
