/*
 * Asset reference whose UUID starts as the same fixed value in every instance.
 */
namespace ProcessLayerDef.DTOs
{
    public class CCOMAssetDTO
    {
        public string UUID = "33d05011-466d-4563-b079-01703e787ae9";
    }
}
