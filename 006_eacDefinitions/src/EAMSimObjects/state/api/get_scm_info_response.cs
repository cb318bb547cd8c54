/*
 * Returns a list of ScmInfo records with a status Message. ScmInfo is both the list's property
 * name and its element type.
 */
using EAMSimObjects;
using System.Collections.Generic;
using Newtonsoft.Json;
using eacDefinitions;

namespace EAMSimObjects.state.api
{
    public class GetScmInfoResponse 
    {
        public List<ScmInfo> ScmInfo { get; set; }
        public eacDefinitions.Message message { get; set; }
    }

    public class GetScmInfoResponseBlock 
    {
        public GetScmInfoResponse getScmInfoResponse { get; set; }
    }
}
