/*
 * Carries a single integer state code for a cancel-capture request, nested inside a wrapper with
 * one member.
 */
using EAMSimObjects;
using Newtonsoft.Json;

namespace EAMSimObjects.capture.api
{
    public class CancelCaptureRequest
    {
        public int eam_state_code { get; set; }
    }

    public class CancelCaptureRequestBlock
    {
        public CancelCaptureRequest CancelCaptureRequest { get; set; }
    }
}
