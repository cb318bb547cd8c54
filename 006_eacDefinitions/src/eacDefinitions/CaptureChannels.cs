/*
 * Deserialization shape that holds one channel name as a string.
 */
namespace eacDefinitions
{
    public class CaptureChannels
    {
        public string channel { get; set; }
    }

}
