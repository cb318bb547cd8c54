/*
 * Describes a release, keyed by ReleaseId, with version, database version, app name, product id
 * and app mode id.
 */
using System.ComponentModel.DataAnnotations;

namespace Entities
{
    public class ReleaseInfo
    {
        [Key]
        public int ReleaseId { get; set; }
        public string Version { get; set; }
        public string DbVersion { get; set; }
        public string AppName { get; set; }
        public string BelmeMexProductID { get; set; }
        public int AppModeId { get; set; }
    }
}
