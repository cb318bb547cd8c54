// Stand-in for the EAC's SignalR hub process (SignalRSelfHost, not in the repository), which 027_eacMangement connects to
// with the served ASP.NET SignalR 2 client. It serves the hub "EACHub" over the SignalR 2 protocol (negotiate, connect,
// start, send, poll, abort; transports serverSentEvents and longPolling) on http://127.0.0.1:<port>/signalr
// (--port, default 1338, the console's default address). The hub's methods, called by the clients:
//   Send(message)                   every connected client gets it,
//   SendToOthers(message)           every client but the caller,
//   SendToClient(connectionId, message) that client only;
// each hands the message on through the clients' method addMessage(message).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Text.Json;
using System.Text.Json.Nodes;
using System.Threading;
using System.Threading.Channels;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Configuration;
using Microsoft.Extensions.Logging;

namespace SignalRHubStandIn
{
    /// <summary>
    /// Serves one hub over the SignalR 2 HTTP transports: negotiate creates a connection id with an
    /// unbounded channel in Clients, connect and poll drain that channel inside
    /// persistent-connection envelopes, and send turns a hub call into an addMessage invocation
    /// written to each target's channel. abort removes and completes the channel, which ends a
    /// server-sent-events stream.
    /// </summary>
    public static class Program
    {
        const string HubName = "EACHub";
        static readonly ConcurrentDictionary<string, Channel<string>> Clients = new ConcurrentDictionary<string, Channel<string>>();
        static long _messageId;

        public static void Main(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            builder.Logging.SetMinimumLevel(LogLevel.Warning);
            int port = builder.Configuration.GetValue("port", 1338);
            builder.WebHost.UseUrls("http://127.0.0.1:" + port);
            var app = builder.Build();

            app.MapGet("/signalr/negotiate", (HttpContext c) =>
            {
                string id = Guid.NewGuid().ToString();
                Clients[id] = Channel.CreateUnbounded<string>();
                // Negotiate always answers TryWebSockets false and a null KeepAliveTimeout, so
                // clients try no WebSockets and expect no keep-alives; a real ASP.NET SignalR
                // server reports its own settings here.
                return Results.Json(new Dictionary<string, object>
                {
                    ["Url"] = "/signalr", ["ConnectionToken"] = id, ["ConnectionId"] = id, ["KeepAliveTimeout"] = null,
                    ["DisconnectTimeout"] = 30.0, ["ConnectionTimeout"] = 110.0, ["TryWebSockets"] = false,
                    ["ProtocolVersion"] = c.Request.Query["clientProtocol"].ToString(), ["TransportConnectTimeout"] = 5.0, ["LongPollDelay"] = 0.0
                });
            });
            app.MapGet("/signalr/start", () => Results.Content("{\"Response\":\"started\"}", "application/json"));
            app.Map("/signalr/connect", Connect);
            app.Map("/signalr/reconnect", Connect);
            app.Map("/signalr/poll", Poll);
            app.MapPost("/signalr/send", Send);
            app.MapPost("/signalr/abort", (HttpContext c) =>
            {
                if (Clients.TryRemove(c.Request.Query["connectionToken"].ToString(), out var channel)) channel.Writer.TryComplete();
                return Results.Ok();
            });
            Console.WriteLine("SignalR hub stand-in: http://127.0.0.1:" + port + "/signalr");
            app.Run();
        }

        static string Envelope(IEnumerable<string> messages, bool initialized = false)
        {
            var o = new JsonObject { ["C"] = Interlocked.Increment(ref _messageId).ToString(), ["M"] = new JsonArray(messages.Select(m => JsonNode.Parse(m)).ToArray()) };
            if (initialized) o["S"] = 1;
            return o.ToJsonString();
        }

        static Channel<string> Client(HttpContext c) => Clients.TryGetValue(c.Request.Query["connectionToken"].ToString(), out var ch) ? ch : null;

        static async Task Connect(HttpContext c)
        {
            var channel = Client(c);
            if (channel == null) { c.Response.StatusCode = 404; return; }
            if (c.Request.Query["transport"] == "serverSentEvents")
            {
                c.Response.ContentType = "text/event-stream";
                await c.Response.WriteAsync("data: initialized\n\n");
                await c.Response.WriteAsync("data: " + Envelope(new string[0], true) + "\n\n");
                await c.Response.Body.FlushAsync();
                try
                {
                    await foreach (string message in channel.Reader.ReadAllAsync(c.RequestAborted))
                    {
                        await c.Response.WriteAsync("data: " + Envelope(new[] { message }) + "\n\n");
                        await c.Response.Body.FlushAsync();
                    }
                }
                catch (OperationCanceledException) { }
            }
            else
            {
                await c.Response.WriteAsync(Envelope(new string[0], true));
            }
        }

        /// <summary>Long polling: waits up to 5 s for messages.</summary>
        static async Task Poll(HttpContext c)
        {
            var channel = Client(c);
            if (channel == null) { c.Response.StatusCode = 404; return; }
            var messages = new List<string>();
            using (var wait = CancellationTokenSource.CreateLinkedTokenSource(c.RequestAborted))
            {
                // A poll ends after 5 s with an empty envelope, although negotiate advertises a
                // ConnectionTimeout of 110 s, which is how long a real server holds a poll open.
                wait.CancelAfter(5000);
                try
                {
                    if (await channel.Reader.WaitToReadAsync(wait.Token))
                        while (channel.Reader.TryRead(out string m)) messages.Add(m);
                }
                catch (OperationCanceledException) { }
            }
            await c.Response.WriteAsync(Envelope(messages));
        }

        /// <summary>A hub call: {"H":hub,"M":method,"A":[args],"I":id}; the answer carries the call's id.</summary>
        static async Task Send(HttpContext c)
        {
            string caller = c.Request.Query["connectionToken"].ToString();
            // The body is a form (data=<call>), whatever content type the client names.
            string body = await new System.IO.StreamReader(c.Request.Body).ReadToEndAsync();
            var form = Microsoft.AspNetCore.WebUtilities.QueryHelpers.ParseQuery(body);
            var call = JsonNode.Parse(form["data"].ToString());
            string method = call["M"]?.ToString() ?? "";
            var a = call["A"]?.AsArray() ?? new JsonArray();
            string id = call["I"]?.ToString() ?? "0";
            if (!string.Equals(call["H"]?.ToString(), HubName, StringComparison.OrdinalIgnoreCase))
            {
                await c.Response.WriteAsync(new JsonObject { ["I"] = id, ["E"] = "'" + call["H"] + "' Hub could not be resolved." }.ToJsonString());
                return;
            }
            IEnumerable<string> to;
            JsonNode message;
            switch (method.ToLowerInvariant())
            {
                case "send": to = Clients.Keys; message = a.Count > 0 ? a[0] : null; break;
                case "sendtoothers": to = Clients.Keys.Where(k => k != caller); message = a.Count > 0 ? a[0] : null; break;
                case "sendtoclient": to = Clients.Keys.Where(k => a.Count > 0 && k == a[0]?.ToString()); message = a.Count > 1 ? a[1] : null; break;
                default:
                    await c.Response.WriteAsync(new JsonObject { ["I"] = id, ["E"] = "'" + method + "' method could not be resolved." }.ToJsonString());
                    return;
            }
            string invocation = new JsonObject { ["H"] = HubName, ["M"] = "addMessage", ["A"] = new JsonArray(message?.DeepClone()) }.ToJsonString();
            foreach (string k in to.ToList())
            {
                if (Clients.TryGetValue(k, out var ch)) ch.Writer.TryWrite(invocation);
            }
            await c.Response.WriteAsync(new JsonObject { ["I"] = id }.ToJsonString());
        }
    }
}
