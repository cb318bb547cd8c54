/*
 * Handles GET requests for an asset's last test events. It looks up the "processlayer" component,
 * asks its Test object for the events of the given organisation and asset, and returns the result
 * as a JSON string.
 */
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Web.Http;
using Newtonsoft.Json;

namespace ProcessLayerAPI.Controllers
{
    /// <summary>
    /// Class representing the GetLastTestEvents service
    /// </summary>
    [RoutePrefix("api/Test/TestEvents")]
    public class TestEventsController : ApiController
    {
        /// <summary>
        /// Each controller instance reads this from PdlClassSingleton when it is constructed.
        /// </summary>
        private object Pdl = ProcessLayerAPI.Models.PdlClassSingleton.GetPdl();

        /// <summary>
        ///  Method to retrieve test events
        /// </summary>
        /// <param name="assetOrgId">incoming ApdmOrgID</param>
        /// <param name="assetUUID">incoming AssetUUID</param>
        /// <returns>test summary string</returns>
        // GET api/Test/TestEvents/{assetOrgId}/{assetUUID}
        [Route("{assetOrgId}/{assetUUID}")]
        public string Get(string assetOrgId, string assetUUID)
        {
            string jsonTestSummaryOutputString = string.Empty;

            byte[] authentication;

            HttpRequestMessage incomingHTTPRequestMessage = this.Request;

            HttpRequestHeaders headerText = incomingHTTPRequestMessage.Headers;

            try
            {

                // Members of this reference are bound at runtime, so a missing member throws only
                // when it is reached.
                dynamic processLayerRef = webUI.getComponentRef("processlayer");

                dynamic lastTestEvents = processLayerRef.LastTestClassEvent;

                // Both route segments are passed on exactly as received, as strings.
                lastTestEvents = processLayerRef.Test.getLastTestEvents_local(assetOrgId, assetUUID);
                jsonTestSummaryOutputString = JsonConvert.SerializeObject(lastTestEvents);

            }
            catch (Exception)
            {
                // Rethrowing keeps the original exception and stack trace, so the empty string is
                // never returned on failure.
                throw;
            }

            return jsonTestSummaryOutputString;
        }
    }
}
