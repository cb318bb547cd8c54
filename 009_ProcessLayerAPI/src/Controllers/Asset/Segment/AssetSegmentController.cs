/*
 * Serves GET api/Asset/Segment/{segmentSite}/{segmentID}: it fetches the "processlayer" component
 * and returns the assets that getAssetsOnSegment_local finds on that segment, serialized to JSON.
 */
using ProcessLayerAPI.Models;
using System;
using System.Net.Http;
using System.Web.Http;
using System.Dynamic;
using Newtonsoft.Json;

namespace ProcessLayerAPI.Controllers.Asset.Segment
{
    [RoutePrefix("api/Asset/Segment")]
    public class AssetSegmentController : ApiController
    {
        /// <summary>
        /// Web API builds a controller for each request, so this initializer calls
        /// PdlClassSingleton.GetPdl() once per request.
        /// </summary>
        object Pdl = PdlClassSingleton.GetPdl();
        [Route("{segmentSite}/{segmentID}")]
        public string Get(string segmentSite, string segmentID)
        {
            string pdlResponse = string.Empty;
            try
            { 
                dynamic oApp = webUI.getComponentRef("processlayer");
                var pdl = oApp.AssetsOnSegment;
                var x = oApp.AssetSeg.getAssetsOnSegment_local(segmentSite, segmentID);

                // A null result serializes to the text null, not to an empty string.
                pdlResponse = JsonConvert.SerializeObject(x);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return pdlResponse;
        }
    }
}
