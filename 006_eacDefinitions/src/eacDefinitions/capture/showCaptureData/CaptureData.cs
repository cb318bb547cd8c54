using System.Collections.Generic;
using Newtonsoft.Json;


namespace eacDefinitions.capture.showCaptureData
{
    /// <summary>
    /// Full capture reply; num_sample, samp_freq_factor and line_frequency describe the samples in
    /// captureDataBlock.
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
        /// Number of samples captured
        /// </summary>
        [JsonProperty("num_sample")]
        public int num_sample { get; set; }

        /// <summary>
        /// Factor used to calculate sampling frequency.
        /// </summary>
        [JsonProperty("samp_freq_factor")]
        public double samp_freq_factor { get; set; }

        /// <summary>
        /// Line Frequency - Hz
        /// </summary>
        [JsonProperty("line_frequency")]
        public int line_frequency { get; set; }

        /// <summary>
        /// Capture event data
        /// </summary>
        [JsonProperty("captureEventData")]
        public CaptureEventData captureEventData { get; set; }

        /// <summary>
        /// Per-asset sample counts; the list may be empty or null when no asset data was captured.
        /// </summary>
        [JsonProperty("q_belmemex_ts_num_data_by_asset")]
        public List<QBelmemexTsNumDataByAsset> q_belmemex_ts_num_data_by_asset { get; set; }

        /// <summary>
        /// Capture data by channel
        /// </summary>
        [JsonProperty("captureDataBlock")]
        public List<CaptureDataBlock> captureDataBlock { get; set; }

        /// <summary>
        /// SCM configuration information stored on the EAM
        /// </summary>
        [JsonProperty("scmConfigurationBlock")]
        public List<SCMConfigurationBlock> scmConfigurationBlock { get; set; }

        /// <summary>
        /// Status of the capture reply; read it before trusting the data blocks above.
        /// </summary>
        [JsonProperty("message")]
        public Message message { get; set; }

        #endregion
    }
}
