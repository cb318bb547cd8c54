/*
 * Requests an asset's last test events by org site and UUID and returns the response body as text.
 * Before the request it replaces oLastTestClassEvent with a new record holding only an asset key;
 * the body itself is only returned to the caller.
 */
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Net.Http.Formatting;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json.Converters;


namespace ProcessLayerDef
{
    public class TestEventInfo
    {
        public string lastMCETestDate;
        public string lastEmaxTestDate;

        public LastTestClassEvent oLastTestClassEvent;

        public async Task<string> getLastTestEvents_API(string assetOrgSite, string assetUUID, int compressed, string URL)
        {
            string eventInfoString = string.Empty;
            HttpClient client;
            try
            {
                client = new HttpHelper().BuildHttpClient(URL);
                client.DefaultRequestHeaders.Add("isCompressed", Convert.ToString(compressed));

                //usage: having asset_org_site and asset_UUID
                oLastTestClassEvent = new LastTestClassEvent();
                // new Guid throws FormatException on a malformed UUID before any request is sent,
                // leaving oLastTestClassEvent replaced but with a null oAsset.
                oLastTestClassEvent.oAsset = new Asset { AssetOrgSite = assetOrgSite, asset_UUID = new Guid(assetUUID) };

                //usage: having asset_org_site and asset_UUID
                string apiString = "api/test/testevents/" + assetOrgSite + "/" + assetUUID;
                HttpResponseMessage response = client.GetAsync(apiString).Result;

                if (response.IsSuccessStatusCode)
                {
                    // The body is read through a formatter as a string, so the service must send a
                    // serialized string value.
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
