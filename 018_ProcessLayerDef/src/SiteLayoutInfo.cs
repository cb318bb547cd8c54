/*
 * Fetches a site layout as raw text from the service under api/sitelayout/ plus the site code,
 * returning an empty string when the status is not a success.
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
    public class SiteLayoutInfo
    {
        public Site.SiteLayout TSSummary;

        public async Task<string> getSiteLayout_API(string sitecode, int compressed, string URL)
        {
            string eventInfoString = string.Empty;

            try
            {
                HttpClient client = new HttpHelper().BuildHttpClient(URL);
                // The int is sent as text, so 1 becomes the header value "1".
                client.DefaultRequestHeaders.Add("isCompressed", Convert.ToString(compressed));

                //GET sitelayout
                string apiString = "api/sitelayout/" + sitecode;
                // The relative path joins BaseAddress by URI rules, so a base without a trailing
                // slash loses its last path segment; sitecode is appended unescaped.
                HttpResponseMessage response = client.GetAsync(apiString).Result;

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
