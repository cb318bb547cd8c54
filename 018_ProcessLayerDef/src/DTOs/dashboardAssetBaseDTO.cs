/*
 * Defines the JSON shape of an asset dashboard query: the root wraps getAssetDashboards, which
 * holds parameters, the returned asset data and an API message, all created up front.
 */
using System.Net.Http;

namespace ProcessLayerDef.DTOs
{
    public class dashboardAssetBaseDTO
    {
        public Param parameter = new Param();
        public CCOMAssetSingleFZRoot CCOMData = new CCOMAssetSingleFZRoot();
        public CCOMAPIMessage APIMessage = new CCOMAPIMessage();

        public dashboardAssetBaseDTO() {}


    }
    
    public class dashboardAssetbaseDTORoot
    {
        public dashboardAssetBaseDTO getAssetDashboards = new dashboardAssetBaseDTO(); 

        public dashboardAssetbaseDTORoot(){}
    }
}
