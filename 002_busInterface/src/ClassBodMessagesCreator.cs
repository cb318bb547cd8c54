/*
 * Builds outgoing EAM capture BODs as compact JSON by loading a template from the BODs folder
 * under the application base directory and overwriting fields in it. The request builder takes its
 * identifiers as arguments. The acknowledgement builder parses the request text and copies its
 * task, sender and test identifiers from it, so it expects a request shaped like the one the
 * request builder produces.
 */
using Newtonsoft.Json.Linq;
using System;
using System.IO;

namespace busInterface
{
    public class ClassBodMessagesCreator
    {
        public static string CreateEAMCapatureMessage(string taskId, string eacId, string eamId, string testTypeId, string userIdent)
        {
            // The template is read from disk on every call, and it must already contain each
            // intermediate object written below, because indexing a missing key returns null and
            // assigning through that null throws.
            string path = AppDomain.CurrentDomain.BaseDirectory + @"BODs\Request_Capture.json";
            JObject reqMessage = JObject.Parse(File.ReadAllText(path));


            // Each message gets a fresh GUID as its bodId; the time is taken in UTC, and T and Z
            // are not custom format specifiers, so they appear literally in the timestamp.
            reqMessage["processEamCapture"]["applicationArea"]["bodId"] = Guid.NewGuid().ToString();
            reqMessage["processEamCapture"]["applicationArea"]["creationDateTime"] = DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ");
            reqMessage["processEamCapture"]["applicationArea"]["sender"]["taskId"] = taskId;
            reqMessage["processEamCapture"]["applicationArea"]["sender"]["logicalId"] = userIdent;
            reqMessage["processEamCapture"]["applicationArea"]["receiver"]["logicalId"] = eacId;

            reqMessage["processEamCapture"]["dataAera"]["process"]["action"] = "Add";
            reqMessage["processEamCapture"]["dataAera"]["process"]["actionExpression"] = "/processEAMCapture/dataAera/eamCapture";
            reqMessage["processEamCapture"]["dataAera"]["eamCapture"]["parameters"]["test"]["eamId"] = eamId;
            reqMessage["processEamCapture"]["dataAera"]["eamCapture"]["parameters"]["test"]["testTypeId"] = testTypeId;
            
            // Formatting.None gives single-line JSON with no indentation.
            return reqMessage.ToString(Newtonsoft.Json.Formatting.None);
        }

        public static string CreateAckEAMCaptureMessage(string success, string messageCode, string messageText, string eacId, string reqBodMessage)
        {
            string path = AppDomain.CurrentDomain.BaseDirectory + @"BODs\Acknowledge_Capture.json";
            JObject reqMessage = JObject.Parse(File.ReadAllText(path));
            JObject reqProcRecord = JObject.Parse(reqBodMessage);


            reqMessage["acknowledgeEamCapture"]["applicationArea"]["bodId"] = Guid.NewGuid().ToString();
            reqMessage["acknowledgeEamCapture"]["applicationArea"]["creationDateTime"] = DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ");
            // Roles are swapped for the reply: the request's task id is kept, this side's eacId
            // becomes the sender, and the request's sender logicalId becomes the receiver.
            reqMessage["acknowledgeEamCapture"]["applicationArea"]["sender"]["taskId"] = reqProcRecord["processEamCapture"]["applicationArea"]["sender"]["taskId"];
            reqMessage["acknowledgeEamCapture"]["applicationArea"]["sender"]["logicalId"] = eacId;
            reqMessage["acknowledgeEamCapture"]["applicationArea"]["receiver"]["logicalId"] = reqProcRecord["processEamCapture"]["applicationArea"]["sender"]["logicalId"];

            reqMessage["acknowledgeEamCapture"]["dataAera"]["acknowledge"]["action"] = "Add";
            reqMessage["acknowledgeEamCapture"]["dataAera"]["acknowledge"]["actionExpression"] = "/acknowledgeEamCapture/dataAera/eamCapture";
            // The identifiers move from the request's test node to directly under parameters,
            // since the acknowledgement has no test level.
            reqMessage["acknowledgeEamCapture"]["dataAera"]["eamCapture"]["parameters"]["eamId"] = reqProcRecord["processEamCapture"]["dataAera"]["eamCapture"]["parameters"]["test"]["eamId"];
            reqMessage["acknowledgeEamCapture"]["dataAera"]["eamCapture"]["parameters"]["testTypeId"] = reqProcRecord["processEamCapture"]["dataAera"]["eamCapture"]["parameters"]["test"]["testTypeId"];

            // success is written as a JSON string, not a boolean.
            reqMessage["acknowledgeEamCapture"]["dataAera"]["eamCapture"]["apiMessage"]["success"] = success;
            reqMessage["acknowledgeEamCapture"]["dataAera"]["eamCapture"]["apiMessage"]["messageCode"] = messageCode;
            reqMessage["acknowledgeEamCapture"]["dataAera"]["eamCapture"]["apiMessage"]["messageText"] = messageText;

            return reqMessage.ToString(Newtonsoft.Json.Formatting.None);
        }

    }
}
