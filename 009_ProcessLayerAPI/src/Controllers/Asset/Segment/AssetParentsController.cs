/*
 * Serves GET api/Asset/Parents/{assetOrgSite}/{AssetUUID}: it fetches the "processlayer" component
 * at run time, asks it for the asset's parents through getAssetParents_local, and returns the
 * result as a JSON string.
 */
using ProcessLayerAPI.Models;
using System;
using System.Net.Http;
using System.Web.Http;
using System.Dynamic;
using Newtonsoft.Json;
using ProcessLayerAPI.Business;

namespace ProcessLayerAPI.Controllers.Asset.Segment
{
    [RoutePrefix("api/Asset/Parents")]
    public class AssetParentsController : ApiController
    {
        object Pdl = PdlClassSingleton.GetPdl();
        [Route("{assetOrgSite}/{AssetUUID}")]
        public string Get(string assetOrgSite, string AssetUUID)
        {
            string pdlResponse = string.Empty;
            try
            { 
                // oApp is dynamic, so AssParents and getAssetParents_local are bound at run time,
                // and a missing member throws only when a request reaches it.
                dynamic oApp = webUI.getComponentRef("processlayer");
                var pdl = oApp.AssetParents;
                var x = oApp.AssParents.getAssetParents_local(assetOrgSite, AssetUUID);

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
