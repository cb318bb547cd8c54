using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace eacDefinitions
{
    // This is the standard message passed back from Server
    public class Status
    {
        public string message;
    }
    /// <summary>
    /// success is an int from the server, not a bool.
    /// </summary>
    public class Message
    {
        public int success { get; set; }
        public string message_code { get; set; }
        public string message_text { get; set; }
        public string message_details { get; set; }
    }
    // This is what we get back from the PreSample Task passed to a EAM that is computable.
    public class PreSampleOutputData
    {
        public int num_sample { get; set; }
        public int sample_rate { get; set; }
        public int detected_line_frequency { get; set; }
        public int algorithm { get; set; }
        public List<ChannelsBlock> channelsBlock { get; set; }
        public BandpassAlgorithmBlock bandpassAlgorithmBlock { get; set; }
        public MovingAverageAlgorithmBlock movingAverageAlgorithmBlock { get; set; }
        public VarianceReductionAlgorithmBlock varianceReductionAlgorithmBlock { get; set; }
        public DifferentialAlgorithmBlock differentialAlgorithmBlock { get; set; }
    }
    /// <summary>
    /// Shared by PreSampleOutputData and TriggerBlock. Misspelled names such as number_corssings
    /// must stay as they are, because they are the JSON keys.
    /// </summary>
    public class ChannelsBlock
    {
        public string channel;
        public int detection_status;
        public int detected_line_frequency;
        public int value_of_deviation;
        public int number_bad_frequency_flags;
        public int number_corssings;
        public int number_retrues;
        public int removed_frequencies;
    }
    public class BandpassAlgorithmBlock
    {
        public int fft_samples;
        public int fft_decimation;
        public int filter_order;
        public int filter_width;
        public int max_frequency;
        public int max_bad_frequencies;
        public int max_deviation;
        public int skipped_crossings;
        public int min_crossings;
    }
    public class MovingAverageAlgorithmBlock
    {
        public int average_period;
        public int average_retries;
        public int max_frequency;
        public int max_bad_frequencies;
        public int max_deviation;
        public int skipped_crossings;
        public int min_crossings;
    }
    public class VarianceReductionAlgorithmBlock
    {
        public int average_period;
        public int average_retries;
        public int max_discarded_frequencies;
        public int max_frequency;
        public int max_bad_frequencies;
        public int max_deviation;
        public int skipped_crossings;
        public int min_crossings;
    }
    public class DifferentialAlgorithmBlock
    {
        public int max_frequency;
        public int max_bad_frequencies;
        public int max_deviation;
        public int skipped_crossings;
        public int min_crossings;
    }
    public class TriggerBlock
    {
        public int pre_trigger_num_samp { get;  set; }
        public List<ChannelsBlock> channelsBlock { get; set; }
    }
    // This is what we wiill send an EAM that are computable.
    public class CaptureEventData
    {
        public DateTime gmt_event { get; set; }
        public Int32 actual_num_sample { get; set; }
        public Int32 total_num_sample { get; set; }
        public double actual_samp_freq { get; set; }
        public Int32 detected_line_freq { get; set; }
    }
    public class CaptureDataBlock
    {
        public string channel { get; set; }
        /// <summary>
        /// Sample data travels as a single string rather than as numbers.
        /// </summary>
        public string data { get; set; }
        public Int32 data_quality_type { get; set; }
        public string path { get; set; }
    }
    /// <summary>
    /// Every value, including ids and data_value, is kept as text.
    /// </summary>
    public class QBelmemexTsNumDataByAsset
    {
        public string test_name { get; set; }
        public string data_value { get; set; }
        public string ts_nc_id { get; set; }
        public string ts_point_name { get; set; }
        public string eu_db_site { get; set; }
        public string eu_db_id { get; set; }
        public string eu_type_code { get; set; }
        public string eu_name { get; set; }
    }
    // this is what we get back from the Stations ( I.E. 0 BELMEMEX Back Ground or 13 Capacitance Measurement ) 
    public class TaskInfoBlock
    {
        // we are going to receive a list of these from TaskInfo. they will come grouped by CHunks.
        public Double num_sample { get; set; }
        public Double samp_freq_factor { get; set; }
        public Double line_frequency { get; set; }
        public int phase_configuration { get; set; }
        public int scm_voltage_configuration { get; set; }
        public string tag_0 { get; set; }
        public string tag_1 { get; set; }
        // holds the channel definition
        public List<CaptureChannels> captureChannels { get; set; }
        // holds the data computed by the pre hardware state machine execution.
        public List<PreSampleOutputData> preSampleOutputData { get; set; }
        // holds the post execution results in records indexed by capture order.
        public List<TriggerBlock> triggerBlock { get; set; }
    }
}
