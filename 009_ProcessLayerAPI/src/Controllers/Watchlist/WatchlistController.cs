/*
 * Serves GET api/Watchlist/Fill/{watchlistID}. It gets the "processlayer" component through webUI,
 * asks its Watchlist_interface member to fill the given watchlist, and returns the result as a
 * JSON string. Exceptions are rethrown unchanged, so no empty result is returned on failure.
 */
using System;
using System.Net.Http;
using System.Web.Http;
using Newtonsoft.Json;

namespace ProcessLayerAPI.Controllers.Watchlist
{
    /// <summary>
    /// 
    /// Processlayer WatchlistController
    /// 
    /// Get (retrieves all relevant watchlist information)
    /// 
    /// </summary>
    [System.Web.Http.RoutePrefix("api/Watchlist")]
    public class WatchlistController : ApiController
    {
        /// <summary>
        /// Set with each controller instance by calling PdlClassSingleton.GetPdl, the same call the
        /// other controllers make.
        /// </summary>
        object Pdl = ProcessLayerAPI.Models.PdlClassSingleton.GetPdl(); //Common code snippet to be used by  ProcessLayerAPI/*Controller.cs

        [Route("Fill/{watchlistID}")]
        public string Get(string watchlistID)
        {
            string jSONResult = String.Empty;
            var requestHeaders = Request.Headers;
            try
            {
                dynamic PL = webUI.getComponentRef("processlayer");
                dynamic t = PL.WatchlistFill;
                t = PL.Watchlist_interface.getWatchlistFill_local(watchlistID);

                jSONResult = JsonConvert.SerializeObject(t); ;

            }
            catch (Exception)
            {
                throw;
            }
            return jSONResult;
        }
    }

}
