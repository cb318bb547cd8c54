/*
 * Returns EAM details, image information, last-installation information and a status Message
 * together. They are nested under the wrapper property getEAMInfoResponse.
 */
using EAMSimObjects;
using Newtonsoft.Json;
using eacDefinitions;

namespace EAMSimObjects.state.api
{
    public class GetEAMInfoResponse 
    {
        public EAMInfoBlock eamInfo { get; set; }
        public ImageInfo imageInfo { get; set; }
        public LastInstallationInfo lastInstallationInfo { get; set; }
        public eacDefinitions.Message message { get; set; }
    }

    public class GetEAMInfoResponseBlock 
    {
        public GetEAMInfoResponse getEAMInfoResponse { get; set; }
    }
}
