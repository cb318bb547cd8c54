/*
 * Names a server task type, keyed by TaskTypeId, which MCEGoldServerStatus references.
 */
using System.ComponentModel.DataAnnotations;

namespace Entities
{
    public class TaskType
    {
        [Key]
        public int TaskTypeId { get; set; }
        public string MCEGoldServerTaskTypeName { get; set; }
    }
}
