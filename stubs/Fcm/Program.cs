// Stand-in for Firebase Cloud Messaging (FCM), the push service the ProcessLayer Web API (009,
// FCMHandler.FirebaseMessagingManager) sends the mobile notifications to. A small HTTP server on this machine:
//   POST /v1/projects/{project}/messages:send   body {"message":{"token":..,"notification":{"title":..,"body":..}}}
//        takes a send to a device token: 200 {"name":"projects/{project}/messages/{n}"}; a body without a message
//        or token is refused with 400 INVALID_ARGUMENT, as FCM refuses it.
//   GET  /sent                                  the sends taken so far, as a JSON array of {token, title, body}
// Command line: --port N (default 8097, the port of FCM:SendUrl in 009's Web.config), --address A (default 127.0.0.1).
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;

namespace FcmStandIn
{
    public static class Program
    {
        static readonly List<JsonObject> _sent = new List<JsonObject>();

        public static int Main(string[] args)
        {
            string address = "127.0.0.1";
            int port = 8097;
            for (int i = 0; i < args.Length - 1; i++)
            {
                if (args[i] == "--port") port = int.Parse(args[++i]);
                else if (args[i] == "--address") address = args[++i];
            }
            var listener = new HttpListener();
            listener.Prefixes.Add("http://" + address + ":" + port + "/");
            listener.Start();
            Console.WriteLine("FCM stand-in listening on http://" + address + ":" + port + "/");
            while (true)
            {
                HttpListenerContext context = listener.GetContext();
                System.Threading.Tasks.Task.Run(() => Answer(context));
            }
        }

        static void Answer(HttpListenerContext context)
        {
            try
            {
                string path = context.Request.Url.AbsolutePath;
                if (context.Request.HttpMethod == "GET" && path == "/sent")
                {
                    lock (_sent) Reply(context, 200, new JsonArray(_sent.ConvertAll(s => s.DeepClone()).ToArray()).ToJsonString());
                    return;
                }
                string[] p = path.Trim('/').Split('/');
                if (context.Request.HttpMethod != "POST" || p.Length != 4 || p[0] != "v1" || p[1] != "projects" || p[3] != "messages:send")
                {
                    Reply(context, 404, "{\"error\":{\"code\":404,\"status\":\"NOT_FOUND\"}}");
                    return;
                }
                string text;
                using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8)) text = reader.ReadToEnd();
                JsonNode message = JsonNode.Parse(text)?["message"];
                string token = (string)message?["token"];
                if (string.IsNullOrWhiteSpace(token))
                {
                    Reply(context, 400, "{\"error\":{\"code\":400,\"message\":\"The registration token is not a valid FCM registration token\",\"status\":\"INVALID_ARGUMENT\"}}");
                    return;
                }
                int n;
                lock (_sent)
                {
                    _sent.Add(new JsonObject
                    {
                        ["token"] = token,
                        ["title"] = (string)message["notification"]?["title"],
                        ["body"] = (string)message["notification"]?["body"]
                    });
                    n = _sent.Count;
                }
                Console.WriteLine("send to " + token);
                Reply(context, 200, "{\"name\":\"projects/" + p[2] + "/messages/" + n + "\"}");
            }
            catch (Exception ex) when (ex is JsonException || ex is InvalidOperationException)
            {
                Reply(context, 400, "{\"error\":{\"code\":400,\"status\":\"INVALID_ARGUMENT\"}}");
            }
        }

        static void Reply(HttpListenerContext context, int status, string json)
        {
            byte[] body = Encoding.UTF8.GetBytes(json);
            context.Response.StatusCode = status;
            context.Response.ContentType = "application/json; charset=UTF-8";
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.Close();
        }
    }
}
