/*
 * Sends a list of ScmInfo records in one update request. The property ScmInfoBlock is a list
 * despite its name.
 */
using eacDefinitions;
using EAMSimObjects;
using System.Collections.Generic;
using Newtonsoft.Json;

namespace EAMSimObjects.capture.api
{
    public class UpdateSCMInfoRequest 
    {
        public List<ScmInfo> ScmInfoBlock { get; set; }
    }

    public class UpdateSCMInfoRequestBlock 
    {
        public UpdateSCMInfoRequest UpdateSCMInfoRequest { get; set; }
    }
}
