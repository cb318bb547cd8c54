using System.Collections.Generic;
using Newtonsoft.Json;

namespace eacDefinitions.capture.processCaptureData
{
    /// <summary>
    /// Capture data to be processed, addressed by unit serial number, IP address and task id.
    /// </summary>
    public class EamCapture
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
        /// EAM ip address
        /// </summary>
        [JsonProperty("ip_address")]
        public string ip_address { get; set; }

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

        /// <summary>
        /// Serialized through Newtonsoft.Json's DataSet converter, so table and column names become
        /// part of the JSON contract.
        /// </summary>
        [JsonProperty("eam_test_setup")]
        public System.Data.DataSet eam_test_setup { get; set; }

        #endregion
    }
}
