using System;
using System.Net.Http;
using System.Net.Http.Headers;

namespace ProcessLayerDef
{
    class HttpHelper
    {

        public HttpClient BuildHttpClient(string URL)
        {
            HttpClient client = new HttpClient();
            try
            {
                string PLAddress = URL.Replace("http://", "http://processlayer.");
                // The Uri constructor throws when URL is null, empty or relative.
                client.BaseAddress = new Uri(PLAddress);
                // No Accept header is added after clearing, so the server chooses the response
                // format.
                client.DefaultRequestHeaders.Accept.Clear();
            }
            catch (Exception e)
            {
                throw e;
            }

            return client;
        }

        public string GenerateAPIUrlFromWS(string WSurl)
        {
            string PLAddress = WSurl.Replace("http://", "http://processlayer.");

            return PLAddress;
        }
    }
}
