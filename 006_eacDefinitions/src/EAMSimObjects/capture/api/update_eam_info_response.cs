/*
 * Update-EAM-info reply holding only a Message, nested in a wrapper whose single property is named
 * after the payload type.
 */
using EAMSimObjects;
using Newtonsoft.Json;
using eacDefinitions;

namespace EAMSimObjects.capture.api
{
    public class UpdateEAMInfoResponse 
    {
        public eacDefinitions.Message message { get; set; }
    }

    public class UpdateEAMInfoResponseBlock
    {
        public UpdateEAMInfoResponse UpdateEAMInfoResponse { get; set; }

    }
}
