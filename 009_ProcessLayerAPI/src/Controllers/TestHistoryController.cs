using System;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Web.Http;
using Newtonsoft.Json;
using belmemex.common;


namespace ProcessLayerAPI.Controllers
{
    /// <summary>
    /// Class representing the TestHistory API service
    /// </summary>
    [RoutePrefix("api/Test/Asset")]
    public class TestHistoryController : ApiController
    {
        private object Pdl = ProcessLayerAPI.Models.PdlClassSingleton.GetPdl();

        /// <summary>
        /// Method to retrieve test history
        /// </summary>
        /// <param name="assetOrgSite">incoming ApdmOrgID</param>
        /// <param name="assetUUID">incoming AssetUUID</param>
        /// <param name="belmemexSectID">belmemexSect ID which is associated with the trend phenomenon</param>
        /// <param name="testTypeId">incoming phenomenon</param>
        /// <param name="isBaseline">incoming isBaseline - 0/1</param>
        /// <param name="minTime">string version of min_gmt_dt</param>
        /// <param name="maxTime">string version of max_gmt_dt</param>
        /// <param name="nonEac">nonEac Flag</param>
        /// <returns>test history string</returns>
        // GET api/Test/Asset/{assetOrgSite}/{assetUUID}/TestHistory/{belmemexSectID}/{testTypeId}/{isBaseline}/{minTime}/{maxTime}/{nonEac}
        [Route("{assetOrgSite}/{assetUUID}/TestHistory/{belmemexSectID}/{testTypeId}/{isBaseline}/{minTime}/{maxTime}/{nonEac}")]
        public string Get(string assetOrgSite, string assetUUID, string belmemexSectID, string testTypeId, string isBaseline, string minTime, string maxTime, string nonEac)
        {
            
            string jsonTestHistoryOutputString = string.Empty;
            byte[] authentication;

            HttpRequestMessage incomingHTTPRequestMessage = this.Request;

            HttpRequestHeaders headerText = incomingHTTPRequestMessage.Headers;
            try
            {
                dynamic mainReference = webUI.getComponentRef("ProcessLayer");

                // The alert component is set on TestHistory before the query runs, so it must be
                // fetched first.
                object phmRef = webUI.getComponentRef("Alert Alarm"); 

                dynamic testHistoryEventPackage = mainReference.TestHistoryEventPackage;

                //create dynamic class to get test history class
                dynamic testHistoryClassReference = mainReference.TestHistory;

                // Passed by ref, so the callee may replace phmRef; the local is not read again
                // afterwards.
                testHistoryClassReference.setAARef(ref phmRef);

                object analyticsRef = mainReference.getUIRef();
                // The formatter is initialized on every request with the current component
                // references before the history query runs.
                ReferenceObjects refObjects = ReferenceObjects.CreateReferenceObject(analyticsRef);
                refObjects.Pdo = mainReference.gePDLRef();
                ResolutionFormatter.Initialize(ref refObjects);
                // Both bounds are normalized after the formatter is set up and before the query;
                // an empty bound becomes "NA".
                minTime=getURLGMTFormat(minTime);
                maxTime=getURLGMTFormat(maxTime);

                testHistoryEventPackage = testHistoryClassReference.getTestHistoryTestEvents_local(assetOrgSite, assetUUID, belmemexSectID, testTypeId, isBaseline, minTime, maxTime, nonEac);
                jsonTestHistoryOutputString = JsonConvert.SerializeObject(testHistoryEventPackage);

            }
            catch (Exception)
            {
                throw;
            }

            return jsonTestHistoryOutputString;

        }

        /// <summary>
        /// Gets the date time (If non-null input) in the GMT format by removing additional unnecessary chars
        /// </summary>
        /// <param name="incoming_gmt_string"></param>
        /// <returns></returns>
        private string getURLGMTFormat(string incoming_gmt_string)
        {
            // Route segments are not empty, so the "NA" branch is only reached when called with
            // null or empty text.
            string gmt_adapted_string = incoming_gmt_string;
            
            if (string.IsNullOrEmpty(gmt_adapted_string))
                gmt_adapted_string = "NA";
            else
            {
                // Only 29-character values that contain "T" are rewritten; every other non-empty
                // value passes through unchanged. Dashes, dots and colons are removed, so the
                // length shrinks, e.g. 2020-01-02T03:04:05.123+05:00 becomes
                // 20200102T030405123+0500.
                if (gmt_adapted_string.Contains("T") && gmt_adapted_string.Length == 29)
                    gmt_adapted_string = gmt_adapted_string.Replace("-", string.Empty).Replace(".", string.Empty).Replace(":", string.Empty);
            }

            return gmt_adapted_string;

        }
    }
}
