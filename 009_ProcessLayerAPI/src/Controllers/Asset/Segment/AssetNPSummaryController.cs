/*
 * Serves GET api/Asset/NPSummary/{assetOrgId}/{assetUUID}. It gets the "processlayer" component
 * through webUI, asks its AssetNP member for that asset's nameplate summary, and returns the
 * result serialized to a JSON string.
 */
using System;
using System.Net.Http;
using System.Web.Http;
using Newtonsoft.Json;

namespace ProcessLayerAPI.Controllers.Asset.Segment
{
    [System.Web.Http.RoutePrefix("api/Asset/NPSummary")]
    public class AssetNPSummaryController : ApiController
    {
        object Pdl = ProcessLayerAPI.Models.PdlClassSingleton.GetPdl();

        [Route("{assetOrgId}/{assetUUID}")]
        public string Get(string assetOrgId, string assetUUID)
        {
            string jSONResult = String.Empty; 
            var requestHeaders = Request.Headers;
            try
            {

                dynamic PL = webUI.getComponentRef("processlayer");
                dynamic t = PL.AssetNameplateSummary;
                t = PL.AssetNP.getAssetNPSummary_local(assetOrgId, assetUUID);

                jSONResult = JsonConvert.SerializeObject(t); ;

            }
            catch (Exception)
            {
                // Rethrown unchanged, so a failure never returns the empty default string.
                throw;
            }
            return jSONResult;
        }
    }
}
