/*
 * Returns one AvailableImage description with a Message, nested under a wrapper field named after
 * the payload type.
 */
using Util;
using eacDefinitions;

namespace EAMSimObjects.capture.api
{
    public class GetUploadedImageInfoResponseBlock
    {
        public GetUploadedImageInfoResponse GetUploadedImageInfoResponse;
    }

    public class GetUploadedImageInfoResponse
    {
        public AvailableImage availableImage;
        public Message message;
    }
}
