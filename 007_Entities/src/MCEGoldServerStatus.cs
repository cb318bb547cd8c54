/*
 * Records a status value per enterprise, keyed by EntID, with an optional link to a TaskType.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace Entities
{
    public class MCEGoldServerStatus
    {
        [Key]
        [Column(Order = 1)]
        public int EntID { get; set; }
        [Column(Order = 2)]
        public string EnterpriseName { get; set; }

        public int Status { get; set; }

        /// <summary>
        /// Nullable, so a status row may have no task type; it pairs by name with the TaskType
        /// navigation.
        /// </summary>
        public int? TaskTypeId { get; set; }

        public TaskType TaskType { get; set; }

    }
}
