/*
 * Describes one downloadable package file by its size, checksum, location and name, tied to an
 * AppMode and a ReleaseInfo.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;


namespace Entities
{
    public class PackageInfo
    {
        [Key]
        [Column(Order = 0)]
        public int AppModeId { get; set; }

        /// <summary>
        /// ForeignKey names the ReleaseInfo navigation below, so this holds that release's id.
        /// </summary>
        [ForeignKey("ReleaseInfo")]
        [Column(Order = 1)]
        public int ReleaseInfoId { get; set; }
        public int Size { get; set; }
        public string CheckSum { get; set; }
        public string Location { get; set; }
        public string FileName { get; set; }
        public AppMode AppMode { get; set; }
        public ReleaseInfo ReleaseInfo { get; set; }
        public string BelmeMexProductID { get; set; }
}
}
