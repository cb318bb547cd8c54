using System;
using System.Net.Http;
using System.Web.Http;
using Newtonsoft.Json;

namespace ProcessLayerAPI.Controllers
{
    /// <summary>
    /// Class representing the GetSiteCondition service
    /// </summary>
    [RoutePrefix("api/Site")]
    public class SiteConditionController : ApiController
    {
        /// <summary>
        /// The value is never read in this controller; the field runs the call to GetPdl once for
        /// each controller instance Web API creates.
        /// </summary>
        private object Pdl = ProcessLayerAPI.Models.PdlClassSingleton.GetPdl();

        // GET api/Site/SiteCondition/siteCode
        /// <summary>
        /// The method used to get site condition
        /// </summary>
        /// <param name="siteCode">
        /// siteCode - Site Code for which site condition is retrieved
        ///</param>
        ///<param name="eam_linked_assets">Flag indicating if site condition need to be retrieved for current site asset only "1" - indicates site condition need to be retrieved for current site asset only</param>
        /// <returns>Site condition data</returns>
        [Route("SiteCondition/{siteCode}/{eam_linked_assets}")]
        public string Get(string siteCode, string eam_linked_assets)
        {
            string siteConditionJSONString = string.Empty;

            try
            {

                dynamic processLayerRef = webUI.getComponentRef("processlayer");

                dynamic siteConditionClass = processLayerRef.SiteCondition;

                bool isFlagEnabled = false;
                
                // Only the exact string "1" turns the flag on; "0", "true", " 1" or any other text
                // leaves it false.
                if (eam_linked_assets == "1"){
                   isFlagEnabled = true;
                }

                // The route requires both segments, so siteCode and eam_linked_assets always
                // arrive non-empty from routing.
                dynamic siteCondition = processLayerRef.SiteCondition_interface.getSiteCondition_local(siteCode, isFlagEnabled);

                siteConditionJSONString = JsonConvert.SerializeObject(siteCondition);
            }
            catch (Exception)
            {
                // A bare rethrow keeps the original stack trace, so Web API reports the same
                // failure the processing component raised.
                throw;
            }

            return siteConditionJSONString;
        }
    }
}
