/*
 * Reply to a get-capture-data call, nested under one wrapper member. It repeats request fields
 * such as task_id, num_sample, samp_freq_factor, line_frequency and the two tags. It adds
 * adjustment and conversion values, event data, per-channel capture blocks, SCM configuration,
 * pre-sample output and a status Message.
 */
using eacDefinitions;
using System.Collections.Generic;
using EAMSimObjects;
using Newtonsoft.Json;

namespace EAMSimObjects.capture.api
{
    public class GetCaptureDataResponse
    {
        public string task_id { get; set; }
        public int data_adjustment { get; set; }
        public int conversion_factor { get; set; }
        /// <summary>
        /// This is an int, not a bool, and nothing here limits its values.
        /// </summary>
        public int include_diagnostic_info { get; set; }
        public int num_sample { get; set; }
        public double samp_freq_factor { get; set; }
        public int line_frequency { get; set; }
        public string tag_0 { get; set; }
        public string tag_1 { get; set; }

        public CaptureEventData captureEventData { get; set; }
        public List<CaptureDataBlock> captureDataBlock { get; set; }
        public List<SCMConfigurationBlock> scmConfigurationBlock { get; set; }
        /// <summary>
        /// It shares the request's member name preSampleBlock but is a list of PreSampleOutputData,
        /// not a single PreSampleBlock.
        /// </summary>
        public List<PreSampleOutputData> preSampleBlock { get; set; }

        public eacDefinitions.Message message { get; set; }
    }

    public class GetCaptureDataResponseBlock 
    {
         public GetCaptureDataResponse GetCaptureDataResponse { get; set; }

    }
}
