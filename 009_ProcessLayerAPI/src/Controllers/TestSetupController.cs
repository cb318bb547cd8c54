/*
 * Serves a GET endpoint that fetches the component reference for "processlayer", asks its
 * TestSetup member for the summary of the asset named by the two route values, and returns that
 * result as a JSON string.
 */
using System;
using System.Net.Http;
using System.Web.Http;


using Newtonsoft.Json;

using ProcessLayerAPI.Models;

namespace ProcessLayerAPI.Controllers
{
    [RoutePrefix("api/Test/TestSetup")]
    public class TestSetupController : ApiController
    {
        private dynamic Pdl = PdlClassSingleton.GetPdl();
        
        /// <summary>
        /// Both segments are required, so api/Test/TestSetup/org1/abc passes "org1" then "abc".
        /// </summary>
        [Route("{assetOrgId}/{assetUUID}")]
        public string Get(string assetOrgId, string assetUUID )
        {
            string retVal = string.Empty;

            var hdrs = Request.Headers;
            try
            {
                string url = "processlayer";
                dynamic componentRef = webUI.getComponentRef(url);
                dynamic assetTSSAssoc = componentRef.AssetTestSetupSummary;

                assetTSSAssoc = componentRef.TestSetup.getAssetTSSSummary_local(assetOrgId
                    , assetUUID
                    );

                // Newtonsoft uses default settings here, so a null summary becomes the string
                // "null".
                retVal = JsonConvert.SerializeObject(assetTSSAssoc);

            }
            catch (Exception)
            {
                throw;
            }
            return retVal;

        }
    }
}
