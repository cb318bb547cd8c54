/*
 * Reads BOD messages held as JSON text: one method names a message by its top-level key, and two
 * others follow the fixed processEamCapture, dataAera, eamCapture, parameters, test path to reach
 * the capture identifiers.
 */
using Newtonsoft.Json.Linq;
using System;

namespace busInterface
{
    public class ClassBODMessageHandler
    {
        public static string getInterfaceName(string bodMessage)
        {
            try
            {
                JObject message = JObject.Parse(bodMessage);
                
                // The loop returns on its first pass, so the result is the first top-level
                // property name; an empty object falls through to the empty string, and
                // unparseable text is returned unchanged.
                foreach (var item in message)
                {
                    return item.Key;
                }

                return "";
            }
            catch (Exception)
            {
                return bodMessage;
            }
        }

        public void ValidateProcessEamCapture(string interfaceName, string bodId, string creationDateTime, string bodMessage)
        {
            try
            {
                JObject messageProcessEamCapture = JObject.Parse(bodMessage);

                // A missing level yields a null token whose indexing throws, and the rethrow
                // passes that to the caller, so returning normally means the path is present.
                string eamId = (string)messageProcessEamCapture["processEamCapture"]["dataAera"]["eamCapture"]["parameters"]["test"]["eamId"];
                
            }
            catch (Exception)
            {
                throw;
            }
        }

        public void getProcessEAMCaptureParams(string bodMessage, out string eamId, out string testTypeId)
        {

            
                JObject messageProcessEamCapture = JObject.Parse(bodMessage);

                // With no catch here, parse errors and missing levels reach the caller.
                eamId = (string)messageProcessEamCapture["processEamCapture"]["dataAera"]["eamCapture"]["parameters"]["test"]["eamId"];
                testTypeId = (string)messageProcessEamCapture["processEamCapture"]["dataAera"]["eamCapture"]["parameters"]["test"]["testTypeId"];
        }
    }
}
