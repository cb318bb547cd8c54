/*
 * Clear-capture-data reply holding only a Message, nested in a wrapper whose single property is
 * named after the payload type.
 */
using EAMSimObjects;
using Newtonsoft.Json;

namespace EAMSimObjects.capture.api
{
    public class ClearCaptureDataResponse 
    {
        public eacDefinitions.Message message { get; set; }
    }

    public class ClearCaptureDataResponseBlock
    {
        public ClearCaptureDataResponse ClearCaptureDataResponse { get; set; }

    }
}
