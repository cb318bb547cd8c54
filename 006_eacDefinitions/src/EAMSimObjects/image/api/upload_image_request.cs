/*
 * Upload request carrying an image as a raw byte array, nested inside uploadImageRequest and then
 * eam_image.
 */
using System;
using Util;

namespace EAMSimObjects.image.api
{
    public class UploadImageRequestBlock
    {
        public UploadImageRequest uploadImageRequest;
    }

    public class UploadImageRequest
    {
        public EamImage eam_image;
    }

    public class EamImage
    {
        public Byte[] image;
    }
}
