/*
 * Reports install progress as an integer percentage and an output string with a Message. The
 * wrapper field getInstallProgressResponse starts lower-case, unlike most wrappers here.
 */
using Util;
using eacDefinitions;

namespace EAMSimObjects.capture.api
{
    public class GetInstallProgressResponseBlock 
    {
        public GetInstallProgressResponse getInstallProgressResponse;
    }

    public class GetInstallProgressResponse
    {
        public int pct_completed;
        public string output;
        public Message message;
    }
}
