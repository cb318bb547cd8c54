/*
 * Upload-image reply holding only a Message. Its wrapper uses a public field rather than a
 * property.
 */
using EAMSimObjects;
using Util;
using eacDefinitions;

namespace EAMSimObjects.image.api
{
    public class UploadImageResponseBlock 
    {
        public UploadImageResponse UploadImageResponse;
    }

    public class UploadImageResponse
    {
        public Message message { get; set; }
    }
}
