/*
 * Groups diagnostic details for a capture. These are a list of per-channel offset and gain
 * calibrations, a pre-sample record with a calculated line frequency, and one pre-sample data
 * record.
 */
using System.Collections.Generic;
using Util;
using eacDefinitions;

namespace EAMSimObjects.capture.api
{
    public class EamCalibrationsBlock
    {
        public string channel { get; set; }
        public int offset { get; set; }
        public int gain { get; set; }
    }

    public class PreSample
    {
        public int calc_line_freq { get; set; }
    }

    public class PreSampleData
    {
        public string channel { get; set; }
        /// <summary>
        /// Sample data is a string, not an array, so its encoding is set by whoever writes and
        /// reads it.
        /// </summary>
        public string data { get; set; }
        public int data_quality_type { get; set; }
        public string path { get; set; }
    }

    public class DiagnosticInfoBlock
    {
        public List<EamCalibrationsBlock> eamCalibrationsBlock { get; set; }
        public PreSample preSample { get; set; }
        public PreSampleData preSampleData { get; set; }
    }
}
