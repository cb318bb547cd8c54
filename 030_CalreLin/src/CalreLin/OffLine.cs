/*
 * Keeps the settings for an offline test and stores and loads two XML files. Most settings are
 * plain managed fields, exposed as properties grouped by Category for a property grid. A few
 * members instead read and write an unmanaged data block directly, at fixed byte offsets from
 * m_DataOffLine. That pointer must point at a large enough native block before any of those
 * members run. The XML methods load calibration nominals into m_PerformanceData and read or write
 * inductance field data. Each reports success as a bool and failure as a translated message passed
 * back by reference.
 */
namespace CalreLin
{
    using belmemex.util;
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Windows.Forms;
    using System.Xml.Serialization;

    [Serializable]
    public partial class OffLine : Test, IDisposable
    {
        /// <summary>
        /// Raw pointer into unmanaged memory. The garbage collector neither tracks nor frees what
        /// it points to, so its lifetime is managed outside the managed object.
        /// </summary>
        private unsafe CMciLog* m_Log;
        /// <summary>
        /// Raw native pointer like the log pointer above, held without garbage-collector tracking.
        /// </summary>
        private unsafe CMciPrdMCEMax* m_Product;
        /// <summary>
        /// Base address for every native-backed member in this class. Each one adds a fixed byte
        /// offset to it, up to 24971 plus four bytes for a float. The block must therefore be at
        /// least that large and valid before any of those members are used.
        /// </summary>
        private unsafe CMciDataOffLine* m_DataOffLine;
        /// <summary>
        /// Source for Rnd. Because it is readonly, it can only be assigned in a constructor or
        /// field initializer.
        /// </summary>
        private readonly Random _random;
        /// <summary>
        /// The fields from here down are plain managed storage behind the properties of the same
        /// name. Setting them writes nothing into the native block.
        /// </summary>
        private short _PSeriesUnitID;
        private string _MCEPowerOnFilePath;
        private float _MinimumLeadCheckImpedance;
        private float _MaximumLeadCheckImpedance;
        private float _OverMaximumLeadCheckImpedance;
        private float _PracticeLeadCheckImpedance;
        private float _PracticeContinuityCheckImpedance;
        private int _CapacitanceDelay;
        private int _ResistanceDelay;
        private int _InductanceDelay;
        private int _SignalGeneratorFrequency;
        private int _ExternalPeakResetDelay;
        private int _ExternalPeakDetectDelay;
        private int _ExternalSineResetDelay;
        private int _ExternalSineDetectDelay;
        private bool _UseStandardStability;
        private int _NumberOfSamples;
        private int _NumberOfRetries;
        private float _PercentErrorMax;
        private int _ResetDelay;
        private int _DetectDelay;
        /// <summary>
        /// The _R, _C and _I suffixes keep separate copies of the same read settings for
        /// resistance, capacitance and inductance. These match the property categories further
        /// down.
        /// </summary>
        private float _RSquaredLimit_R;
        private bool _UsePercentSlope_R;
        private float _SlopeLimit_R;
        private int _NPOL_R;
        private bool _MagneticDischargeOn_R;
        private int _MagneticDischargeTime_R;
        private bool _UseStandardStability_C;
        private int _NumberOfSamples_C;
        private int _NumberOfRetries_C;
        private float _PercentErrorMax_C;
        private int _ResetDelay_C;
        private int _DetectDelay_C;
        private float _RSquaredLimit_C;
        private bool _UsePercentSlope_C;
        private float _SlopeLimit_C;
        private int _NPOL_C;
        /// <summary>
        /// Has no suffix, yet its property sits in the capacitance category, while resistance has
        /// its own _R copy.
        /// </summary>
        private bool _MagneticDischargeOn;
        private bool _UseStandardStability_I;
        private int _NumberOfSamples_I;
        private int _NumberOfRetries_I;
        private float _PercentErrorMax_I;
        private int _ResetDelay_I;
        private int _DetectDelay_I;
        private float _RSquaredLimit_I;
        private bool _UsePercentSlope_I;
        private float _SlopeLimit_I;
        private int _NPOL_I;
        private bool _PSeriesPowerMatchingOn;
        private float _PSeriesCapacitanceLimit;
        private float _MSeriesCapacitanceLimit;
        private bool _UseThreeToOneResistance;
        private bool _UseUngroundedRouting_R;
        private bool _UseRelativeZero_R;
        private bool _UseThreeToOneInductance;
        private bool _UseImpedanceCorrection;
        private bool _UseUngroundedRouting;
        private bool _UseRelativeZero_I;
        private float _LowFrequency;
        private float _HighFrequency;
        private bool _PrePITestDischarge;
        private bool _PreStepVoltageTestDischarge;
        private bool _UseDeEnergizedVoltageCheckForPreTest;
        private bool _UseRtgForDeEnergizedCheck;
        private float _DeEnergizedCheckAcLimit;
        private float _VoltageCheckLimit;
        private float _MceVoltageCheckLimit;
        private float _RtgVoltageCheckLimit;
        private int _VoltageCheckTimeOut;
        private float _ShortingResistorVoltageLimit;
        private float _DielectricDischargeVoltageLimit;
        private int _TransientShortingTime;
        private int _MinimumNumberOfDataPoints;
        /// <summary>
        /// Double, unlike the float per-measurement limits with _R, _C and _I suffixes.
        /// </summary>
        private double _RSquaredLimit;
        private double _SlopeLimit;
        private bool _RtgDeEnergizedVoltageCheckOn;
        private bool _RtgInducedVoltageCheckOn;
        private float _RtgInducedVoltageCheckLimit;
        private bool _ShowVoltageStatusForm;
        private bool _PreDischargeDeEnergizeOn;
        private bool _DeEnergizeOverrideOn;
        private float _HighVoltageTolerance;
        private bool _UseDataSmoothing;
        private bool _UsePolynomialCurveFit;
        private bool _UseContinuousRead;
        /// <summary>
        /// Unsigned, so a negative delay cannot be stored.
        /// </summary>
        private uint _ScaleDelay;
        /// <summary>
        /// Until it is set, holds the enum's zero value, ContinuousReadStart.
        /// </summary>
        private eContinuousReadMode _ContinuousReadMode;
        private bool _MceTestLoopOn;
        private bool _MceTestLoopSaveOn;
        private int _NumberOfMceTestLoops;
        private bool _LeadCheckOff;
        private bool _MceCapTestLoopOn;
        private int _NumberOfCapTestLoops;
        private bool _RtgTestLoopOn;
        private bool _PITestLoopSaveOn;
        /// <summary>
        /// Assigned only after a load deserializes fully, so a failed LoadPerformanceData keeps
        /// whatever was here before.
        /// </summary>
        protected PerformanceData m_PerformanceData;

        private void dsg()
        {
        }

        /// <summary>
        /// Hands out the native block address itself, not a copy. Writes through the result are
        /// seen by every native-backed property here.
        /// </summary>
        public unsafe CMciDataOffLine* DataOffLine()
        {
            return this.m_DataOffLine;
        }

        /// <summary>
        /// Reinterprets the same address as the base CMciData type. Code working through the base
        /// class then sees the same memory as this class's offset accessors.
        /// </summary>
        public override unsafe CMciData* MciData()
        {
            return (CMciData*) this.m_DataOffLine;
        }

        /// <summary>
        /// NextDouble yields a double in [0, 1). Narrowing it to float can round values just below
        /// 1 up to exactly 1.0f, so callers should treat the range as [0, 1].
        /// </summary>
        public float Rnd()
        {
            return (float) this._random.NextDouble();
        }

        /// <summary>
        /// Reads the calibration nominals XML from the FilePath folder into m_PerformanceData and
        /// returns true, or returns false on any exception. MessageText is set to a translated
        /// status in both cases. U1 marshals the bool result as a single byte.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        protected bool LoadPerformanceData(string FilePath, ref string MessageText)
        {
            XmlSerializer serializer;
            FileStream stream;
            PerformanceData data;
            // This file name must stay identical to the literal in GetPerformanceDataFileName, or
            // the two will name different files.
            string path = System.IO.Path.Combine(FilePath, "dbo_CalibrationStandardsNominals.xml");
            try
            {
                // This fresh instance only supplies the type for the serializer. The object
                // returned by Deserialize replaces it.
                data = new PerformanceData();
                serializer = new XmlSerializer(data.GetType());
                // FileMode.Open requires an existing file. The using block disposes the stream
                // even when Deserialize throws on malformed XML.
                using (stream = new FileStream(path, FileMode.Open, FileAccess.Read))
                {
                    data = (PerformanceData) serializer.Deserialize(stream);
                    stream.Close();
                }
                // Set only after deserialization completes, so the field never holds a half-read
                // object.
                this.m_PerformanceData = data;
                MessageText = belmemex.util.MultiLang.Translate("LoadPerformanceData SUCEEDED");
                return true;
            }
            catch (Exception exception1)
            {
                // Only a missing file gets its own message. A missing directory, denied access and
                // an InvalidOperationException from bad XML all fall into the general branch,
                // which appends the exception text.
                if (exception1 is FileNotFoundException)
                {
                    MessageText = belmemex.util.MultiLang.Translate("LoadPerformanceData File '{0}' not found " + path);
                }
                else
                {
                    MessageText = belmemex.util.MultiLang.Translate("LoadPerformanceData Exception: ({0})" + exception1);
                }
            }
            // Reached only after an exception is caught, because the success path returns inside
            // the try.
            return false;
        }

        /// <summary>
        /// Returns the full combined path, not just a name, unlike GetInductanceFieldDataFileName.
        /// For example, a folder "data" yields "data" joined by the platform separator to the XML
        /// file name.
        /// </summary>
        protected string GetPerformanceDataFileName(string FilePath)
        {
            return System.IO.Path.Combine(FilePath, "dbo_CalibrationStandardsNominals.xml");
        }

        /// <summary>
        /// Category puts the property under that heading in a property grid. The value lives in the
        /// native block at byte 198 rather than in a managed field, so native code sharing the
        /// block sees changes at once.
        /// </summary>
        [System.ComponentModel.Category("OffLine")]
        public unsafe bool EnableLEDs
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // Any nonzero byte reads as true, not only 1.
                return *(((sbyte*) (((byte*) this.m_DataOffLine) + 198))) != 0;
            }
            // The setter always stores exactly 1 or 0, so native readers that compare against 1
            // see a normalized flag.
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                *(((sbyte*) (((byte*) this.m_DataOffLine) + 198))) = value ? ((sbyte) 1) : ((sbyte) 0);
            }
        }

        [System.ComponentModel.Category("OffLine")]
        public short PSeriesUnitID
        {
            get
            {
                return this._PSeriesUnitID;
            }
            set
            {
                this._PSeriesUnitID = value;
            }
        }

        /// <summary>
        /// Browsable(false) hides the path from the property grid, but code can still read and set
        /// it.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public string MCEPowerOnFilePath
        {
            get
            {
                return this._MCEPowerOnFilePath;
            }
            set
            {
                this._MCEPowerOnFilePath = value;
            }
        }

        /// <summary>
        /// The lead check thresholds in this group are stored as given. No ordering between
        /// minimum, maximum and over-maximum is enforced here.
        /// </summary>
        [System.ComponentModel.Category("Lead Check")]
        public float MinimumLeadCheckImpedance
        {
            get
            {
                return this._MinimumLeadCheckImpedance;
            }
            set
            {
                this._MinimumLeadCheckImpedance = value;
            }
        }
        
        [System.ComponentModel.Category("Lead Check")]
        public float MaximumLeadCheckImpedance
        {
            get
            {
                return this._MaximumLeadCheckImpedance;
            }
            set
            {
                this._MaximumLeadCheckImpedance = value;
            }
        }
        
        [System.ComponentModel.Category("Lead Check")]
        public float OverMaximumLeadCheckImpedance
        {
            get
            {
                return this._OverMaximumLeadCheckImpedance;
            }
            set
            {
                this._OverMaximumLeadCheckImpedance = value;
            }
        }
        
        [System.ComponentModel.Category("Lead Check")]
        public float PracticeLeadCheckImpedance
        {
            get
            {
                return this._PracticeLeadCheckImpedance;
            }
            set
            {
                this._PracticeLeadCheckImpedance = value;
            }
        }
        
        [System.ComponentModel.Category("Continuity Check")]
        public float PracticeContinuityCheckImpedance
        {
            get
            {
                return this._PracticeContinuityCheckImpedance;
            }
            set
            {
                this._PracticeContinuityCheckImpedance = value;
            }
        }
        
        /// <summary>
        /// These delays are plain ints with no unit or range checked here. Zero or negative values
        /// are stored unchanged.
        /// </summary>
        [System.ComponentModel.Category("MCE Get Voltage External Zero")]
        public int CapacitanceDelay
        {
            get
            {
                return this._CapacitanceDelay;
            }
            set
            {
                this._CapacitanceDelay = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Get Voltage External Zero")]
        public int ResistanceDelay
        {
            get
            {
                return this._ResistanceDelay;
            }
            set
            {
                this._ResistanceDelay = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Get Voltage External Zero")]
        public int InductanceDelay
        {
            get
            {
                return this._InductanceDelay;
            }
            set
            {
                this._InductanceDelay = value;
            }
        }
        
        /// <summary>
        /// Stored as a whole number with no range check.
        /// </summary>
        [System.ComponentModel.Category("MCE Read LeadCheck")]
        public int SignalGeneratorFrequency
        {
            get
            {
                return this._SignalGeneratorFrequency;
            }
            set
            {
                this._SignalGeneratorFrequency = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Read LeadCheck")]
        public int ExternalPeakResetDelay
        {
            get
            {
                return this._ExternalPeakResetDelay;
            }
            set
            {
                this._ExternalPeakResetDelay = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Read LeadCheck")]
        public int ExternalPeakDetectDelay
        {
            get
            {
                return this._ExternalPeakDetectDelay;
            }
            set
            {
                this._ExternalPeakDetectDelay = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Read LeadCheck")]
        public int ExternalSineResetDelay
        {
            get
            {
                return this._ExternalSineResetDelay;
            }
            set
            {
                this._ExternalSineResetDelay = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Read LeadCheck")]
        public int ExternalSineDetectDelay
        {
            get
            {
                return this._ExternalSineDetectDelay;
            }
            set
            {
                this._ExternalSineDetectDelay = value;
            }
        }
        
        /// <summary>
        /// The first settings of the resistance group carry no _R suffix, while the later ones do.
        /// Both kinds belong to the same "MCE Read Resistance" category.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Resistance")]
        public bool UseStandardStability
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseStandardStability;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseStandardStability = value;
            }
        }
        
        /// <summary>
        /// Has no Category attribute, so a property grid lists it under its default "Misc" heading
        /// rather than with the resistance settings.
        /// </summary>
        public int NumberOfSamples
        {
            get
            {
                return this._NumberOfSamples;
            }
            set
            {
                this._NumberOfSamples = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Resistance")]
        public int NumberOfRetries
        {
            get
            {
                return this._NumberOfRetries;
            }
            set
            {
                this._NumberOfRetries = value;
            }
        }

        /// <summary>
        /// Stored as given. No check here keeps it positive or below any bound.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Resistance")]
        public float PercentErrorMax
        {
            get
            {
                return this._PercentErrorMax;
            }
            set
            {
                this._PercentErrorMax = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Resistance")]
        public int ResetDelay
        {
            get
            {
                return this._ResetDelay;
            }
            set
            {
                this._ResetDelay = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Resistance")]
        public int DetectDelay
        {
            get
            {
                return this._DetectDelay;
            }
            set
            {
                this._DetectDelay = value;
            }
        }

        /// <summary>
        /// Float limit for resistance, separate from the double RSquaredLimit in the voltage
        /// discharge group.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Resistance")]
        public float RSquaredLimit_R
        {
            get
            {
                return this._RSquaredLimit_R;
            }
            set
            {
                this._RSquaredLimit_R = value;
            }
        }

        /// <summary>
        /// U1 on the getter and setter marshals the bool as one byte when it crosses an interop
        /// boundary, as on the other bool properties here.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Resistance")]
        public bool UsePercentSlope_R
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UsePercentSlope_R;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UsePercentSlope_R = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Resistance")]
        public float SlopeLimit_R
        {
            get
            {
                return this._SlopeLimit_R;
            }
            set
            {
                this._SlopeLimit_R = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Resistance")]
        public int NPOL_R
        {
            get
            {
                return this._NPOL_R;
            }
            set
            {
                this._NPOL_R = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Resistance")]
        public bool MagneticDischargeOn_R
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._MagneticDischargeOn_R;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._MagneticDischargeOn_R = value;
            }
        }

        /// <summary>
        /// Plain int time value. Nothing here ties it to MagneticDischargeOn_R being set.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Resistance")]
        public int MagneticDischargeTime_R
        {
            get
            {
                return this._MagneticDischargeTime_R;
            }
            set
            {
                this._MagneticDischargeTime_R = value;
            }
        }

        /// <summary>
        /// The capacitance group mirrors the resistance group field for field, with _C copies.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Capacitance")]
        public bool UseStandardStability_C
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseStandardStability_C;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseStandardStability_C = value;
            }
        }

        /// <summary>
        /// Like NumberOfSamples, it lacks a Category, so it appears under the grid's default
        /// heading.
        /// </summary>
        public int NumberOfSamples_C
        {
            get
            {
                return this._NumberOfSamples_C;
            }
            set
            {
                this._NumberOfSamples_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public int NumberOfRetries_C
        {
            get
            {
                return this._NumberOfRetries_C;
            }
            set
            {
                this._NumberOfRetries_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public float PercentErrorMax_C
        {
            get
            {
                return this._PercentErrorMax_C;
            }
            set
            {
                this._PercentErrorMax_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public int ResetDelay_C
        {
            get
            {
                return this._ResetDelay_C;
            }
            set
            {
                this._ResetDelay_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public int DetectDelay_C
        {
            get
            {
                return this._DetectDelay_C;
            }
            set
            {
                this._DetectDelay_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public float RSquaredLimit_C
        {
            get
            {
                return this._RSquaredLimit_C;
            }
            set
            {
                this._RSquaredLimit_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public bool UsePercentSlope_C
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UsePercentSlope_C;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UsePercentSlope_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public float SlopeLimit_C
        {
            get
            {
                return this._SlopeLimit_C;
            }
            set
            {
                this._SlopeLimit_C = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Capacitance")]
        public int NPOL_C
        {
            get
            {
                return this._NPOL_C;
            }
            set
            {
                this._NPOL_C = value;
            }
        }

        /// <summary>
        /// Named without a suffix but grouped under capacitance, while resistance uses the separate
        /// MagneticDischargeOn_R.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Capacitance")]
        public bool MagneticDischargeOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._MagneticDischargeOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._MagneticDischargeOn = value;
            }
        }

        /// <summary>
        /// The inductance group mirrors the resistance and capacitance groups with _I copies.
        /// </summary>
        [System.ComponentModel.Category("MCE Read Inductance")]
        public bool UseStandardStability_I
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseStandardStability_I;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseStandardStability_I = value;
            }
        }

        /// <summary>
        /// Also lacks a Category, so it shows under the default grid heading, not under inductance.
        /// </summary>
        public int NumberOfSamples_I
        {
            get
            {
                return this._NumberOfSamples_I;
            }
            set
            {
                this._NumberOfSamples_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public int NumberOfRetries_I
        {
            get
            {
                return this._NumberOfRetries_I;
            }
            set
            {
                this._NumberOfRetries_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public float PercentErrorMax_I
        {
            get
            {
                return this._PercentErrorMax_I;
            }
            set
            {
                this._PercentErrorMax_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public int ResetDelay_I
        {
            get
            {
                return this._ResetDelay_I;
            }
            set
            {
                this._ResetDelay_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public int DetectDelay_I
        {
            get
            {
                return this._DetectDelay_I;
            }
            set
            {
                this._DetectDelay_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public float RSquaredLimit_I
        {
            get
            {
                return this._RSquaredLimit_I;
            }
            set
            {
                this._RSquaredLimit_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public bool UsePercentSlope_I
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UsePercentSlope_I;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UsePercentSlope_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public float SlopeLimit_I
        {
            get
            {
                return this._SlopeLimit_I;
            }
            set
            {
                this._SlopeLimit_I = value;
            }
        }

        [System.ComponentModel.Category("MCE Read Inductance")]
        public int NPOL_I
        {
            get
            {
                return this._NPOL_I;
            }
            set
            {
                this._NPOL_I = value;
            }
        }

        /// <summary>
        /// The capacitance limits below are stored without validation, and this flag does not gate
        /// them here.
        /// </summary>
        [System.ComponentModel.Category("MCE Capacitance")]
        public bool PSeriesPowerMatchingOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._PSeriesPowerMatchingOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._PSeriesPowerMatchingOn = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Capacitance")]
        public float PSeriesCapacitanceLimit
        {
            get
            {
                return this._PSeriesCapacitanceLimit;
            }
            set
            {
                this._PSeriesCapacitanceLimit = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Capacitance")]
        public float MSeriesCapacitanceLimit
        {
            get
            {
                return this._MSeriesCapacitanceLimit;
            }
            set
            {
                this._MSeriesCapacitanceLimit = value;
            }
        }
        
        /// <summary>
        /// Boolean switches for resistance routing and zeroing, kept as managed fields.
        /// </summary>
        [System.ComponentModel.Category("MCE Resistance")]
        public bool UseThreeToOneResistance
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseThreeToOneResistance;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseThreeToOneResistance = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Resistance")]
        public bool UseUngroundedRouting_R
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseUngroundedRouting_R;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseUngroundedRouting_R = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Resistance")]
        public bool UseRelativeZero_R
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseRelativeZero_R;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseRelativeZero_R = value;
            }
        }
        
        /// <summary>
        /// Backed by a float in the native block at byte offset 24967, not by a managed field.
        /// Reads and writes go straight to unmanaged memory.
        /// </summary>
        [System.ComponentModel.Category("MCE Resistance")]
        public unsafe float MinimumVoltage
        {
            get
            {
                // Copies the float out of native memory before returning it, so the caller holds a
                // value, not a reference.
                float num = *((float*) (((byte*) this.m_DataOffLine) + 24967));
                return num;
            }
            set
            {
                *((float*) (((byte*) this.m_DataOffLine) + 24967)) = value;
            }
        }
        
        /// <summary>
        /// Sits four bytes after MinimumVoltage (24967 + 4 = 24971), so the two floats are adjacent
        /// in the native block. No check here keeps the minimum below the maximum.
        /// </summary>
        [System.ComponentModel.Category("MCE Resistance")]
        public unsafe float MaximumVoltage
        {
            get
            {
                float num = *((float*) (((byte*) this.m_DataOffLine) + 24971));
                return num;
            }
            set
            {
                *((float*) (((byte*) this.m_DataOffLine) + 24971)) = value;
            }
        }
        
        /// <summary>
        /// A one-byte native flag at offset 203, immediately before the per-range delay table that
        /// starts at 0xcc (204).
        /// </summary>
        [System.ComponentModel.Category("MCE Resistance")]
        public unsafe bool UseCurrentRangeDelay
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                // Any nonzero byte is read as true.
                return *(((sbyte*) (((byte*) this.m_DataOffLine) + 203))) != 0;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                *(((sbyte*) (((byte*) this.m_DataOffLine) + 203))) = value ? ((sbyte) 1) : ((sbyte) 0);
            }
        }

        /// <summary>
        /// Writes delay into the native int table at 204 + currentRange * 4 and returns the same
        /// delay. For example, currentRange 3 lands at 204 + 12 = 216. currentRange is not checked
        /// here, so the caller must keep it inside the native table.
        /// </summary>
        public unsafe int CurrentRangeDelay(int currentRange, int delay)
        {
            *((int*) ((((byte*) this.m_DataOffLine) + (currentRange * 4)) + 0xcc)) = delay;
            return delay;
        }

        /// <summary>
        /// Reads the slot that the two-argument overload writes. Range 0 is byte 204 and range 2 is
        /// byte 212.
        /// </summary>
        public unsafe int CurrentRangeDelay(int currentRange)
        {
            return *((int*) ((((byte*) this.m_DataOffLine) + (currentRange * 4)) + 0xcc));
        }
        
        /// <summary>
        /// The inductance switches are managed fields and do not touch the native block.
        /// </summary>
        [System.ComponentModel.Category("MCE Inductance")]
        public bool UseThreeToOneInductance
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseThreeToOneInductance;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseThreeToOneInductance = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Inductance")]
        public bool UseImpedanceCorrection
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseImpedanceCorrection;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseImpedanceCorrection = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Inductance")]
        public bool UseUngroundedRouting
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseUngroundedRouting;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseUngroundedRouting = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Inductance")]
        public bool UseRelativeZero_I
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseRelativeZero_I;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseRelativeZero_I = value;
            }
        }
        
        /// <summary>
        /// LowFrequency and HighFrequency are independent. Nothing here requires the low value to
        /// be below the high one.
        /// </summary>
        [System.ComponentModel.Category("MCE Inductance")]
        public float LowFrequency
        {
            get
            {
                return this._LowFrequency;
            }
            set
            {
                this._LowFrequency = value;
            }
        }
        
        [System.ComponentModel.Category("MCE Inductance")]
        public float HighFrequency
        {
            get
            {
                return this._HighFrequency;
            }
            set
            {
                this._HighFrequency = value;
            }
        }

        /// <summary>
        /// The voltage discharge settings are all managed fields. The flags and limits are not
        /// cross-checked against each other.
        /// </summary>
        [System.ComponentModel.Category("Voltage Discharge")]
        public bool PrePITestDischarge
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._PrePITestDischarge;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._PrePITestDischarge = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool PreStepVoltageTestDischarge
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._PreStepVoltageTestDischarge;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._PreStepVoltageTestDischarge = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool UseDeEnergizedVoltageCheckForPreTest
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseDeEnergizedVoltageCheckForPreTest;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseDeEnergizedVoltageCheckForPreTest = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool UseRtgForDeEnergizedCheck
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseRtgForDeEnergizedCheck;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseRtgForDeEnergizedCheck = value;
            }
        }

        /// <summary>
        /// A float limit stored as given. Zero or negative values are accepted.
        /// </summary>
        [System.ComponentModel.Category("Voltage Discharge")]
        public float DeEnergizedCheckAcLimit
        {
            get
            {
                return this._DeEnergizedCheckAcLimit;
            }
            set
            {
                this._DeEnergizedCheckAcLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public float VoltageCheckLimit
        {
            get
            {
                return this._VoltageCheckLimit;
            }
            set
            {
                this._VoltageCheckLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public float MceVoltageCheckLimit
        {
            get
            {
                return this._MceVoltageCheckLimit;
            }
            set
            {
                this._MceVoltageCheckLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public float RtgVoltageCheckLimit
        {
            get
            {
                return this._RtgVoltageCheckLimit;
            }
            set
            {
                this._RtgVoltageCheckLimit = value;
            }
        }

        /// <summary>
        /// A plain int timeout with no unit or minimum enforced here.
        /// </summary>
        [System.ComponentModel.Category("Voltage Discharge")]
        public int VoltageCheckTimeOut
        {
            get
            {
                return this._VoltageCheckTimeOut;
            }
            set
            {
                this._VoltageCheckTimeOut = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public float ShortingResistorVoltageLimit
        {
            get
            {
                return this._ShortingResistorVoltageLimit;
            }
            set
            {
                this._ShortingResistorVoltageLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public float DielectricDischargeVoltageLimit
        {
            get
            {
                return this._DielectricDischargeVoltageLimit;
            }
            set
            {
                this._DielectricDischargeVoltageLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public int TransientShortingTime
        {
            get
            {
                return this._TransientShortingTime;
            }
            set
            {
                this._TransientShortingTime = value;
            }
        }

        /// <summary>
        /// An int count with no lower bound enforced. Zero and negatives are stored unchanged.
        /// </summary>
        [System.ComponentModel.Category("Voltage Discharge")]
        public int MinimumNumberOfDataPoints
        {
            get
            {
                return this._MinimumNumberOfDataPoints;
            }
            set
            {
                this._MinimumNumberOfDataPoints = value;
            }
        }

        /// <summary>
        /// Double, like SlopeLimit below. These are the discharge group's own limits, separate from
        /// the float _R, _C and _I limits.
        /// </summary>
        [System.ComponentModel.Category("Voltage Discharge")]
        public double RSquaredLimit
        {
            get
            {
                return this._RSquaredLimit;
            }
            set
            {
                this._RSquaredLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public double SlopeLimit
        {
            get
            {
                return this._SlopeLimit;
            }
            set
            {
                this._SlopeLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool RtgDeEnergizedVoltageCheckOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._RtgDeEnergizedVoltageCheckOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._RtgDeEnergizedVoltageCheckOn = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool RtgInducedVoltageCheckOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._RtgInducedVoltageCheckOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._RtgInducedVoltageCheckOn = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public float RtgInducedVoltageCheckLimit
        {
            get
            {
                return this._RtgInducedVoltageCheckLimit;
            }
            set
            {
                this._RtgInducedVoltageCheckLimit = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool ShowVoltageStatusForm
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._ShowVoltageStatusForm;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._ShowVoltageStatusForm = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool PreDischargeDeEnergizeOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._PreDischargeDeEnergizeOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._PreDischargeDeEnergizeOn = value;
            }
        }

        [System.ComponentModel.Category("Voltage Discharge")]
        public bool DeEnergizeOverrideOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._DeEnergizeOverrideOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._DeEnergizeOverrideOn = value;
            }
        }

        /// <summary>
        /// Single tolerance value under its own grid heading.
        /// </summary>
        [System.ComponentModel.Category("High Voltage Tolerance")]
        public float HighVoltageTolerance
        {
            get
            {
                return this._HighVoltageTolerance;
            }
            set
            {
                this._HighVoltageTolerance = value;
            }
        }
        
        /// <summary>
        /// The only setting in the "PI Data Smoothing" category.
        /// </summary>
        [System.ComponentModel.Category("PI Data Smoothing")]
        public bool UseDataSmoothing
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseDataSmoothing;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseDataSmoothing = value;
            }
        }

        /// <summary>
        /// The resistance-to-ground settings, starting here, are managed fields.
        /// </summary>
        [System.ComponentModel.Category("Resistance To Ground")]
        public bool UsePolynomialCurveFit
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UsePolynomialCurveFit;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UsePolynomialCurveFit = value;
            }
        }

        [System.ComponentModel.Category("Resistance To Ground")]
        public bool UseContinuousRead
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._UseContinuousRead;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._UseContinuousRead = value;
            }
        }

        /// <summary>
        /// Unsigned, so the setter cannot receive a negative delay.
        /// </summary>
        [System.ComponentModel.Category("Resistance To Ground")]
        public uint ScaleDelay
        {
            get
            {
                return this._ScaleDelay;
            }
            set
            {
                this._ScaleDelay = value;
            }
        }

        /// <summary>
        /// Uses the nested eContinuousReadMode, whose default is ContinuousReadStart (0).
        /// </summary>
        [System.ComponentModel.Category("Resistance To Ground")]
        public eContinuousReadMode ContinuousReadMode
        {
            get
            {
                return this._ContinuousReadMode;
            }
            set
            {
                this._ContinuousReadMode = value;
            }
        }

        /// <summary>
        /// Test loop flags and counts. The counts are ints with no lower bound checked here.
        /// </summary>
        [System.ComponentModel.Category("Test Loop")]
        public bool MceTestLoopOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._MceTestLoopOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._MceTestLoopOn = value;
            }
        }

        [System.ComponentModel.Category("Test Loop")]
        public bool MceTestLoopSaveOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._MceTestLoopSaveOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._MceTestLoopSaveOn = value;
            }
        }

        /// <summary>
        /// Stored independently of MceTestLoopOn. Setting a count does not switch the loop on.
        /// </summary>
        [System.ComponentModel.Category("Test Loop")]
        public int NumberOfMceTestLoops
        {
            get
            {
                return this._NumberOfMceTestLoops;
            }
            set
            {
                this._NumberOfMceTestLoops = value;
            }
        }

        [System.ComponentModel.Category("Test Loop")]
        public bool LeadCheckOff
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._LeadCheckOff;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._LeadCheckOff = value;
            }
        }

        [System.ComponentModel.Category("Test Loop")]
        public bool MceCapTestLoopOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._MceCapTestLoopOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._MceCapTestLoopOn = value;
            }
        }

        [System.ComponentModel.Category("Test Loop")]
        public int NumberOfCapTestLoops
        {
            get
            {
                return this._NumberOfCapTestLoops;
            }
            set
            {
                this._NumberOfCapTestLoops = value;
            }
        }

        [System.ComponentModel.Category("Test Loop")]
        public bool RtgTestLoopOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._RtgTestLoopOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._RtgTestLoopOn = value;
            }
        }

        [System.ComponentModel.Category("Test Loop")]
        public bool PITestLoopSaveOn
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this._PITestLoopSaveOn;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this._PITestLoopSaveOn = value;
            }
        }

        /// <summary>
        /// Forwards to ReadResistancePlus and returns its short result unchanged. DataQuality and
        /// RawData pass through by reference, so the callee's writes reach the caller.
        /// </summary>
        public short ReadResistance(ref ValueType DataQuality, ref ValueType RawData, string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsPractice)
        {
            // Boxes 0f as a ValueType to fill the extra by-reference argument. Whatever
            // ReadResistancePlus stores there is dropped when this method returns.
            ValueType dataQuality = 0f;
            return this.ReadResistancePlus(ref DataQuality, ref RawData, ref dataQuality, FilePath, IsPractice);
        }

        /// <summary>
        /// Replaces the caller's object with one read from the inductance XML file in FileLocation.
        /// Returns true on success, or false with a translated MessageText on failure. MessageText
        /// is left untouched on success, unlike Store and LoadPerformanceData.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool GetInductanceFieldData(ref InductanceFieldData inductanceFieldData, string FileLocation, ref string MessageText)
        {
            XmlSerializer serializer;

            FileStream stream;

            // The same literal as in StoreInductanceFieldData and GetInductanceFieldDataFileName.
            // All three must agree.
            string xmlFile = "Mci_InductanceFieldData.xml";
            string FilePath = System.IO.Path.Combine(FileLocation, xmlFile);
            try
            {
                // Uses the argument's runtime type. If the caller passes null, GetType throws
                // inside the try, and the general branch reports it with a false return.
                serializer = new XmlSerializer(inductanceFieldData.GetType());
                using (stream = new FileStream(FilePath, FileMode.Open, FileAccess.Read))
                {
                    // Assigns a new object to the caller's reference. The object passed in is not
                    // filled in place.
                    inductanceFieldData = (InductanceFieldData)serializer.Deserialize(stream);
                    stream.Close();
                }
                return true;
            }
            catch (Exception exception1)
            {
                // A missing directory is not a FileNotFoundException, so it is reported through
                // the general branch below.
                if (exception1 is FileNotFoundException)
                {
                    MessageText = belmemex.util.MultiLang.Translate("GetInductanceFieldData '{0}' not found " + FilePath);
                }
                else
                {
                    MessageText = belmemex.util.MultiLang.Translate("GetInductanceFieldData: ({0})" + exception1);
                }
            }
            return false;
        }

        /// <summary>
        /// Writes the given object as XML to the fixed file name in FileLocation. Returns true with
        /// a success message, or false with a translated error message.
        /// </summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool StoreInductanceFieldData(ref InductanceFieldData inductanceFieldData, string FileLocation, ref string MessageText)
        {
            XmlSerializer serializer;
            TextWriter writer;

            string xmlFile = "Mci_InductanceFieldData.xml";
            string FilePath = System.IO.Path.Combine(FileLocation, xmlFile);
            try
            {
                serializer = new XmlSerializer(inductanceFieldData.GetType());
                // The false argument overwrites any existing file rather than appending, and a
                // missing file is created. Encoding.ASCII replaces each non-ASCII character with
                // '?'.
                using (writer = new StreamWriter(FilePath, false, Encoding.ASCII))
                {
                    serializer.Serialize(writer, inductanceFieldData);
                    writer.Close();
                }
                MessageText = belmemex.util.MultiLang.Translate("StoreInductanceFieldData SUCEEDED");
                return true;
            }
            catch (Exception exception1)
            {
                // Creating a file in a folder that does not exist raises
                // DirectoryNotFoundException, which the general branch reports along with its
                // text.
                if (exception1 is FileNotFoundException)
                {
                    MessageText = belmemex.util.MultiLang.Translate("StoreInductanceFieldData File '{0}' not found " + FilePath);
                }
                else
                {
                    MessageText = belmemex.util.MultiLang.Translate("StoreInductanceFieldData Exception: ({0})" + exception1);
                }
            }
            return false;
        }

        /// <summary>
        /// Returns the bare file name with no directory, unlike GetPerformanceDataFileName, which
        /// returns a full path.
        /// </summary>
        public string GetInductanceFieldDataFileName()
        {
            return "Mci_InductanceFieldData.xml";
        }

        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
        }

        /// <summary>
        /// Runs the virtual overload with disposing set to true, then tells the garbage collector
        /// to skip this object's finalizer. Derived classes release their own resources by
        /// overriding Dispose(bool).
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Root type deserialized by LoadPerformanceData. XmlSerializer maps its public Nominals
        /// array to repeated elements in the file.
        /// </summary>
        [Serializable]
        public class PerformanceData
        {
            public dbo_CalibrationStandardsNominals[] Nominals;

            /// <summary>
            /// XmlSerializer needs a public parameterless constructor to create the object while
            /// reading.
            /// </summary>
            public PerformanceData()
            {
            }

            [return: MarshalAs(UnmanagedType.U1)]
            public unsafe bool GetResistanceNominals(float CurrentValue, ref string Label, float* NominalValue, float* Resolution, float* Accuracy)
            {
                return false;
            }
        }

        /// <summary>
        /// One row of the nominals file. XmlSerializer reads and writes its six public fields and
        /// builds it through the implicit parameterless struct constructor.
        /// </summary>
        [Serializable]
        public struct dbo_CalibrationStandardsNominals
        {
            public string StandardsType;
            public string StandardsLevel;
            public string Label;
            public float NominalValue;
            public float Resolution;
            public float Accuracy;

            /// <summary>
            /// A convenience constructor for code that builds rows directly. Deserialization does
            /// not call it.
            /// </summary>
            public dbo_CalibrationStandardsNominals(string _StandardsType, string _StandardsLevel, string _Label, float _NominalValue, float _Resolution, float _Accuracy)
            {
                this.StandardsType = _StandardsType;
                this.StandardsLevel = _StandardsLevel;
                this.Label = _Label;
                this.NominalValue = _NominalValue;
                this.Resolution = _Resolution;
                this.Accuracy = _Accuracy;
            }
        }
        
        /// <summary>
        /// Backed by short. The explicit numbers keep the stored values fixed if the members are
        /// reordered.
        /// </summary>
        public enum eContinuousReadMode : short
        {
            ContinuousReadStart = 0,
            ContinuousRead = 1,
            ContinuousReadStop = 2,
        }

        /// <summary>
        /// Short-backed with explicit values 0 to 2. The zero value, RtgDischargeMode, is what an
        /// unset field holds.
        /// </summary>
        public enum eDisChargeMode : short
        {
            RtgDischargeMode = 0,
            MceDischargeMode = 1,
            RtgInducedVoltageMode = 2,
        }

        /// <summary>
        /// Short-backed with explicit values 0 to 3. Standard (0) is the default for an unset
        /// field.
        /// </summary>
        public enum eLeadCheckMode : short
        {
            Standard = 0,
            First = 1,
            Continued = 2,
            Last = 3,
        }

        /// <summary>
        /// Short-backed with explicit values 0 to 2. MceResistance (0) is the default for an unset
        /// field.
        /// </summary>
        public enum eResistanceMode : short
        {
            MceResistance = 0,
            FirstBarToBarResistance = 1,
            BarToBarResistance = 2,
        }

        /// <summary>
        /// Read by GetInductanceFieldData and written by StoreInductanceFieldData. Its two public
        /// int fields become XML elements.
        /// </summary>
        [Serializable]
        public class InductanceFieldData
        {
            public int ExternalPeakDelay;
            public int VoltageSineDelay;

            /// <summary>
            /// Both fields start at 0, so an element missing from the file is read as 0.
            /// </summary>
            public InductanceFieldData()
            {
                this.ExternalPeakDelay = 0;
                this.VoltageSineDelay = 0;
            }
        }
    }
}
