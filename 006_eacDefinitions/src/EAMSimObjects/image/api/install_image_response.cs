/*
 * Install-image reply holding only a Message, under the lower-case wrapper field
 * installImageResponse.
 */
using Util;
using eacDefinitions;

namespace EAMSimObjects.image.api
{
    public class InstallImageResponseBlock
    {
        public InstallImageResponse installImageResponse;
    }

    public class InstallImageResponse
    {
        public Message message;
    }
}
