using System;
using System.Configuration;
using System.Net.Http;
using System.Text;
using System.Threading.Tasks;
using Newtonsoft.Json;

namespace FCMHandler
{
    /// <summary>
    /// Sends a push notification to one device through Firebase Cloud Messaging's HTTP v1 send call
    /// (POST {"message":{"token","notification":{"title","body"}}}) to the address of the appSetting FCM:SendUrl.
    /// A send FCM refuses throws.
    /// </summary>
    public class FirebaseMessagingManager
    {
        private static readonly HttpClient _client = new HttpClient { Timeout = TimeSpan.FromSeconds(30) };

        public async Task SendFCMMessageAsync(string token, string title, string message)
        {
            string url = ConfigurationManager.AppSettings["FCM:SendUrl"];
            string body = JsonConvert.SerializeObject(new { message = new { token = token, notification = new { title = title, body = message } } });
            using (var content = new StringContent(body, Encoding.UTF8, "application/json"))
            using (HttpResponseMessage response = await _client.PostAsync(url, content).ConfigureAwait(false))
            {
                if (!response.IsSuccessStatusCode)
                    throw new HttpRequestException("FCM send refused: " + (int)response.StatusCode + " " +
                        await response.Content.ReadAsStringAsync().ConfigureAwait(false));
            }
        }
    }
}
