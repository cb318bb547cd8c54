/*
 * Cancel-capture reply holding only a Message, nested in a wrapper whose single property is named
 * after the payload type.
 */
using EAMSimObjects;
using Newtonsoft.Json;

namespace EAMSimObjects.capture.api
{
    public class CancelCaptureResponse
    {
        public eacDefinitions.Message message { get; set; }
    }

    public class CancelCaptureResponseBlock
    {
        public CancelCaptureResponse CancelCaptureResponse { get; set; }

    }
}
