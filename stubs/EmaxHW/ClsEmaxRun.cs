// Stand-in for the EMAX P-series capture board's COM server EmaxHW.ClsEmaxRun, which the EMAX component (019,
// tester/PseriesHardwareCapture) reaches as component "EmaxRun". No board can be had here: this one simulates it.
// Each capture returns the samples it is asked for (sample count, samples a line cycle, line frequency, channels),
// from a running motor it models: a balanced three-phase supply of 460 V line to line at the line frequency and
// a load current of 20 A RMS lagging 25 degrees, with a small 5th harmonic and a 1 % ripple at twice slip
// frequency on the current (so the demodulated spectrum has a line to find). Samples are counts of the board's
// converters: 0.1 V and 0.01 A a count. A practice run (isPractice) gives the same data.
using System;
using System.Runtime.InteropServices;

namespace EmaxHW
{
    [ProgId("EmaxHW.ClsEmaxRun")]
    [ComVisible(true)]
    public class ClsEmaxRun
    {
        public const double VoltsPerCount = 0.1;
        public const double AmpsPerCount = 0.01;
        public const double LineToLineVolts = 460.0;
        public const double LoadAmps = 20.0;
        public const double LagDegrees = 25.0;
        public const double SlipHz = 1.0;

        private const short Complete = 1;
        // The data quality the board reports for a clean (low-noise) capture: eDataQuality.LOW, which the demodulation capture takes.
        private const short LowNoise = 5;

        // Component contract of the main program (ComponentInitialization).
        public void setUiRef(ref object ui) { }
        public void setpdoRef(ref object pdo) { }
        public object setReportRef { set { } }
        public string setLocation { set { } }

        /// <summary>The board model the licence names (BoardType); kept, not used by the simulation.</summary>
        public int SetBoardType { get; set; }

        private static double Voltage(int phase, double t, double f) =>
            LineToLineVolts / Math.Sqrt(3) * Math.Sqrt(2) * Math.Cos(2 * Math.PI * f * t - phase * 2 * Math.PI / 3);

        private static double Current(int phase, double t, double f)
        {
            double angle = 2 * Math.PI * f * t - phase * 2 * Math.PI / 3 - LagDegrees * Math.PI / 180;
            double ripple = 1 + 0.01 * Math.Cos(2 * Math.PI * 2 * SlipHz * t);
            return LoadAmps * Math.Sqrt(2) * ripple * (Math.Cos(angle) + 0.03 * Math.Cos(5 * angle));
        }

        private static int Counts(double value, double per_count) => (int)Math.Round(value / per_count);

        /// <summary>Six channels a sample (V1, I1, V2, I2, V3, I3); SampFreq = SampFreqFactor x LineFreq. DC tests (powerType 2) hold the DC levels on each phase, as CaptureCurrent and the M-series tester give them.</summary>
        public int CapturePower(int SampNum, int LineFreq, float SampFreqFactor, ref object RawData, ref float SampFreq, ref short DataQuality,
                                ref string Message, string Location, object IsPractice, object Unused1 = null, object Unused2 = null, short powerType = 1)
        {
            SampFreq = SampFreqFactor * LineFreq;
            var data = new int[SampNum * 6];
            for (int n = 0; n < SampNum; n++)
            {
                double t = n / (double)SampFreq;
                for (int p = 0; p < 3; p++)
                {
                    if (powerType == 2)
                    {
                        data[n * 6 + 2 * p] = Counts(LineToLineVolts, VoltsPerCount);
                        data[n * 6 + 2 * p + 1] = Counts(LoadAmps, AmpsPerCount);
                    }
                    else
                    {
                        data[n * 6 + 2 * p] = Counts(Voltage(p, t, LineFreq), VoltsPerCount);
                        data[n * 6 + 2 * p + 1] = Counts(Current(p, t, LineFreq), AmpsPerCount);
                    }
                }
            }
            RawData = data;
            Message = "";
            return Complete;
        }

        /// <summary>Three current channels a sample (I1, I2, I3).</summary>
        public int CaptureCurrent(int SampNum, int LineFreq, float SampFreqFactor, ref object RawData, ref float SampFreq, ref short DataQuality,
                                  ref string Message, string Location, object IsPractice, object Unused1 = null, object Unused2 = null, short powerType = 1)
        {
            SampFreq = SampFreqFactor * LineFreq;
            var data = new int[SampNum * 3];
            for (int n = 0; n < SampNum; n++)
                for (int p = 0; p < 3; p++)
                    data[n * 3 + p] = powerType == 2 ? Counts(LoadAmps, AmpsPerCount) : Counts(Current(p, n / (double)SampFreq, LineFreq), AmpsPerCount);
            RawData = data;
            Message = "";
            return Complete;
        }

        /// <summary>The demodulation capture: the three currents, as CaptureCurrent gives them, reported as a clean capture.</summary>
        public int CaptureDemod(int SampNum, int LineFreq, float SampFreqFactor, ref object RawData, ref float SampFreq, ref short DataQuality,
                                ref string Message, string Location, object IsPractice, short powerType = 1)
        {
            int result = CaptureCurrent(SampNum, LineFreq, SampFreqFactor, ref RawData, ref SampFreq, ref DataQuality, ref Message, Location, IsPractice, null, null, powerType);
            DataQuality = LowNoise;
            return result;
        }

        /// <summary>The auto test's capture, one test a column of EmaxTestdef (test type id, SampNum, SampFreqFactor; as
        /// EmaxDefinition.GetTestDefArray gives it): power (13) as CapturePower, eccentricity (11) as CaptureCurrent,
        /// demodulation (15) as CaptureDemod; the rotor evaluation (14) is taken by the program from the demodulation's.</summary>
        public int CaptureMultiTest(string[,] EmaxTestdef, int LineFreq, ref object PowerRawData, ref float PowerSampFreq, ref object EccenRawData,
                                    ref float EccenSampFreq, ref object DemodRawData, ref float DemodSampFreq, ref short DataQuality,
                                    ref string Message, string Location, object IsPractice, short powerType = 1)
        {
            for (int i = 0; i <= EmaxTestdef.GetUpperBound(1); i++)
            {
                int samples = int.Parse(EmaxTestdef[1, i]);
                float factor = float.Parse(EmaxTestdef[2, i], System.Globalization.CultureInfo.InvariantCulture);
                if (EmaxTestdef[0, i] == "13") CapturePower(samples, LineFreq, factor, ref PowerRawData, ref PowerSampFreq, ref DataQuality, ref Message, Location, IsPractice, null, null, powerType);
                if (EmaxTestdef[0, i] == "11") CaptureCurrent(samples, LineFreq, factor, ref EccenRawData, ref EccenSampFreq, ref DataQuality, ref Message, Location, IsPractice, null, null, powerType);
                if (EmaxTestdef[0, i] == "15") CaptureDemod(samples, LineFreq, factor, ref DemodRawData, ref DemodSampFreq, ref DataQuality, ref Message, Location, IsPractice, powerType);
            }
            DataQuality = LowNoise;
            return Complete;
        }

        /// <summary>An in-rush capture: the current of the asked channel (Area 1 to 3) over SampNum line cycles of SampFreqFactor
        /// samples each (as EmaxCalculations.Startup reads it), a start at six times the load current falling to it over the first second.</summary>
        public int CaptureInRush(int SampNum, int LineFreq, float SampFreqFactor, ref object RawData, ref float SampFreq, ref short DataQuality,
                                 short Area, int TriggerType, object TriggerCurrent, float CalValue, float CurrentTransformer, int PreTriggerLengthIndex,
                                 ref string Message, string Location, object IsPractice, short powerType = 1)
        {
            SampFreq = SampFreqFactor * LineFreq;
            var data = new int[SampNum * (int)SampFreqFactor];
            for (int n = 0; n < data.Length; n++)
            {
                double t = n / (double)SampFreq;
                double envelope = 1 + 5 * Math.Max(0, 1 - t);
                data[n] = Counts(envelope * Current(Area - 1, t, LineFreq), AmpsPerCount);
            }
            RawData = data;
            Message = "";
            return Complete;
        }
    }
}
