using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Security;
using System.Windows.Forms;
using belmemex.util;

namespace CalreLin
{
    /// <summary>
    /// The on-line (EMax / power) jobs the programs call: connect, battery, self test, MTAP id and the captures.
    /// </summary>
    public partial class OnLine
    {
        /// <summary>Allocates the native capture block the properties and forms read.</summary>
        public unsafe OnLine() : base("")
        {
            m_DataOnLine = Module1.New<CMciDataOnLine>();
            Module1._pDataOnLine = m_DataOnLine;
            _SerialNumber = "";
            _WyeConnection = true;
            _UsbTimeout = 5000;
        }

        /// <summary>Keeps the tester serial number with the test data (the log and the manifest read it there).</summary>
        protected void SetOnLineSerialNumber(string serialNumber)
        {
            TesterSerialNumber = serialNumber;
        }

        protected override short EnableDisableTesterUSB(ref string Message, [MarshalAs(UnmanagedType.U1)] bool enable)
        {
            return SwitchTesterUSB(ref Message, enable);
        }

        /// <summary>Opens the USB connection, which wakes the tester; 1 when it answers.</summary>
        public short USBConnect()
        {
            string message = "";
            return (short)(ConnectTester(ref message) ? 1 : 0);
        }

        /// <summary>
        /// Reads the battery fuel gauge into BatteryStatus; returns eCaptureStatus Complete (1) or NoResponse (0).
        /// In practice mode no tester is asked and the battery reads full.
        /// </summary>
        public short UpdateBatteryStatus([MarshalAs(UnmanagedType.U1)] bool IsPractice)
        {
            if (IsPractice)
            {
                BatteryStatus.Set(100, 77, 600, 12.8f, 0f);
                return (short)eCaptureStatus.Complete;
            }
            string message = "";
            int percent = 0, temperature = 0, minutes = 0;
            float volts = 0, amps = 0;
            if (!ConnectTester(ref message) ||
                !c_MciCmd_PowerMod.ReadBattery(g_UsbHandle, ref percent, ref temperature, ref minutes, ref volts, ref amps))
            {
                BatteryStatus.Clear();
                return (short)eCaptureStatus.NoResponse;
            }
            BatteryStatus.Set(percent, temperature, minutes, volts, amps);
            return (short)eCaptureStatus.Complete;
        }

        /// <summary>
        /// EMax self test: captures one power cycle set at 60 Hz and checks that every channel carries signal; writes the
        /// result to FilePath (a full file name). Returns eCaptureStatus Complete when the capture ran.
        /// </summary>
        public short SelfTest(string FilePath, ref string Message)
        {
            short[] raw = null;
            ValueType sampFreq = 0f, quality = (short)0;
            string message = "";
            short status = CapturePower(256, 60, 32f, ref raw, ref sampFreq, ref quality, ref message, "", false, false, false, 1, "SelfTest");
            using (StreamWriter w = new StreamWriter(FilePath))
            {
                w.WriteLine("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
                w.WriteLine("<EMaxSelfTest>");
                w.WriteLine("  <TesterSerialNumber>" + SecurityElement.Escape(TesterSerialNumber) + "</TesterSerialNumber>");
                w.WriteLine("  <CaptureStatus>" + (eCaptureStatus)status + "</CaptureStatus>");
                if (raw != null)
                    for (int c = 0; c < 6; c++)
                    {
                        int peak = 0;
                        for (int n = c; n < raw.Length; n += 6) peak = Math.Max(peak, Math.Abs((int)raw[n]));
                        w.WriteLine("  <Channel Number=\"" + (c + 1) + "\" Name=\"" + (c % 2 == 0 ? "V" : "C") + (c / 2 + 1) +
                                    "\" Peak=\"" + peak + "\" Result=\"" + (peak > 0 ? "Pass" : "Fail") + "\" />");
                    }
                w.WriteLine("</EMaxSelfTest>");
            }
            Message = message;
            return status;
        }

        /// <summary>Reads the serial number of the MTAP (the tester's voltage tap), "0" when none is fitted.</summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool getMTapSerialNumber(ref string SerialNumber)
        {
            string message = "";
            long serial = 0;
            if (!ConnectTester(ref message) || !c_MciCmd_EMax.MTapSerialNumber(g_UsbHandle, ref serial)) return false;
            _MTapSerialNumber = serial;
            _MTap = _MTapSerialNumber != 0;
            SerialNumber = _MTapSerialNumber.ToString(CultureInfo.InvariantCulture);
            return true;
        }

        /// <summary>
        /// The voltage channels' calibration read from the tester: counts a volt of V1, V2, V3 and the DC offset;
        /// returns eCaptureStatus Complete (1) when the tester answered, else NoResponse (0).
        /// </summary>
        public short GetVoltageValues([MarshalAs(UnmanagedType.U1)] bool IsPractice, ref float CalValV1, ref float CalValV2, ref float CalValV3, ref float Voltage_Offset)
        {
            float[] volts = new float[3], amps = new float[3];
            if (!ReadCalibration(volts, amps))
                return (short)eCaptureStatus.NoResponse;
            CalValV1 = volts[0];
            CalValV2 = volts[1];
            CalValV3 = volts[2];
            Voltage_Offset = 0f;
            return (short)eCaptureStatus.Complete;
        }

        /// <summary>
        /// The current channels' calibration read from the tester for a probe of output ProbeOutput (the probe list's
        /// SGL_OUTPUT, which the counts an ampere scale by): C1, C2, C3 and the DC offset; Complete (1) when the tester answered.
        /// </summary>
        public short GetCurrentValues([MarshalAs(UnmanagedType.U1)] bool IsPractice, float ProbeOutput, ref float CalValC1, ref float CalValC2, ref float CalValC3,
                    ref float Current_Offset, float MaximumProbeInput, [MarshalAs(UnmanagedType.U1)] bool IsInRushTest)
        {
            float[] volts = new float[3], amps = new float[3];
            if (!ReadCalibration(volts, amps))
                return (short)eCaptureStatus.NoResponse;
            CalValC1 = amps[0] * ProbeOutput;
            CalValC2 = amps[1] * ProbeOutput;
            CalValC3 = amps[2] * ProbeOutput;
            Current_Offset = 0f;
            return (short)eCaptureStatus.Complete;
        }

        /// <summary>The tester's calibration (counts a volt and an ampere of each channel); false when it did not answer.</summary>
        private bool ReadCalibration(float[] volts, float[] amps)
        {
            string message = "";
            return ConnectTester(ref message) && c_MciCmd_EMax.ReadCalibration(g_UsbHandle, volts, amps);
        }

        /// <summary>Three current channels (C1, C2, C3 per sample).</summary>
        public short CaptureCurrent(int NumSamples, int LineFreq, float SampFreqFactor,
                    ref short[] RawData, ref ValueType ActualSampFreq, ref ValueType DataQuality, ref string MessageText,
                    string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsPractice, [MarshalAs(UnmanagedType.U1)] bool MultiCapture = false,
                    [MarshalAs(UnmanagedType.U1)] bool IsProgressOn = true, short PowerType = 1, string TestName = "Current")
        {
            return Capture(NumSamples, LineFreq, SampFreqFactor, false, ref RawData, ref ActualSampFreq, ref DataQuality, ref MessageText,
                           FilePath, IsPractice, PowerType, TestName);
        }

        /// <summary>Voltage and current of the three phases (V1, C1, V2, C2, V3, C3 per sample).</summary>
        public short CapturePower(int NumSamples, int LineFreq, float SampFreqFactor,
                    ref short[] RawData, ref ValueType ActualSampFreq, ref ValueType DataQuality, ref string MessageText,
                    string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsPractice, [MarshalAs(UnmanagedType.U1)] bool MultiCapture = false,
                    [MarshalAs(UnmanagedType.U1)] bool IsProgressOn = true, short PowerType = 1, string TestName = "Power",
                    IWin32Window OwnerWindow = null)
        {
            return Capture(NumSamples, LineFreq, SampFreqFactor, true, ref RawData, ref ActualSampFreq, ref DataQuality, ref MessageText,
                           FilePath, IsPractice, PowerType, TestName);
        }

        /// <summary>
        /// In-rush: SampNum line cycles of SampFreqFactor samples each; all channels (V1, C1, V2, C2, V3, C3 per sample)
        /// for AllChannels, otherwise the current of channel Area (1 to 3).
        /// </summary>
        public short CaptureInRush(int SampNum, int LineFreq, float SampFreqFactor, ref short[] RawData, ref ValueType SampFreq,
                    ref ValueType DataQuality, short Area, int TriggerType, object TriggerCurrent, float CalValue, float CurrentTransformer,
                    int PreTriggerLengthIndex, ref string MessageText, string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsPractice,
                    short PowerType, eInRushCaptureType CaptureType)
        {
            bool all = CaptureType == eInRushCaptureType.AllChannels;
            short status = Capture(SampNum * (int)SampFreqFactor, LineFreq, SampFreqFactor, all, ref RawData, ref SampFreq, ref DataQuality,
                                   ref MessageText, FilePath, IsPractice, PowerType, "InRush");
            if (status == (short)eCaptureStatus.Complete && !all)
            {
                short[] current = new short[RawData.Length / 3];
                for (int n = 0; n < current.Length; n++) current[n] = RawData[n * 3 + Area - 1];
                RawData = current;
            }
            return status;
        }

        public short CaptureDemod(int NumSamples, int LineFreq, float SampFreqFactor,
                    ref short[] RawData, ref System.ValueType ActualSampFreq, ref System.ValueType DataQuality, ref string MessageText,
                    string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsPractice, short PowerType, string TestName, IWin32Window OwnerWindow)
        {
            return Capture(NumSamples, LineFreq, SampFreqFactor, false, ref RawData, ref ActualSampFreq, ref DataQuality, ref MessageText,
                           FilePath, IsPractice, PowerType, TestName);
        }

        /// <summary>
        /// Power, eccentricity and demodulation in one run: row i of EmaxTestDef holds the sample count and the sampling
        /// frequency factor of the test named TestNameDef[i].
        /// </summary>
        public short CaptureMultiTest(ref string[,] EmaxTestDef, int LineFreq, ref short[] PowerRawData, ref ValueType PowerSampFreq,
                                ref short[] EccenRawData, ref ValueType EccenSampFreq,
                                ref short[] DemodRawData, ref ValueType DemodSampFreq,
                                ref ValueType DataQuality, ref string MessageText,
                                string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsProgressOn, short PowerType, ref string[] TestNameDef, IWin32Window OwnerWindow)
        {
            short status = (short)eCaptureStatus.NoResponse;
            for (int i = 0; i < TestNameDef.Length && i < EmaxTestDef.GetLength(0); i++)
            {
                string name = TestNameDef[i];
                int samples = int.Parse(EmaxTestDef[i, 0], CultureInfo.InvariantCulture);
                float factor = float.Parse(EmaxTestDef[i, 1], CultureInfo.InvariantCulture);
                if (name.IndexOf("Power", StringComparison.OrdinalIgnoreCase) >= 0)
                    status = Capture(samples, LineFreq, factor, true, ref PowerRawData, ref PowerSampFreq, ref DataQuality, ref MessageText, FilePath, TestPractice, PowerType, name);
                else if (name.IndexOf("Eccen", StringComparison.OrdinalIgnoreCase) >= 0)
                    status = Capture(samples, LineFreq, factor, false, ref EccenRawData, ref EccenSampFreq, ref DataQuality, ref MessageText, FilePath, TestPractice, PowerType, name);
                else
                    status = Capture(samples, LineFreq, factor, false, ref DemodRawData, ref DemodSampFreq, ref DataQuality, ref MessageText, FilePath, TestPractice, PowerType, name);
                if (status != (short)eCaptureStatus.Complete) break;
            }
            return status;
        }

        /// <summary>
        /// One capture: from the practice file MciSimulate&lt;AC|DC&gt;_&lt;Test&gt;Data.xml in practice mode, else from the tester
        /// at LineFreq x SampFreqFactor samples a second (kept as practice data when SaveSimData is on).
        /// </summary>
        private unsafe short Capture(int NumSamples, int LineFreq, float SampFreqFactor, bool power,
                    ref short[] RawData, ref ValueType ActualSampFreq, ref ValueType DataQuality, ref string MessageText,
                    string FilePath, bool IsPractice, short PowerType, string TestName)
        {
            TestName = TestName ?? "";
            if (IsPractice || TestPractice)
                return CaptureSimData(FilePath, PowerType, TestName, ref RawData, ref ActualSampFreq, ref DataQuality, ref MessageText);

            float sampFreq = SamplingFrequency(SampFreqFactor, LineFreq);
            string message = "";
            if (!ConnectTester(ref message))
            {
                MessageText = message;
                DataQuality = (short)eDataQuality.Bad;
                CaptureStatus = eCaptureStatus.NoResponse;
                return (short)eCaptureStatus.NoResponse;
            }
            m_DataOnLine->Cancelled = 0;
            m_DataOnLine->m_Total.m_Start = 0;
            m_DataOnLine->m_Total.m_End = NumSamples;
            m_DataOnLine->m_Total.m_Count = 0;
            m_DataOnLine->m_ChannelCaptName.assign(TestName);

            short[] data = new short[NumSamples * (power ? 6 : 3)];
            bool captured = c_MciCmd_EMax.Capture(g_UsbHandle, NumSamples, power, sampFreq, LineFreq, PowerType == (short)ePowerType.DC, data);
            m_DataOnLine->m_Total.m_Count = NumSamples;
            if (!captured)
            {
                MessageText = MultiLang.Translate("The tester did not answer the capture.");
                DataQuality = (short)eDataQuality.Bad;
                CaptureStatus = eCaptureStatus.NoResponse;
                return (short)eCaptureStatus.NoResponse;
            }
            if (m_DataOnLine->Cancelled != 0)
            {
                CaptureStatus = eCaptureStatus.TerminatedByUser;
                return (short)eCaptureStatus.TerminatedByUser;
            }
            RawData = data;
            ActualSampFreq = sampFreq;
            DataQuality = (short)eDataQuality.Good;
            this.DataQuality = eDataQuality.Good;
            CaptureStatus = eCaptureStatus.Complete;
            TestName = TestName.Length > 0 ? TestName : "Current";
            if (SaveSimData)
                StoreSimData(sampFreq, ref RawData, sampFreq, eDataQuality.Good, eCaptureStatus.Complete, FilePath, ref MessageText, PowerType, TestName, 0);
            return (short)eCaptureStatus.Complete;
        }
    }
}
