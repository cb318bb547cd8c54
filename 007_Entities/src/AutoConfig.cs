/*
 * Holds an enterprise id, a setup flag, raw configuration bytes and a last-update time kept as a
 * string.
 */
namespace Entities
{
    public class AutoConfig
    {
        public int EntId { get; set; }
        public bool EACSetup { get; set; }
        public byte[] Configurations { get; set; }
        public string GMTLastUpdate { get; set; }
    }
}
