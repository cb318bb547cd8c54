// Stand-in for an Azure Service Bus namespace (the message bus that 002_busInterface reaches through the served client
// Microsoft.Azure.ServiceBus). It keeps topics and their subscriptions on this machine:
//  - AMQP 1.0 over TLS on 127.0.0.1:5671 (AMQPNetLite's listener): the client's SASL mechanism MSSBCBS, its token
//    requests on $cbs, senders to "<topic>", receivers from "<topic>/Subscriptions/<subscription>" (peek-lock: a
//    message stays locked until the receiver settles it; accepted ones are removed, released ones come again);
//  - the management API (ATOM entries over HTTPS on 127.0.0.1:443): GET, PUT and DELETE of "<topic>" and
//    "<topic>/Subscriptions/<subscription>".
// The real client takes only the host from the connection string (Endpoint=sb://127.0.0.1/); the ports 5671 and 443 and
// TLS are fixed in it, and it checks the server certificate against the machine's trust store. The stand-in writes its
// self-signed certificate for 127.0.0.1 as ServiceBus.pem beside it; the machine must trust it (under Mono:
// `cert-sync --user out/ServiceBus/ServiceBus.pem`).
// Settings: appsettings.json "Topics" (the topics that exist from the start) and "SharedAccessKeyName"; "Eac" (Eac.cs):
// an EAC controller that answers the program's commands on the bus.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;
using Amqp;
using Amqp.Framing;
using Amqp.Listener;
using Amqp.Sasl;
using Amqp.Types;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Configuration;

namespace ServiceBusStandIn
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var builder = WebApplication.CreateBuilder(new WebApplicationOptions { Args = args, ContentRootPath = AppContext.BaseDirectory });
            string folder = AppContext.BaseDirectory;
            int amqp_port = builder.Configuration.GetValue("AmqpPort", 5671);
            int https_port = builder.Configuration.GetValue("ManagementPort", 443);
            var ns = new BusNamespace(builder.Configuration.GetValue("SharedAccessKeyName", "RootManageSharedAccessKey"));
            foreach (var topic in builder.Configuration.GetSection("Topics").GetChildren())
            {
                ns.CreateTopic(topic.Value);
            }

            // An EAC controller answering on the bus (Eac.cs), when the settings name one.
            if (!string.IsNullOrEmpty(builder.Configuration["Eac:Uuid"])) new EacStandIn(ns, builder.Configuration.GetSection("Eac")).Start();

            X509Certificate2 certificate = LoadOrCreateCertificate(folder);
            // SB_TRACE set: every AMQP frame is written to the console.
            if (Environment.GetEnvironmentVariable("SB_TRACE") != null) { Amqp.Trace.TraceLevel = Amqp.TraceLevel.Frame; Amqp.Trace.TraceListener = (l, f, a) => Console.WriteLine(string.Format(f, a)); }

            var host = new ContainerHost(new List<Address> { new Address("amqps://127.0.0.1:" + amqp_port) }, certificate);
            host.Listeners[0].SASL.EnableMechanism(new Symbol("MSSBCBS"), new CbsSaslProfile());
            host.Listeners[0].SASL.EnableAnonymousMechanism = true;
            host.Listeners[0].HandlerFactory = listener => new ListenerEvents();
            host.RegisterRequestProcessor("$cbs", new CbsProcessor(ns));
            host.RegisterLinkProcessor(new EntityLinkProcessor(ns));
            host.Open();

            builder.WebHost.ConfigureKestrel(k => k.Listen(IPAddress.Loopback, https_port, o => o.UseHttps(certificate)));
            var app = builder.Build();
            app.Run(context => Management.Handle(ns, context));
            Console.WriteLine("Service Bus stand-in: amqps://127.0.0.1:" + amqp_port + ", https://127.0.0.1:" + https_port);
            app.Run();
            host.Close();
        }

        /// <summary>The TLS certificate for 127.0.0.1, made once and kept beside the program (ServiceBus.pfx, ServiceBus.pem).</summary>
        static X509Certificate2 LoadOrCreateCertificate(string folder)
        {
            string pfx = Path.Combine(folder, "ServiceBus.pfx");
            if (!File.Exists(pfx))
            {
                using var rsa = RSA.Create(2048);
                var request = new CertificateRequest("CN=127.0.0.1", rsa, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1);
                var names = new SubjectAlternativeNameBuilder();
                names.AddIpAddress(IPAddress.Loopback);
                names.AddDnsName("127.0.0.1");
                names.AddDnsName("localhost");
                request.CertificateExtensions.Add(names.Build());
                request.CertificateExtensions.Add(new X509BasicConstraintsExtension(true, false, 0, true));
                request.CertificateExtensions.Add(new X509EnhancedKeyUsageExtension(new OidCollection { new Oid("1.3.6.1.5.5.7.3.1") }, false));
                using var made = request.CreateSelfSigned(DateTimeOffset.UtcNow.AddDays(-1), DateTimeOffset.UtcNow.AddYears(5));
                File.WriteAllBytes(pfx, made.Export(X509ContentType.Pfx));
                File.WriteAllText(Path.Combine(folder, "ServiceBus.pem"), made.ExportCertificatePem());
            }
            return X509CertificateLoader.LoadPkcs12FromFile(pfx, null, X509KeyStorageFlags.Exportable);
        }
    }

    /// <summary>The namespace's topics and subscriptions.</summary>
    public class BusNamespace
    {
        public readonly string KeyName;
        public readonly ConcurrentDictionary<string, Topic> Topics = new ConcurrentDictionary<string, Topic>(StringComparer.OrdinalIgnoreCase);

        public BusNamespace(string key_name) { KeyName = key_name; }

        public Topic CreateTopic(string name) => Topics.GetOrAdd(name, n => new Topic(n));

        public Topic FindTopic(string name) => Topics.TryGetValue(name, out var t) ? t : null;

        public Subscription FindSubscription(string topic, string name)
        {
            var t = FindTopic(topic);
            return t != null && t.Subscriptions.TryGetValue(name, out var s) ? s : null;
        }

        /// <summary>A token (SharedAccessSignature sr=..&amp;sig=..&amp;se=..&amp;skn=..) is taken when it names this
        /// namespace's key and has not expired.</summary>
        public bool TokenValid(string token)
        {
            if (string.IsNullOrEmpty(token) || !token.StartsWith("SharedAccessSignature ")) return false;
            var fields = token.Substring("SharedAccessSignature ".Length).Split('&')
                .Select(p => p.Split(new[] { '=' }, 2)).Where(p => p.Length == 2)
                .ToDictionary(p => p[0], p => WebUtility.UrlDecode(p[1]));
            if (!fields.TryGetValue("skn", out var skn) || skn != KeyName) return false;
            if (!fields.TryGetValue("se", out var se) || !long.TryParse(se, out var expiry)) return false;
            return DateTimeOffset.FromUnixTimeSeconds(expiry) > DateTimeOffset.UtcNow;
        }
    }

    public class Topic
    {
        public readonly string Name;
        public readonly DateTime CreatedAt = DateTime.UtcNow;
        public readonly ConcurrentDictionary<string, Subscription> Subscriptions = new ConcurrentDictionary<string, Subscription>(StringComparer.OrdinalIgnoreCase);
        public long SequenceNumber;

        public Topic(string name) { Name = name; }

        /// <summary>Each subscription of the topic gets its own copy of the message.</summary>
        public void Publish(Message message)
        {
            ByteBuffer buffer = message.Encode();
            byte[] encoded = new byte[buffer.Length]; // the buffer's array is larger than the message it holds
            Array.Copy(buffer.Buffer, buffer.Offset, encoded, 0, buffer.Length);
            foreach (var s in Subscriptions.Values)
            {
                s.Enqueue(encoded, Interlocked.Increment(ref SequenceNumber));
            }
        }
    }

    public class Subscription
    {
        public readonly string TopicName, Name;
        public readonly DateTime CreatedAt = DateTime.UtcNow;
        public TimeSpan AutoDeleteOnIdle = TimeSpan.MaxValue;
        public readonly TimeSpan LockDuration = TimeSpan.FromSeconds(60);
        readonly object _lock = new object();
        readonly LinkedList<(byte[] body, long seq)> _waiting = new LinkedList<(byte[], long)>();
        readonly Dictionary<Guid, (byte[] body, long seq)> _locked = new Dictionary<Guid, (byte[], long)>();
        readonly List<SubscriptionLinkEndpoint> _receivers = new List<SubscriptionLinkEndpoint>();

        public Subscription(string topic, string name) { TopicName = topic; Name = name; }

        public int MessageCount { get { lock (_lock) return _waiting.Count + _locked.Count; } }

        public void Enqueue(byte[] body, long seq)
        {
            lock (_lock) { _waiting.AddLast((body, seq)); Monitor.PulseAll(_lock); }
            Pump();
        }

        /// <summary>The first waiting message, taken off the subscription (receive and delete), for a receiver in this
        /// process (the EAC stand-in); null when none comes within the wait.</summary>
        public byte[] Take(TimeSpan wait)
        {
            lock (_lock)
            {
                if (_waiting.Count == 0) Monitor.Wait(_lock, wait);
                if (_waiting.Count == 0) return null;
                var item = _waiting.First.Value;
                _waiting.RemoveFirst();
                return item.body;
            }
        }

        public void Attach(SubscriptionLinkEndpoint endpoint) { lock (_lock) _receivers.Add(endpoint); }

        public void Detach(SubscriptionLinkEndpoint endpoint) { lock (_lock) _receivers.Remove(endpoint); }

        /// <summary>Hands waiting messages to the receivers that have credit, each locked under a new lock token.</summary>
        public void Pump()
        {
            while (true)
            {
                SubscriptionLinkEndpoint receiver;
                (byte[] body, long seq) item;
                Guid token = Guid.NewGuid();
                lock (_lock)
                {
                    receiver = _receivers.FirstOrDefault(r => r.Credit > 0);
                    if (receiver == null || _waiting.Count == 0) return;
                    item = _waiting.First.Value;
                    _waiting.RemoveFirst();
                    _locked[token] = item;
                    receiver.Credit--;
                }
                var message = Message.Decode(new ByteBuffer(item.body, 0, item.body.Length, item.body.Length));
                message.MessageAnnotations ??= new MessageAnnotations();
                message.MessageAnnotations[new Symbol("x-opt-sequence-number")] = item.seq;
                message.MessageAnnotations[new Symbol("x-opt-enqueued-time")] = DateTime.UtcNow;
                message.MessageAnnotations[new Symbol("x-opt-locked-until")] = DateTime.UtcNow.Add(LockDuration);
                message.MessageAnnotations[new Symbol("x-opt-lock-token")] = token;
                receiver.Send(message, token);
            }
        }

        /// <summary>An accepted (completed) message leaves the subscription; any other outcome puts it back in front.</summary>
        public void Settle(Guid token, bool accepted)
        {
            lock (_lock)
            {
                if (!_locked.TryGetValue(token, out var item)) return;
                _locked.Remove(token);
                if (!accepted) _waiting.AddFirst(item);
            }
            if (!accepted) Pump();
        }
    }

    /// <summary>
    /// The listener's connection events. A message sent from a subscription goes out with its lock token as delivery tag
    /// (the client settles by that tag). And each connection sends an empty frame after HeartbeatMs without a frame:
    /// Mono 6.8's SslStream leaves BeginRead/BeginWrite to Stream's defaults, which let one run at a time (mono/mono
    /// issue 18865, fixed in Mono 6.10), and the client's TLS transport calls both; so its next frame waits until its
    /// pending read has got something. The empty frames (AMQP 1.0 2.4.5: one may be sent at any time) give it that.
    /// The client's open names no idle time-out; the listener sends empty frames at half the one it finds there. Those
    /// start with the client's open, which can itself wait behind the client's pending read (on a loaded machine: the
    /// bus never answered): from the listener's own open until the client's, empty frames are sent here.
    /// </summary>
    public class ListenerEvents : Amqp.Handler.IHandler
    {
        public const uint HeartbeatMs = 20;

        public bool CanHandle(Amqp.Handler.EventId id) => id == Amqp.Handler.EventId.SendDelivery || id == Amqp.Handler.EventId.ConnectionRemoteOpen || id == Amqp.Handler.EventId.ConnectionLocalOpen;

        public void Handle(Amqp.Handler.Event protocol_event)
        {
            if (protocol_event.Id == Amqp.Handler.EventId.ConnectionLocalOpen)
            {
                var connection = protocol_event.Connection;
                object writer = typeof(Connection).GetField("writer", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(connection);
                var send = typeof(Connection).Assembly.GetType("Amqp.ITransport").GetMethod("Send");
                Timer timer = null;
                timer = new Timer(_ =>
                {
                    try { if (connection.ConnectionState < ConnectionState.Opened) { send.Invoke(writer, new object[] { new ByteBuffer(new byte[] { 0, 0, 0, 8, 2, 0, 0, 0 }, 0, 8, 8) }); return; } }
                    catch (Exception) { }
                    timer?.Dispose();
                }, null, HeartbeatMs, HeartbeatMs);
            }
            else if (protocol_event.Id == Amqp.Handler.EventId.ConnectionRemoteOpen && protocol_event.Context is Open open)
            {
                open.IdleTimeOut = 2 * HeartbeatMs;
            }
            else if (protocol_event.Context is Amqp.Handler.IDelivery delivery && delivery.Message?.MessageAnnotations?[new Symbol("x-opt-lock-token")] is Guid token)
            {
                delivery.Tag = token.ToByteArray();
            }
        }
    }

    /// <summary>The SASL mechanism the Service Bus client offers (MSSBCBS): no credentials in the handshake, the token
    /// follows on $cbs.</summary>
    public class CbsSaslProfile : SaslProfile
    {
        public CbsSaslProfile() : base(new Symbol("MSSBCBS")) { }

        protected override ITransport UpgradeTransport(ITransport transport) => transport;

        protected override DescribedList GetStartCommand(string hostname) => new SaslInit { Mechanism = "MSSBCBS" };

        protected override DescribedList OnCommand(DescribedList command)
        {
            if (command.Descriptor.Code == 0x0000000000000041UL) // sasl-init
            {
                return new SaslOutcome { Code = SaslCode.Ok };
            }
            return null;
        }
    }

    /// <summary>$cbs: the client's put-token requests; a token is taken when TokenValid says so.</summary>
    public class CbsProcessor : IRequestProcessor
    {
        readonly BusNamespace _ns;
        public CbsProcessor(BusNamespace ns) { _ns = ns; }
        public int Credit => 100;

        public void Process(RequestContext request_context)
        {
            var request = request_context.Message;
            string token = request.Body as string;
            bool ok = request.ApplicationProperties != null && (string)request.ApplicationProperties["operation"] == "put-token" && _ns.TokenValid(token);
            var response = new Message
            {
                BodySection = new AmqpValue { Value = null }, // a message has a body section, here an empty one
                Properties = new Properties { CorrelationId = request.Properties?.MessageId },
                ApplicationProperties = new ApplicationProperties()
            };
            response.ApplicationProperties["status-code"] = ok ? 202 : 401;
            response.ApplicationProperties["status-description"] = ok ? "Accepted" : "Unauthorized";
            request_context.Complete(response);
        }
    }

    /// <summary>Links to entities: a sender's target is a topic, a receiver's source is a topic's subscription.</summary>
    public class EntityLinkProcessor : ILinkProcessor
    {
        readonly BusNamespace _ns;
        public EntityLinkProcessor(BusNamespace ns) { _ns = ns; }

        public void Process(AttachContext attach_context)
        {
            var attach = attach_context.Attach;
            if (!attach.Role) // the client sends: our end receives into the topic
            {
                string address = (attach.Target as Target)?.Address ?? "";
                var topic = _ns.FindTopic(address);
                if (topic == null)
                {
                    attach_context.Complete(new Error(new Symbol("amqp:not-found")) { Description = "The messaging entity '" + address + "' could not be found." });
                    return;
                }
                attach_context.Complete(new TopicLinkEndpoint(topic), 100);
            }
            else
            {
                string address = (attach.Source as Source)?.Address ?? "";
                var parts = address.Split('/');
                Subscription subscription = parts.Length == 3 && parts[1].Equals("Subscriptions", StringComparison.OrdinalIgnoreCase) ? _ns.FindSubscription(parts[0], parts[2]) : null;
                if (subscription == null)
                {
                    attach_context.Complete(new Error(new Symbol("amqp:not-found")) { Description = "The messaging entity '" + address + "' could not be found." });
                    return;
                }
                var endpoint = new SubscriptionLinkEndpoint(subscription, attach_context.Link);
                subscription.Attach(endpoint);
                attach_context.Complete(endpoint, 0);
            }
        }
    }

    public class TopicLinkEndpoint : LinkEndpoint
    {
        readonly Topic _topic;
        public TopicLinkEndpoint(Topic topic) { _topic = topic; }

        public override void OnMessage(MessageContext message_context)
        {
            _topic.Publish(message_context.Message);
            message_context.Complete();
        }

        public override void OnFlow(FlowContext flow_context) { }

        public override void OnDisposition(DispositionContext disposition_context) => disposition_context.Complete();
    }

    public class SubscriptionLinkEndpoint : LinkEndpoint
    {
        readonly Subscription _subscription;
        readonly ListenerLink _link;
        public int Credit;

        public SubscriptionLinkEndpoint(Subscription subscription, ListenerLink link) { _subscription = subscription; _link = link; }

        public void Send(Message message, Guid lock_token)
        {
            _link.SendMessage(message); // ListenerEvents gives the delivery its tag: the lock token
        }

        public override void OnMessage(MessageContext message_context) => message_context.Complete(new Error(new Symbol("amqp:not-allowed")));

        public override void OnFlow(FlowContext flow_context)
        {
            Interlocked.Add(ref Credit, flow_context.Messages);
            _subscription.Pump();
        }

        public override void OnDisposition(DispositionContext disposition_context)
        {
            byte[] tag = disposition_context.Message.DeliveryTag;
            if (tag != null && tag.Length == 16)
            {
                _subscription.Settle(new Guid(tag), disposition_context.DeliveryState is Accepted);
            }
            disposition_context.Complete();
        }

        public override void OnLinkClosed(ListenerLink link, Error error) => _subscription.Detach(this);
    }

    /// <summary>The management API: ATOM entries of topics and subscriptions.</summary>
    static class Management
    {
        static readonly XNamespace Atom = "http://www.w3.org/2005/Atom";
        static readonly XNamespace Sb = "http://schemas.microsoft.com/netservices/2010/10/servicebus/connect";

        public static async Task Handle(BusNamespace ns, HttpContext context)
        {
            var response = context.Response;
            if (!ns.TokenValid(context.Request.Headers["Authorization"].ToString()))
            {
                response.StatusCode = 401;
                return;
            }
            var path = context.Request.Path.Value.Trim('/').Split('/');
            string method = context.Request.Method;
            string body = await new StreamReader(context.Request.Body).ReadToEndAsync();
            if (path.Length == 1)
            {
                var topic = ns.FindTopic(path[0]);
                if (method == "PUT" && topic == null)
                {
                    topic = ns.CreateTopic(path[0]);
                    await Write(response, 201, TopicEntry(context, topic));
                }
                else if (method == "DELETE" && topic != null)
                {
                    ns.Topics.TryRemove(topic.Name, out _);
                    response.StatusCode = 200;
                }
                else if (method == "GET" && topic != null)
                {
                    await Write(response, 200, TopicEntry(context, topic));
                }
                else
                {
                    response.StatusCode = topic == null ? 404 : 409;
                }
            }
            else if (path.Length == 3 && path[1].Equals("Subscriptions", StringComparison.OrdinalIgnoreCase))
            {
                var topic = ns.FindTopic(path[0]);
                if (topic == null)
                {
                    response.StatusCode = 404;
                    return;
                }
                topic.Subscriptions.TryGetValue(path[2], out var subscription);
                if (method == "PUT" && subscription == null)
                {
                    subscription = new Subscription(topic.Name, path[2]);
                    var auto_delete = XElement.Parse(body).Descendants(Sb + "AutoDeleteOnIdle").FirstOrDefault();
                    if (auto_delete != null) subscription.AutoDeleteOnIdle = System.Xml.XmlConvert.ToTimeSpan(auto_delete.Value);
                    topic.Subscriptions[subscription.Name] = subscription;
                    await Write(response, 201, SubscriptionEntry(context, subscription));
                }
                else if (method == "DELETE" && subscription != null)
                {
                    topic.Subscriptions.TryRemove(subscription.Name, out _);
                    response.StatusCode = 200;
                }
                else if (method == "GET" && subscription != null)
                {
                    await Write(response, 200, SubscriptionEntry(context, subscription));
                }
                else
                {
                    response.StatusCode = subscription == null ? 404 : 409;
                }
            }
            else
            {
                response.StatusCode = 404;
            }
        }

        static Task Write(HttpResponse response, int status, XElement entry)
        {
            response.StatusCode = status;
            response.ContentType = "application/atom+xml;type=entry;charset=utf-8";
            return response.WriteAsync(entry.ToString(SaveOptions.DisableFormatting));
        }

        static XElement Entry(HttpContext context, string title, DateTime created, XElement description) =>
            new XElement(Atom + "entry",
                new XElement(Atom + "id", "https://" + context.Request.Host + context.Request.Path),
                new XElement(Atom + "title", new XAttribute("type", "text"), title),
                new XElement(Atom + "published", created.ToString("o")),
                new XElement(Atom + "updated", created.ToString("o")),
                new XElement(Atom + "content", new XAttribute("type", "application/xml"), description));

        static XElement TopicEntry(HttpContext context, Topic topic) =>
            Entry(context, topic.Name, topic.CreatedAt, new XElement(Sb + "TopicDescription",
                new XElement(Sb + "DefaultMessageTimeToLive", "P10675199DT2H48M5.4775807S"),
                new XElement(Sb + "MaxSizeInMegabytes", 1024),
                new XElement(Sb + "Status", "Active"),
                new XElement(Sb + "SubscriptionCount", topic.Subscriptions.Count)));

        static XElement SubscriptionEntry(HttpContext context, Subscription subscription) =>
            Entry(context, subscription.Name, subscription.CreatedAt, new XElement(Sb + "SubscriptionDescription",
                new XElement(Sb + "LockDuration", System.Xml.XmlConvert.ToString(subscription.LockDuration)),
                new XElement(Sb + "MessageCount", subscription.MessageCount),
                new XElement(Sb + "Status", "Active"),
                subscription.AutoDeleteOnIdle == TimeSpan.MaxValue ? null :
                    new XElement(Sb + "AutoDeleteOnIdle", System.Xml.XmlConvert.ToString(subscription.AutoDeleteOnIdle))));
    }
}
