using System.Collections.Generic;
using Newtonsoft.Json;

namespace eacDefinitions.capture.getCaptureData
{
    /// <summary>
    /// Request for captured data by unit, task and test type, listing the per-asset counts wanted.
    /// </summary>
    public class CaptureData
    {
        #region Properties

        /// <summary>
        /// EAM serial number
        /// </summary>
        [JsonProperty("eam_serial_number")]
        public string eam_serial_number { get; set; }

        /// <summary>
        /// Test id
        /// </summary>
        [JsonProperty("task_id")]
        public string task_id { get; set; }

        /// <summary>
        /// Test type
        /// </summary>
        [JsonProperty("test_type_id")]
        public string test_type_id { get; set; }

        /// <summary>
        /// Collection of TS Data upload tables
        /// </summary>
        [JsonProperty("q_belmemex_ts_num_data_by_asset")]
        public List<QBelmemexTsNumDataByAsset> q_belmemex_ts_num_data_by_asset { get; set; }
        #endregion
    }
}
