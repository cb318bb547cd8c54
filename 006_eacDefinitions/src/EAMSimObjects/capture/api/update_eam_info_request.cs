/*
 * Request that updates an EAM's serial number, model name and model number. The EAMInfo it sends
 * is nested two wrapper levels deep.
 */
using EAMSimObjects;
using Newtonsoft.Json;

namespace EAMSimObjects.capture.api
{
    public class UpdateEAMInfoRequestBlock 
    {
        public UpdateEAMInfoRequest UpdateEAMInfoRequest { get; set; }
    }

    public class UpdateEAMInfoRequest
    {
        public EAMInfo eamInfo;
    }

    public class EAMInfo
    {
        public string eam_serial_number;
        public string eam_model_name;
        public string eam_model_number;
    }
}
