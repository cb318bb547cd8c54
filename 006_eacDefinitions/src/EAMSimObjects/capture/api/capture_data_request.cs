/*
 * Shapes a capture-data request made of sampling settings, two free-text tags, the channels to
 * capture, SCM configuration, a pre-sample block and trigger rules, all nested under one wrapper
 * member. TriggerBlock in turn holds a pre-trigger sample count and a list of ChannelsBlock
 * entries.
 */
using eacDefinitions;
using System.Collections.Generic;
using EAMSimObjects;
using Newtonsoft.Json;

namespace EAMSimObjects.capture.api
{
    public class CaptureChannelsBlock
    {
        /// <summary>
        /// These are public fields rather than properties, which Newtonsoft.Json still serializes
        /// by default.
        /// </summary>
        public string channel;
    }

    /// <summary>
    /// Holds the trigger settings for one channel, unlike CaptureChannelsBlock, which lists only a
    /// channel name.
    /// </summary>
    public class ChannelsBlock
    {
        public string channel;
        public int trigger_magnitude;
        public string trigger_level;
        public int trigger_duration;
    }

    public class TriggerBlock
    {
        public int pre_trigger_num_samp { get; set; }
        public List<ChannelsBlock> channelsBlock { get; set; }
    }

    public class CaptureDataRequest
    {
        public string task_id { get; set; }
        public int num_sample { get; set; }
        /// <summary>
        /// This is a double, unlike the other numeric settings, so fractional factors can be sent.
        /// </summary>
        public double samp_freq_factor { get; set; }
        public int filter_type { get; set; }
        public int line_frequency { get; set; }
        public string tag_0 { get; set; }
        public string tag_1 { get; set; }

        public List<SCMConfigurationBlock> scmConfigurationBlock { get; set; }
        public List<CaptureChannelsBlock> captureChannelsBlock { get; set; }
        public PreSampleBlock preSampleBlock { get; set; }
        
        public TriggerBlock triggerBlock { get; set; }
    }

    public class CaptureDataRequestBlock
    {
        public CaptureDataRequest CaptureDataRequest { get; set; }
    }
}
