/*
 * Snapshot of an EAM's state and its current task's progress, with a TaskInfoBlock and a message
 * nested as objects. The ints and the DateTime are value types that cannot be null, so keys absent
 * from the JSON leave them at their defaults.
 */
using System;
using Newtonsoft.Json;

namespace eacDefinitions.state.showEamState
{
    public class EamState
    {
        #region Properties

        /// <summary>
        /// EAM serial number
        /// </summary>
        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        [JsonProperty("eam_state_code")]
        public int eam_state_code { get; set; }

        [JsonProperty("task_id")]
        public string task_id { get; set; }

        [JsonProperty("pct_completed")]
        public int pct_completed { get; set; }

        [JsonProperty("total_num_sample")]
        public int total_num_sample { get; set; }

        /// <summary>
        /// Newtonsoft.Json parses this as a DateTime, and an absent key leaves it at
        /// DateTime.MinValue.
        /// </summary>
        [JsonProperty("gmt_eam_datetime")]
        public DateTime gmt_eam_datetime { get; set; }

        [JsonProperty("eam_temperature")]
        public string eam_temperature { get; set; }

        [JsonProperty("taskInfoBlock")]
        public TaskInfoBlock taskInfoBlock { get; set; }

        [JsonProperty("message")]
        public Message message { get; set; }

        #endregion
    }
}
