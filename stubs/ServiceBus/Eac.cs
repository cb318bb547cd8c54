// Stand-in for an EAC controller answering on the bus (the EAC box that the program's EAC screens talk to: a machine
// that can't be had). It subscribes to the request topic (mcegold-to-eac) under its own UUID, takes the BOD commands
// addressed to it (receiver logicalID its UUID, or none), and publishes its replies on the reply topic
// (eac-to-mcegold) in the BOD form the program's readers parse (eacDefinitions.bodInterface): the reply's sender is
// the EAC, its receiver the request's sender, its task and BOD ids the request's.
//  - getAllLiveEAMStatus -> showAllLiveEamStatus: the message block and EAMs, the live state of the EAC's EAMs
//                           (FormEAC_EAMTestSchedulesStatus reads message_code, and allLiveEamStatus.EAMs under dataArea).
//  - publishLiveEAMStatus -> one syncLiveEAMStatus per EAM: its live state, the one EAM as an object at
//                           dataArea.liveEAMStatus.EAMs (the status window updates that EAM's row).
//  - getTaskState -> the task's queue row in the program's database (Eac:Database, the connection string of the
//                           database the program queues its tasks in: eac_task_queue, data_value as the data layer
//                           stores it). A task not yet completed is carried out as the EAC does: its package row
//                           (eac_task_package) is written and the row marked completed; the reply is showTaskState
//                           (task_uuid, local_completed, network_completed) and, for a completed task,
//                           syncRetrievedData to the task's agent under the task's id. getMeventNumData (the trend
//                           plot's data) packs the asset's stored readings of the test type asked (see MeventNumData),
//                           getTestHistoryEventPackage (the historian's Get Tests) the asset's test events in the time
//                           range (a TestHistoryEventPackage): a stand-in EAM has taken none, so its package is empty.
// Other commands get no reply (pingStatus is sent without waiting for one; no screen reads it).
// Settings (appsettings.json or command line, e.g. --Eac:Uuid=...): "Eac:Uuid" (no EAC runs without one),
// "Eac:RequestTopic", "Eac:ReplyTopic", "Eac:Eams" (the EAMs on the EAC: Name, Serial, Online), "Eac:Database".
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using System.Threading;
using System.Xml.Linq;
using Amqp;
using Amqp.Framing;
using Microsoft.Data.SqlClient;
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

        readonly string _uuid;
        readonly Topic _requests, _replies;
        readonly List<Eam> _eams;
        readonly Subscription _subscription;
        readonly string _database;

        public EacStandIn(BusNamespace ns, IConfiguration settings)
        {
            _uuid = settings["Uuid"];
            _requests = ns.CreateTopic(settings["RequestTopic"] ?? "mcegold-to-eac");
            _replies = ns.CreateTopic(settings["ReplyTopic"] ?? "eac-to-mcegold");
            _eams = settings.GetSection("Eams").Get<List<Eam>>() ?? new List<Eam>();
            _database = settings["Database"];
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
            // The program's getTaskState ends its data with a comma.
            var root = JsonNode.Parse(bod, documentOptions: new JsonDocumentOptions { AllowTrailingCommas = true }) as JsonObject;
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
                case "getTaskState":
                    string task_uuid = (string)body?["dataArea"]?.AsObject().Skip(1).FirstOrDefault().Value?["task_uuid"] ?? "";
                    if (_database == null || !Guid.TryParse(task_uuid, out Guid task_guid)) break;
                    bool completed = CarryOut(task_guid, out string agent);
                    if (agent == null) break;
                    yield return Reply("showTaskState", sender, task_uuid, bod_id, new JsonObject { ["message"] = MessageBlock(text), ["task_uuid"] = task_uuid, ["local_completed"] = completed ? "1" : "0", ["network_completed"] = completed ? "1" : "0" });
                    if (completed) yield return Reply("syncRetrievedData", agent, task_uuid, bod_id, new JsonObject { ["message"] = MessageBlock("retrieved data"), ["task_uuid"] = task_uuid });
                    break;
            }
        }

        /// <summary>The task's queue row (its agent, null where there is none): a task not completed yet is carried out,
        /// its package written and the row marked completed. True when the task is completed.</summary>
        bool CarryOut(Guid task_uuid, out string agent)
        {
            agent = null;
            using var connection = new SqlConnection(_database);
            connection.Open();
            string request = null, completed = null;
            using (var read = new SqlCommand("select agent_uuid, completed, data_value from eac_task_queue where task_uuid = @task", connection))
            {
                read.Parameters.AddWithValue("@task", task_uuid.ToString());
                using var row = read.ExecuteReader();
                if (!row.Read()) return false;
                agent = row.IsDBNull(0) ? "" : row.GetValue(0).ToString();
                completed = row.IsDBNull(1) ? "0" : row.GetValue(1).ToString();
                request = row.IsDBNull(2) ? "" : Decode((byte[])row.GetValue(2));
            }
            if (completed == "1") return true;
            var noun = JsonNode.Parse(request, documentOptions: new JsonDocumentOptions { AllowTrailingCommas = true })?.AsObject().First();
            string package;
            var asked = noun?.Value?["dataArea"]?.AsObject().Skip(1).FirstOrDefault().Value;
            if (noun?.Key == "getMeventNumData")
                package = Reply("showMeventNumData", agent, task_uuid.ToString(), "", MeventNumData(connection, (string)asked?["asset_uuid"], (string)asked?["test_type_id"]));
            else if (noun?.Key == "getTestHistoryEventPackage")
                package = new JsonObject { ["Success"] = 1, ["MessageCode"] = 1, ["MessageText"] = "", ["testEventNumTemplate"] = new JsonArray(), ["testEventScalarTemplate"] = new JsonArray(), ["testEventEntries"] = new JsonArray() }.ToJsonString();
            else return false;
            using (var write = new SqlCommand("insert into eac_task_package (task_UUID, data_value) values (@task, @data)", connection))
            {
                write.Parameters.AddWithValue("@task", task_uuid.ToString());
                write.Parameters.Add("@data", System.Data.SqlDbType.Image).Value = Encode(package);
                write.ExecuteNonQuery();
            }
            using (var mark = new SqlCommand("update eac_task_queue set completed = '1', gmt_completed_time = @now where task_uuid = @task", connection))
            {
                mark.Parameters.AddWithValue("@now", DateTime.UtcNow);
                mark.Parameters.AddWithValue("@task", task_uuid.ToString());
                mark.ExecuteNonQuery();
            }
            return true;
        }

        /// <summary>The trend plot's data: the readings the EAC's EAMs took of the asset in tests of the type asked (its
        /// measurement events: test events of measurement source 3, the mevent_num_data of the asset's measurement
        /// locations at their times), a package per measurement type whose data is its rows (gmt_event, lc_status,
        /// data_value) as a DataSet's XML in UTF-16, base64, as FormTrendPlotChart reads it.</summary>
        JsonObject MeventNumData(SqlConnection connection, string asset, string test_type)
        {
            var rows = new List<object[]>();
            using (var read = new SqlCommand("select r.belmemex_mloc_type_id, r.belmemex_ml_name, d.eu_db_site, d.eu_db_id, d.eu_type_code, d.gmt_event, d.lc_status, d.data_value from belmemex_test_event e" +
                " join meas_location l on l.asset_UUID = e.asset_UUID and l.lc_belmemex_as_sect_id = e.belmemex_as_sect_id join mevent_num_data d on d.meas_loc_UUID = l.UUID and d.gmt_event = e.gmt_event" +
                " join ref_belmemex_meas_loc r on r.belmemex_mloc_id = l.lc_belmemex_mloc_id and r.belmemex_as_sect_id = l.lc_belmemex_as_sect_id" +
                " where e.asset_UUID = @asset and e.test_type_id = @type and e.measurement_source = 3 order by r.belmemex_mloc_type_id, d.gmt_event", connection))
            {
                read.Parameters.AddWithValue("@asset", asset ?? "");
                read.Parameters.AddWithValue("@type", test_type ?? "");
                using var row = read.ExecuteReader();
                while (row.Read()) { var values = new object[row.FieldCount]; row.GetValues(values); rows.Add(values); }
            }
            var packages = new JsonArray();
            foreach (var type in rows.GroupBy(r => r[0].ToString()))
            {
                var data = new XElement("NewDataSet", type.Select(r => new XElement("Table", new XElement("gmt_event", ((DateTime)r[5]).ToString("s")), new XElement("lc_status", r[6]), new XElement("data_value", Convert.ToString(r[7], CultureInfo.InvariantCulture)))));
                var first = type.First();
                packages.Add(new JsonObject { ["belmemex_mloc_type_id"] = type.Key, ["belmemex_ml_name"] = first[1].ToString(), ["eu_db_site"] = first[2].ToString(), ["eu_db_id"] = first[3].ToString(), ["eu_type_code"] = first[4].ToString(), ["data"] = Convert.ToBase64String(Encoding.Unicode.GetBytes(data.ToString())) });
            }
            return new JsonObject { ["asset_uuid"] = asset, ["test_type_id"] = test_type, ["package"] = packages, ["message"] = MessageBlock("getMeventNumData") };
        }

        /// <summary>data_value as the data layer stores it: UTF-16 text after its mark, or plain ASCII.</summary>
        const string Mark = "@<('.'<)@";
        static string Decode(byte[] data)
        {
            string text = Encoding.Unicode.GetString(data);
            return text.StartsWith(Mark) ? text.Substring(Mark.Length) : Encoding.ASCII.GetString(data);
        }
        static byte[] Encode(string text) => Encoding.Unicode.GetBytes(Mark + text);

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
