/*
 * Holds the online tester's configuration as designer-visible properties and forwards capture
 * calls to the overloads that take an owner window. It also computes a sampling frequency kept in
 * a static field shared by every instance. Practice-mode files round-trip through
 * GetSimDataFileName: StoreSimData writes a capture to XML under FilePath, and CaptureSimData
 * reads it back with the same name scheme. For four test names, StoreSimData also splits the raw
 * samples into per-channel records and writes a second analysis file. GetSimCalData loads
 * simulated calibration values from a fixed file in the working directory.
 */
using System.ComponentModel;
using MCI;
using System;
using System.Windows.Forms;
using System.IO;
using System.Runtime.InteropServices;
using System.Data.OleDb;
using System.Xml.Serialization;
using belmemex.eng.clsConfig;
using belmemex.util;

using System.ComponentModel;
using System.ComponentModel.Design;
using System.Xml.Serialization;

namespace CalreLin
{
    public partial class OnLine : Test, IDisposable
    {
        #region Declaration Section

        public ValueType BoardType;

        private string _SerialNumber;

        /// <summary>
        /// Unmanaged data block; DataOnLine returns it typed as CMciDataOnLine* and MciData returns
        /// the same address as CMciData*.
        /// </summary>
        unsafe CMciDataOnLine* m_DataOnLine;

        bool _Hybrid;
        bool _PowerPractice;
        string _HybridPortName;

        bool _MTap;
        long _MTapSerialNumber;
        bool _UsingMTapPT;
        bool _WyeConnection;
        float _VoltageScaleFactor;
        uint _UsbTimeout;
        int _TestTypeID;
        bool _SaveSimData;
        bool _ForceCalPractice;
        bool _TestPractice;
        bool _HideProgressDialog;

        bool _PowerTestLoopOn;
        bool _MultipleModuleTestLoopOn;
        bool _ToggleWyeDeltaOn;

        int _WyeDeltaDelay;
        int _TestLoopDelay;

        /// <summary>
        /// Static, so every OnLine instance reads the value last set by any call to the static
        /// SamplingFrequency overload.
        /// </summary>
        static float m_SamplingFrequency;
        #endregion

        #region Initialization Section
        #endregion

        #region Event Handling Section

        #endregion

        #region Private Method Section
        #endregion

        #region Public Method Section

        unsafe public CMciDataOnLine* DataOnLine()
        {
            return m_DataOnLine;
        }
        
        unsafe public override CMciData* MciData()
        {
            // The pointer cast performs no conversion; callers get the same address typed as the
            // base structure.
            return (CMciData*)m_DataOnLine;
        }

        [Browsable(false)]
        [ReadOnly(true)]
        [Category("Online")]
        public string SerialNumber
        {
            get
            {
                return _SerialNumber;
            }
            set
            {
                _SerialNumber = value;
                // The setter caches the value and also pushes it through SetOnLineSerialNumber,
                // while the getter returns only the cached field.
                SetOnLineSerialNumber(value);
            }
        }

        [Category("Hybrid")]
        public bool Hybrid
        {
            get
            {
                return _Hybrid;
            }
            set
            {
                _Hybrid = value;
            }
        }

        [Category("Hybrid")]
        public bool PowerPractice
        {
            get
            {
                return _PowerPractice;
            }
            set
            {
                _PowerPractice = value;
            }
        }

        [Category("Hybrid")]
        public string HybridPortName
        {
            get
            {
                return _HybridPortName;
            }
            set
            {
                _HybridPortName = value;
            }
        }

        /// <summary>
        /// No setter, so code here can only read _MTap; the same flag also selects the voltage
        /// scale factor below.
        /// </summary>
        [ReadOnly(true)]
        [Category("MTap")]
        public bool MTap
        {
            get
            {
                return _MTap;
            }
        }

        [ReadOnly(true)]
        [Category("MTap")]
        public long MTapSerialNumber
        {
            get
            {
                return _MTapSerialNumber;
            }
        }

        [Category("MTap")]
        public bool UsingMTapPT
        {
            get
            {
                return _UsingMTapPT;
            }
            set
            {
                _UsingMTapPT = value;
            }
        }

        [Category("Wye-Delta Connection")]
        public bool WyeConnection
        {
            get
            {
                return _WyeConnection;
            }
            set
            {
                _WyeConnection = value;
            }
        }

        [ReadOnly(true)]
        [Description("Used to scale Voltage from MTap Connection")]
        [Category("Scale Factor")]
        public float VoltageScaleFactor
        {
            get
            {
                // Picks one of two Module1 constants by the MTap flag rather than returning the
                // _VoltageScaleFactor field.
                if(_MTap)
                    return Module1.MTAP_VOLTAGE_SCALE_FACTOR;
                else
                    return Module1.VOLTAGE_SCALE_FACTOR;
            }
        }

        [Description("(mSec)")]
        [Category("USB")]
        public uint UsbTimeout
        {
            get
            {
                return _UsbTimeout;
            }
            set
            {
                _UsbTimeout = value;
            }
        }

        /// <summary>
        /// ReadOnly only affects editing in a property grid; code can still assign TestTypeID
        /// through the setter.
        /// </summary>
        [ReadOnly(true)]
        [Category("Data_Capture")]
        [Description("MCEGold TestTypeId")]
        public int TestTypeID
        {
            get
            {
                return _TestTypeID;
            }
            set
            {
                _TestTypeID = value;
            }
        }

        [Category("Data_Capture")]
        [Description("Save simulated data to xml file (practice mode).")]
        public bool SaveSimData
        {
            get
            {
                return _SaveSimData;
            }
            set
            {
                _SaveSimData = value;
            }
        }

        [Category("Data_Capture")]
        [Description("Save simulated data to xml file (practice mode).")]
        public bool ForceCalPractice
        {
            get
            {
                return _ForceCalPractice;
            }
            set
            {
                _ForceCalPractice = value;
            }
        }
    
        [Category("Data_Capture")]
        [Description("Capture simulated data from xml file (practice mode).")]
        public bool TestPractice
        {
            get
            {
                return _TestPractice;
            }
            set
            {
                _TestPractice = value;
            }
        }

        [Category("Data_Capture")]
        public bool HideProgressDialog
        {
            get
            {
                return _HideProgressDialog;
            }
            set
            {
                _HideProgressDialog = value;
            }
        }

        [Category("Test_Loop")]
        [Description("Power Test Loop On")]
        public bool PowerTestLoopOn
        {
            get
            {
                return _PowerTestLoopOn;
            }
            set
            {
                _PowerTestLoopOn = value;
            }
        }

        [Category("Test_Loop")]
        [Description("Multiple Module Test Loop On")]
        public bool MultipleModuleTestLoopOn
        {
            get
            {
                return _MultipleModuleTestLoopOn;
            }
            set
            {
                _MultipleModuleTestLoopOn = value;
            }
        }

        [Category("Test_Loop")]
        [Description("Toggle Wye Delta On")]
        public bool ToggleWyeDeltaOn
        {
            get
            {
                return _ToggleWyeDeltaOn;
            }
            set
            {
                _ToggleWyeDeltaOn = value;
            }
        }

        [Category("Test_Loop")]
        [Description("Wye Delta Delay (ms)")]
        public int WyeDeltaDelay
        {
            get
            {
                return _WyeDeltaDelay;
            }
            set
            {
                _WyeDeltaDelay = value;
            }
        }

        [Category("Test_Loop")]
        [Description("Test Loop Delay (sec)")]
        public int TestLoopDelay
        {
            get
            {
                return _TestLoopDelay;
            }
            set
            {
                _TestLoopDelay = value;
            }
        }

        /// <summary>
        /// Forwards to the overload that takes an owner window, passing null for it.
        /// </summary>
        public short CaptureDemod(int NumSamples, int LineFreq, float SampFreqFactor,
                    ref short[] RawData, ref System.ValueType ActualSampFreq, ref System.ValueType DataQuality, ref string MessageText,
                    string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsPractice, short PowerType, string TestName)
        {
            IWin32Window OwnerWindow = null;

            return CaptureDemod(NumSamples, LineFreq, SampFreqFactor,
                    ref RawData, ref ActualSampFreq, ref DataQuality, ref MessageText,
                    FilePath, IsPractice, PowerType, TestName, OwnerWindow);

        }
        
        /// <summary>
        /// Same forwarding as CaptureDemod: every ref argument passes straight through and the
        /// owner window is null.
        /// </summary>
        public short CaptureMultiTest(ref string[,] EmaxTestDef, int LineFreq, ref short[] PowerRawData, ref ValueType PowerSampFreq, 
                                ref short[] EccenRawData, ref ValueType EccenSampFreq, 
                                ref short[] DemodRawData, ref ValueType DemodSampFreq, 
                                ref ValueType DataQuality, ref string MessageText,
                                string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsProgressOn, short PowerType, ref string[] TestNameDef)
        {
            IWin32Window OwnerWindow = null;
            return CaptureMultiTest(ref EmaxTestDef, LineFreq, ref PowerRawData, ref PowerSampFreq, ref EccenRawData, ref EccenSampFreq, ref DemodRawData, ref DemodSampFreq,
                                    ref DataQuality, ref MessageText, FilePath, IsProgressOn, PowerType, ref TestNameDef, OwnerWindow);
        }

        public Mci.eStatus LabelAssembly(ref string Message)
        {
            // Returns TerminatedByApplication on every call and leaves Message unchanged.
            return Mci.eStatus.TerminatedByApplication;
        }

        /// <summary>
        /// Multiplies the line frequency by the factor and stores the product in the shared static
        /// field. For example, lineFreq 60 with factor 64 gives 3840.
        /// </summary>
        public static float SamplingFrequency(float sampFreqFactor, int lineFreq)
        {
            m_SamplingFrequency = lineFreq * sampFreqFactor;
            return m_SamplingFrequency;
        }

        public float SamplingFrequency()
        {
            // Returns whatever the static overload last computed for any instance, or 0 if it has
            // never been called.
            return m_SamplingFrequency;
        }

        public c_MciCmd_EMax.eModeBits GetAdcMode()
        {
            // Wye connection selects AC_ADC_WYE; otherwise the mode is AC_ADC_PART_WYE.
            return (_WyeConnection) ? c_MciCmd_EMax.eModeBits.AC_ADC_WYE : c_MciCmd_EMax.eModeBits.AC_ADC_PART_WYE;
        }

        /// <summary>
        /// Reads back a file written by StoreSimData for the same FilePath, PowerType and TestName.
        /// On success it fills the ref outputs and returns the stored capture status as a short.
        /// Any exception, including a missing file, returns 0 with a translated message in
        /// MessageText.
        /// </summary>
        protected short CaptureSimData(string FilePath, short PowerType, string TestName,
                        ref short[] RawData, ref System.ValueType ActualSampFreq, ref System.ValueType DataQuality, ref string MessageText)
        {
            SimData simData;
            FileStream fileStream;
            string SimDataFileName = GetSimDataFileName(FilePath, PowerType, TestName);

            try
            {
                simData = new SimData();
                XmlSerializer fileSerializer = new XmlSerializer(simData.GetType());
                // The stream is closed whether or not deserialization succeeds.
                fileStream = new System.IO.FileStream(SimDataFileName, FileMode.Open, FileAccess.Read);
                try
                {
                    simData = (SimData)fileSerializer.Deserialize(fileStream);
                }
                finally
                {
                    fileStream.Close();
                }

                // DataQuality receives a boxed short and ActualSampFreq a boxed float. The file's
                // nominal SamplingFrequency is read but not returned.
                DataQuality = (short)simData.DataQuality;
                ActualSampFreq = simData.ActualSamplingFrequency;
                RawData = simData.RawData;
                MessageText = MultiLang.Translate("CaptureSimData SUCEEDED");
                return (short)simData.CaptureStatus;
            }
            catch (Exception er)
            {
                if (er is FileNotFoundException)
                    MessageText = MultiLang.Translate("CaptureSimData File '{0}' not found " + SimDataFileName);
                else
                    MessageText = MultiLang.Translate("CaptureSimData Exception: ({0})" + er);
                return 0;
            }
        }

        /// <summary>
        /// Writes the capture to its simulation XML file and returns true, or returns false with a
        /// message if any step throws. SampFreq and ActualFreq must be boxed floats, or the casts
        /// throw and the method returns false. The simulation file is written before the analysis
        /// step, so a later failure can still leave that file behind.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        protected bool StoreSimData(System.ValueType SampFreq, ref short[] RawData, ValueType ActualFreq, Test.eDataQuality DataQuality, Test.eCaptureStatus CaptureStatus, string FilePath, ref string MessageText,
                         short PowerType, string TestName, short TriggerType)
        {
            short[] LocalData;
            int StartDataPoint;
            int DataPointIter;

            string SimDataFileName = GetSimDataFileName(FilePath, PowerType, TestName);
            bool WyeCurrentData;
            int DataLength = 0;

            try
            {
                SimData simData = new SimData();
                simData.CaptureStatus = CaptureStatus;
                simData.DataQuality = DataQuality;
                simData.SamplingFrequency = (float)SampFreq;
                simData.ActualSamplingFrequency = (float)ActualFreq;
                simData.RawData = RawData;

                XmlSerializer fileSerializer = new XmlSerializer(simData.GetType());
                TextWriter writer = new StreamWriter(SimDataFileName);
                try
                {
                    fileSerializer.Serialize(writer, simData);
                }
                finally
                {
                    writer.Close();
                }

                MessageText = MultiLang.Translate("StoreSimData SUCEEDED");

                // Only these four exact, case-sensitive test names also get an analysis file;
                // every other name stops after the simulation file.
                if ((TestName == "Eccentricity") || (TestName == "Rotor Evaluation") ||
                     (TestName == "Demodulation") || (TestName == "Power"))
                {
                    // For TestName "Power" the analysis file name ends in
                    // "_PowerAnalysisData.xml".
                    string AnalysisFileName = GetSimDataFileName(FilePath, PowerType, TestName + "Analysis");

                    LocalData = RawData;

                    short V1, C1, C2, C3, a1, b1, c1, d1;

                    WyeCurrentData = false;
                    // Power captures hold six interleaved shorts per sample (three voltages and
                    // three currents); the other three tests hold three currents per sample.
                    if (TestName == "Power")
                        WyeCurrentData = true;

                    // Integer division drops a trailing partial group. For example, 20 Power
                    // shorts give 3 records and the last 2 shorts are ignored. A null RawData
                    // throws here, and the method returns false after the simulation file is
                    // already written.
                    DataLength = LocalData.Length;
                    if (WyeCurrentData == true)
                        DataLength = (int)DataLength / 6;
                    else
                        DataLength = (int)DataLength / 3;

                    AnalysisDataVoltageCurrent AnalysisVolCur = new AnalysisDataVoltageCurrent();
                    AnalysisVolCur.CaptureStatus = CaptureStatus;
                    AnalysisVolCur.DataQuality = DataQuality;
                    AnalysisVolCur.SamplingFrequency = (float)SampFreq;
                    AnalysisVolCur.ActualSamplingFrequency = (float)ActualFreq;

                    // Array.Resize on a null field allocates a new array of that length, so both
                    // record arrays start with DataLength default entries.
                    Array.Resize<VoltageCurrentData>(ref AnalysisVolCur.VoltageCurrent, DataLength);
                    

                    AnalysisData analysisData = new AnalysisData();
                    analysisData.CaptureStatus = CaptureStatus;
                    analysisData.DataQuality = DataQuality;
                    analysisData.SamplingFrequency = (float)SampFreq;
                    analysisData.ActualSamplingFrequency = (float)ActualFreq;
                    
                    Array.Resize<CurrentData>(ref analysisData.Current, DataLength);

                    
                    for (DataPointIter = 0; DataPointIter < DataLength; DataPointIter++)
                    {
                        if (WyeCurrentData == true)
                        {
                            StartDataPoint = DataPointIter * 6;
                            LocalData = RawData;

                            // Each group of six is ordered V1, C1, V2, C2, V3, C3. Raw indices
                            // 6..11 become record 1 with V1=raw[6], C1=raw[7], V2=raw[8],
                            // C2=raw[9], V3=raw[10] and C3=raw[11]. This matches the parameter
                            // order of the VoltageCurrentData constructor.
                            d1 = LocalData[StartDataPoint + 5];
                            c1 = LocalData[StartDataPoint + 4];
                            b1 = LocalData[StartDataPoint + 3];
                            a1 = LocalData[StartDataPoint + 2];
                            C1 = LocalData[StartDataPoint + 1];
                            V1 = LocalData[StartDataPoint];

                            VoltageCurrentData dataRec;
                            dataRec.V1 = V1;
                            dataRec.V2 = a1;
                            dataRec.V3 = c1;
                            dataRec.C1 = C1;
                            dataRec.C2 = b1;
                            dataRec.C3 = d1;

                            AnalysisVolCur.VoltageCurrent[DataPointIter] = dataRec;
                        }
                        else
                        {
                            // Three consecutive shorts map directly to C1, C2 and C3. For example,
                            // record 2 takes raw[6], raw[7] and raw[8].
                            StartDataPoint = DataPointIter * 3;

                            LocalData = RawData;
                            C3 = LocalData[StartDataPoint + 2];
                            C2 = LocalData[StartDataPoint + 1];
                            C1 = LocalData[StartDataPoint];

                            CurrentData dataRec;
                            dataRec.C1 = C1;
                            dataRec.C2 = C2;
                            dataRec.C3 = C3;

                            analysisData.Current[DataPointIter] = dataRec;
                        }
                    }
                    // Only the object matching WyeCurrentData is serialized; the writer is closed
                    // even if serialization throws.
                    StreamWriter analWriter = new StreamWriter(AnalysisFileName);
                    try
                    {
                        if (WyeCurrentData == true)
                        {
                            XmlSerializer analysisSerial = new XmlSerializer(AnalysisVolCur.GetType());
                            analysisSerial.Serialize(analWriter, AnalysisVolCur);
                        }
                        else
                        {
                            XmlSerializer analysisSerial = new XmlSerializer(analysisData.GetType());
                            analysisSerial.Serialize(analWriter, analysisData);
                        }
                    }
                    finally
                    {
                        analWriter.Close();
                    }
                    // Replaces the earlier success text, so a caller sees which step completed
                    // last.
                    MessageText = MultiLang.Translate("StoreCurrentData SUCEEDED");
                }

                return true;
            }
            catch (Exception er)
            {
                if (er is FileNotFoundException)
                    MessageText = MultiLang.Translate("StoreSimData File '{0}' not found " + SimDataFileName);
                else
                    MessageText = MultiLang.Translate("StoreSimData Exception: ({0})" + er);
                return false;
            }
        }

        protected String GetCaptureLogFileName(string FilePath, short PowerType, string CaptureName)
        {
            // FilePath is concatenated without a separator, so it must already end with one. An
            // undefined PowerType value turns into its number in the name.
            return FilePath + "MciCapture" + ((ePowerType)PowerType).ToString() + "_" + CaptureName + "Data.xml";
        }

        protected String GetSimDataFileName(string FilePath, short PowerType, string TestName)
        {
            // The single naming rule shared by StoreSimData and CaptureSimData. Changing the
            // pattern makes previously stored practice files unreachable.
            return FilePath + "MciSimulate" + ((ePowerType)PowerType).ToString() + "_" + TestName + "Data.xml";
        }

        /// <summary>
        /// Loads simulated calibration values into simCalData and returns true, leaving MessageText
        /// untouched. If the file is missing or malformed, it returns false with a message.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        protected bool GetSimCalData(ref SimCalData simCalData, ref string MessageText)
        {
            string SimDataFileName = GetSimCalDataFileName();

            try
            {
                // simCalData must be non-null on entry, because its runtime type builds the
                // serializer; a null argument throws and the method returns false.
                XmlSerializer fileSerializer = new XmlSerializer(simCalData.GetType());
                FileStream fileStream = new System.IO.FileStream(SimDataFileName, FileMode.Open, FileAccess.Read);
                try
                {
                    simCalData = (SimCalData)fileSerializer.Deserialize(fileStream);
                }
                finally
                {
                    fileStream.Close();
                }
                return true;
            }
            catch (Exception er)
            {
                if (er is FileNotFoundException)
                    MessageText = MultiLang.Translate("CaptureSimData File '{0}' not found " + SimDataFileName);
                else
                    MessageText = MultiLang.Translate("CaptureSimData Exception: ({0})" + er);
                return false;
            }
        }

        protected String GetSimCalDataFileName()
        {
            // A relative name, resolved against the current working directory rather than any
            // FilePath.
            String SimDataFileName = "MciSimulate_CalData.xml";
            return SimDataFileName;
        }
        #endregion

        #region Communications Section
        #endregion

        #region MSComm Section
        #endregion

        #region OLEDB Section
        #endregion

        #region Printing Section
        #endregion

        #region Data Capture byte structures

        /// <summary>
        /// The shape of a simulation file. XmlSerializer uses these public field names as element
        /// names, so renaming a field stops existing files from loading it.
        /// </summary>
        [Serializable]
        public class SimData
        {
            public Test.eCaptureStatus CaptureStatus;
            public Test.eDataQuality DataQuality;
            public float SamplingFrequency;
            public float ActualSamplingFrequency;
            public short[] RawData;
        }

        /// <summary>
        /// Has an empty body, so Dispose() only suppresses finalization.
        /// </summary>
        unsafe protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        /// <summary>
        /// One sample of a Power capture; StoreSimData fills it from six interleaved raw shorts.
        /// </summary>
        [Serializable]
        public struct VoltageCurrentData
        {
            public short V1;
            public short V2;
            public short V3;
            public short C1;
            public short C2;
            public short C3;

            /// <summary>
            /// Parameters are interleaved per phase (v1, c1, v2, c2, v3, c3), matching the raw
            /// sample order, while the fields are grouped by kind.
            /// </summary>
            public VoltageCurrentData(short v1, short c1, short v2, short c2, short v3, short c3)
            {
                V1 = v1;
                V2 = v2;
                V3 = v3;

                C1 = c1;
                C2 = c2;
                C3 = c3;
            }
        }

        [Serializable]
        public struct VoltageData
        {
            public short V1;
            public short V2;
            public short V3;

            public VoltageData(short v1, short v2, short v3)
            {
                V1 = v1;
                V2 = v2;
                V3 = v3;
            }
        }

        /// <summary>
        /// One sample of a three-current capture, filled from three consecutive raw shorts.
        /// </summary>
        [Serializable]
        public struct CurrentData
        {
            public short C1;
            public short C2;
            public short C3;

            public CurrentData(short c1, short c2, short c3)
            {
                C1 = c1;
                C2 = c2;
                C3 = c3;
            }
        }

        /// <summary>
        /// Root object of a Power analysis file; the array holds one record per complete group of
        /// six raw values.
        /// </summary>
        [Serializable]
        public class AnalysisDataVoltageCurrent
        {
            public Test.eCaptureStatus CaptureStatus;
            public Test.eDataQuality DataQuality;
            public float SamplingFrequency;
            public float ActualSamplingFrequency;
            public VoltageCurrentData[] VoltageCurrent;
        }


        [Serializable]
        public class AnalysisDataVoltage
        {
            public Test.eCaptureStatus CaptureStatus;
            public Test.eDataQuality DataQuality;
            public float SamplingFrequency;
            public float ActualSamplingFrequency;
            public VoltageData[] Voltage;
        }

        /// <summary>
        /// Root object of the analysis file for Eccentricity, Rotor Evaluation and Demodulation
        /// captures.
        /// </summary>
        public class AnalysisData
        {
            public Test.eCaptureStatus CaptureStatus;
            public Test.eDataQuality DataQuality;
            public float SamplingFrequency;
            public float ActualSamplingFrequency;
            public CurrentData[] Current;
        }

        /// <summary>
        /// Shape of MciSimulate_CalData.xml as read by GetSimCalData; element names follow these
        /// field names.
        /// </summary>
        [Serializable]
        public class SimCalData
        {
            public bool MTap;
            public long MTapSerialNumber;
            public float CalValV1;
            public float CalValV2;
            public float CalValV3;
            public float Voltage_Offset;
            public float CalValC1;
            public float CalValC2;
            public float CalValC3;
            public float Current_Offset;
        }

        public enum eInRushCaptureType : short
        {
            SingleChannel = 0,
            AllChannels = 1,
        }
    }
}
