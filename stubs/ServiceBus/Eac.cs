// Stand-in for an EAC controller answering on the bus (the EAC box that the program's EAC screens talk to: a machine
// that can't be had). It subscribes to the request topic (mcegold-to-eac) under its own UUID, takes the BOD commands
// addressed to it (receiver logicalID its UUID, or none), and publishes its replies on the reply topic
// (eac-to-mcegold) in the BOD form the program's readers parse (eacDefinitions.bodInterface): the reply's sender is
// the EAC, its receiver the request's sender, its task and BOD ids the request's.
//  - getAllLiveEAMStatus -> showAllLiveEamStatus: the message block and EAMs, the live state of the EAC's EAMs
//                           (FormEAC_EAMTestSchedulesStatus reads message_code, and allLiveEamStatus.EAMs under dataArea).
//  - publishLiveEAMStatus -> one syncLiveEAMStatus per EAM: its live state, the one EAM as an object at
//                           dataArea.liveEAMStatus.EAMs (the status window updates that EAM's row).
// Other commands get no reply (pingStatus is sent without waiting for one; no screen reads it).
// Settings (appsettings.json or command line, e.g. --Eac:Uuid=...): "Eac:Uuid" (no EAC runs without one),
// "Eac:RequestTopic", "Eac:ReplyTopic", "Eac:Eams" (the EAMs on the EAC: Name, Serial, Online).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using System.Threading;
using Amqp;
using Amqp.Framing;
using Microsoft.Extensions.Configuration;

namespace ServiceBusStandIn
{
    public class EacStandIn
    {
        public class Eam
        {
            public string Name { get; set; } = "";
            public string Serial { get; set; } = "";
            public bool Online { get; set; } = true;
            /// <summary>The EAM's test state: 0 idle (no test runs on a stand-in EAM).</summary>
            public int TestStatusCode { get; set; }
            /// <summary>The EAM's test mode: 0 idle.</summary>
            public string TestModeId { get; set; } = "0";
        }

        readonly BusNamespace _ns;
        readonly string _uuid;
        readonly Topic _requests, _replies;
        readonly List<Eam> _eams;
        readonly Subscription _subscription;

        public EacStandIn(BusNamespace ns, IConfiguration settings)
        {
            _ns = ns;
            _uuid = settings["Uuid"];
            _requests = ns.CreateTopic(settings["RequestTopic"] ?? "mcegold-to-eac");
            _replies = ns.CreateTopic(settings["ReplyTopic"] ?? "eac-to-mcegold");
            _eams = settings.GetSection("Eams").Get<List<Eam>>() ?? new List<Eam>();
            _subscription = new Subscription(_requests.Name, _uuid);
            _requests.Subscriptions[_uuid] = _subscription;
        }

        /// <summary>Takes the requests off the EAC's subscription as they come.</summary>
        public void Start()
        {
            var thread = new Thread(() =>
            {
                while (true)
                {
                    byte[] encoded = _subscription.Take(TimeSpan.FromSeconds(1));
                    if (encoded == null) continue;
                    try
                    {
                        var request = Message.Decode(new ByteBuffer(encoded, 0, encoded.Length, encoded.Length));
                        foreach (string reply in Answer(BodyText(request)))
                        {
                            _replies.Publish(new Message { BodySection = new Data { Binary = Encoding.UTF8.GetBytes(reply) }, Properties = new Properties { MessageId = Guid.NewGuid().ToString() } });
                        }
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine("EAC stand-in: " + ex.Message);
                    }
                }
            }) { IsBackground = true, Name = "EAC " + _uuid };
            thread.Start();
            Console.WriteLine("EAC stand-in " + _uuid + ": " + _requests.Name + " -> " + _replies.Name + ", " + _eams.Count + " EAM(s)");
        }

        static string BodyText(Message message)
        {
            if (message.BodySection is Data data) return Encoding.UTF8.GetString(data.Binary);
            return message.Body as string;
        }

        /// <summary>The replies to one BOD command: none when it is not for this EAC or not one it answers.</summary>
        public IEnumerable<string> Answer(string bod)
        {
            var root = JsonNode.Parse(bod) as JsonObject;
            if (root == null || root.Count != 1) yield break;
            var (command, body) = root.First();
            var area = body?["applicationArea"];
            string sender = (string)area?["sender"]?["logicalID"] ?? "";
            string task = (string)area?["sender"]?["taskID"] ?? "";
            string receiver = (string)area?["receiver"]?["logicalID"] ?? "";
            string bod_id = (string)area?["bODID"] ?? "";
            if (receiver != "" && !receiver.Equals(_uuid, StringComparison.OrdinalIgnoreCase)) yield break;
            string text = (string)body?["dataArea"]?.AsObject().Skip(1).FirstOrDefault().Value?["message"] ?? "";

            switch (command)
            {
                case "getAllLiveEAMStatus":
                    var eams = new JsonArray();
                    foreach (var eam in _eams) eams.Add(LiveStatus(eam));
                    yield return Reply("showAllLiveEamStatus", sender, task, bod_id, new JsonObject { ["message"] = MessageBlock(text), ["EAMs"] = eams });
                    break;
                case "publishLiveEAMStatus":
                    foreach (var eam in _eams)
                        yield return Reply("syncLiveEAMStatus", sender, task, bod_id, new JsonObject { ["message"] = MessageBlock(text), ["EAMs"] = LiveStatus(eam) });
                    break;
            }
        }

        /// <summary>An EAM's live state as the status window reads it.</summary>
        static JsonObject LiveStatus(Eam eam) => new JsonObject
        {
            ["eam_name"] = eam.Name,
            ["eam_serial_number"] = eam.Serial,
            ["online"] = eam.Online ? "1" : "0",
            ["test_status_code"] = eam.TestStatusCode.ToString(),
            ["test_mode_id"] = eam.TestModeId
        };

        /// <summary>The "message" block of a reply (bodInterface.getJSonMessageStringFormat's fields).</summary>
        static JsonObject MessageBlock(string text) => new JsonObject { ["success"] = 1, ["message_code"] = "0001", ["message_text"] = text, ["message_details"] = "" };

        /// <summary>A BOD in bodInterface's layout: the interface name, its application area, and the data area with the
        /// verb (the name up to its first capital) and the noun (the rest, its first letter lower case).</summary>
        string Reply(string interface_name, string receiver, string task, string bod_id, JsonObject noun)
        {
            int split = interface_name.TakeWhile(char.IsLower).Count();
            string verb = interface_name.Substring(0, split);
            string noun_name = char.ToLower(interface_name[split]) + interface_name.Substring(split + 1);
            var reply = new JsonObject
            {
                [interface_name] = new JsonObject
                {
                    ["releaseID"] = "9.0",
                    ["versionID"] = "1.0",
                    ["applicationArea"] = new JsonObject
                    {
                        ["sender"] = new JsonObject { ["logicalID"] = _uuid, ["taskID"] = task },
                        ["receiver"] = new JsonObject { ["logicalID"] = receiver },
                        ["compressedData"] = "0",
                        ["creationDateTime"] = DateTime.UtcNow.ToString("o"),
                        ["bODID"] = bod_id
                    },
                    ["dataArea"] = new JsonObject { [verb] = new JsonObject(), [noun_name] = noun }
                }
            };
            return reply.ToJsonString();
        }
    }
}
