/*
 * Exposes two GET endpoints under api/Diagnostic/Asset. Each fetches fault-zone data from the
 * "processlayer" component obtained through webUI and returns it as a JSON string in an OK result.
 * GetFaultZone first gives the diagnostic object a reference to the "CalcFaultZone" component and
 * then queries it. GetFaultZoneMessage queries the FaultZoneMessage member directly. Both log any
 * exception through Trace and answer 404 Not Found.
 */
using System;
using System.Net.Http;
using System.Web.Http;
using Newtonsoft.Json;
using ProcessLayerAPI.Models;

namespace ProcessLayerAPI.Controllers.Diagnostic
{
    [System.Web.Http.RoutePrefix("api/Diagnostic/Asset")]
    public class DiagnosticController : ApiController
    {
        /// <summary>
        /// Reassigned at the start of each action, so it holds the component reference most
        /// recently fetched by this controller instance.
        /// </summary>
        private dynamic PL;

        private object Pdo = ProcessLayerAPI.Models.PdlClassSingleton.GetPdl();

        #region GetFaultZone
        /// <summary>
        /// Json Datapacket returned using api/Diagnostic/Asset/{AssetOrgSite}/{AssetUUID}/FaultZone format
        /// </summary>
        /// <returns></returns>
        [HttpGet]
        [Route("{AssetOrgSite}/{AssetUUID}/FaultZone")]
        public IHttpActionResult GetFaultZone(string AssetOrgSite, string AssetUUID)
        {
            try
            {
                PL = webUI.getComponentRef("processlayer");

                dynamic diagnostic = PL.Diagnostic;

                object t = webUI.getComponentRef("CalcFaultZone");
                // The CalcFaultZone component is set on the diagnostic object before
                // getFaultZone_local is called, and it is passed by ref.
                diagnostic.setFZRef(ref t);

                dynamic ProcessLayerReturn = PL.FaultZone;
                ProcessLayerReturn = diagnostic.getFaultZone_local(AssetOrgSite,
                                                                                AssetUUID);

                string jSONResult = JsonConvert.SerializeObject(ProcessLayerReturn);

                return Ok<string>(jSONResult);
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.TraceError("GetFaultZone failed for {0}/{1}: {2}", AssetOrgSite, AssetUUID, ex);
                // Any failure, such as a missing component or member, reaches the client only as
                // 404, and the details go only to the trace log.
                return NotFound();
            }


        }
        #endregion

        #region GetFaultZoneMessage
        /// <summary>
        /// Json Datapacket returned using api/Diagnostic/Asset/{AssetOrgSite}/{AssetUUID}/{AssetTypeId}/FaultZoneMessage
        /// </summary>
        /// <param name="AssetOrgSite"></param>
        /// <param name="AssetUUID"></param>
        /// <param name="AssetTypeId"></param>
        /// <returns></returns>
        [HttpGet]
        [Route("{AssetOrgSite}/{AssetUUID}/{AssetTypeId}/FaultZoneMessage")]
        public IHttpActionResult GetFaultZoneMessage(string AssetOrgSite, string AssetUUID, string AssetTypeId)
        {
            try
            {

                // Same lookup as GetFaultZone, but no calculation component is set first, and the
                // asset type id is passed through as a third key.
                PL = webUI.getComponentRef("processlayer");

                dynamic faultZoneMessage = PL.FaultZoneMessage;


                dynamic ProcessLayerReturn = PL.FaultZoneMessageObj;
                ProcessLayerReturn = faultZoneMessage.getFaultZoneMessage_local(AssetOrgSite,
                                                                                AssetUUID,
                                                                                AssetTypeId);

                string jSONResult = JsonConvert.SerializeObject(ProcessLayerReturn);


                return Ok<string>(jSONResult);
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.TraceError("GetFaultZoneMessage failed for {0}/{1}/{2}: {3}", AssetOrgSite, AssetUUID, AssetTypeId, ex);
                return NotFound();
            }
        }
        #endregion
    }
}
