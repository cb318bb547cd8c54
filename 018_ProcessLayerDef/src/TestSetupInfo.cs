/*
 * Requests an asset's test-setup summary by org site and UUID and returns the raw body text.
 */
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Net.Http.Formatting;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json.Converters;
using ProcessLayerDef.TestSetup;


namespace ProcessLayerDef
{
    public class TestSetupInfo
    {
        public AssetTestSetupSummary TSSummary;

        public async Task<string> getAssetTSSummary_API(string assetOrgSite, string assetUUID, int compressed, string URL)
        {
            string eventInfoString = string.Empty;
            HttpClient client;
            try
            {
                client = new HttpHelper().BuildHttpClient(URL);
                client.DefaultRequestHeaders.Add("isCompressed", Convert.ToString(compressed));
                
                // assetOrgSite and assetUUID go into the path as given, with no escaping or format
                // check, unlike the Guid parse in TestEventInfo.
                string apiString = "api/test/testsetup/" + assetOrgSite + "/" + assetUUID;
                HttpResponseMessage response = client.GetAsync(apiString).Result;

                // Any non-success status returns an empty string rather than throwing.
                if (response.IsSuccessStatusCode)
                {
                    eventInfoString = await response.Content.ReadAsAsync<string>();
                }
            }
            catch (Exception e)
            {
                throw e;
            }

            return eventInfoString;
        }
    }
}
