/*
 * Describes an enterprise with a composite key of EntID and ReleaseInfoId, a name, a download flag
 * and a navigation to its ReleaseInfo.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Entities
{
    public class EnterpriseInfo
    {
        [DatabaseGenerated(DatabaseGeneratedOption.None)]
        public ReleaseInfo ReleaseInfo { get; set; }
        /// <summary>
        /// Column orders 1 and 3 set EntID before ReleaseInfoId in the composite key.
        /// </summary>
        [Key]
        [Column(Order = 1)]
        public int EntID { get; set; }
        public string EnterpriseName { get; set; }
        [Key]
        [Column(Order = 3)]
        public int ReleaseInfoId { get; set; }
        public int EnableDownload { get; set; }
    }
}
