/*
 * The off-line test jobs are thin wrappers over tester commands sent through the shared USB handle
 * g_UsbHandle. Most jobs follow one pattern. In practice mode they return success with a fixed or
 * remembered reading and send nothing; otherwise they call ConnectTester, send one command, and
 * map the outcome to the status 1 or 0 and, for measurements, to a Good or Bad data quality. The
 * high-voltage jobs share m_PracticeVoltage: in practice mode a voltage set by SetUISONonRamping
 * is what later readings report, until a short or a de-energize check sets it to zero.
 * Measurements log through the log-node helpers when TestLogOn is set, and each self test writes a
 * small XML report.
 */
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Security;
using System.Text;
using System.Threading;
using belmemex.util;

namespace CalreLin
{
    /// <summary>
    /// The off-line (MCE / RTG / high-voltage) jobs the programs call: serial number, backlights, MCE power, the
    /// high-voltage supply, the measurements, discharge and the self tests. Status results: 1 = done, 0 = failed;
    /// data quality: Good (2) or Bad (4). In practice mode no tester is asked.
    /// </summary>
    public partial class OffLine
    {
        /// <summary>
        /// The data, log and product helpers are created here, so every job finds them ready.
        /// </summary>
        public unsafe OffLine() : base("")
        {
            m_DataOffLine = Module1.New<CMciDataOffLine>();
            m_Log = Module1.New<CMciLog>();
            m_Product = Module1.New<CMciPrdMCEMax>();
        }

        /// <summary>
        /// The base class's USB switch request goes straight to SwitchTesterUSB.
        /// </summary>
        protected override short EnableDisableTesterUSB(ref string Message, [MarshalAs(UnmanagedType.U1)] bool enable)
        {
            return SwitchTesterUSB(ref Message, enable);
        }

        /// <summary>
        /// This is the status every job returns: true gives 1, false gives 0.
        /// </summary>
        private static short Result(bool ok)
        {
            return (short)(ok ? 1 : 0);
        }

        /// <summary>
        /// Called before each command. ConnectTester's message is discarded here, so callers of
        /// Connected see a failure only as 0 or false.
        /// </summary>
        private bool Connected()
        {
            string message = "";
            return ConnectTester(ref message);
        }

        #region Identity and backlights
        /// <summary>Reads the tester's serial number from its power module; false when no tester answers.</summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool GetTesterSerialNumber(ref string SerialNumber)
        {
            string product = "", serial = "";
            ushort version = 0;
            // The serial number comes from the module at CMD_BAT_MODULE_ADDR.
            if (!Connected() ||
                !c_MciCmd_Module.HardwareData(g_UsbHandle, eCmdModuleAddress.CMD_BAT_MODULE_ADDR, ref product, ref serial, ref version))
                return false;
            // It is stored both for the caller and in TesterSerialNumber. On failure, neither is
            // changed.
            SerialNumber = serial;
            TesterSerialNumber = serial;
            return true;
        }

        /// <summary>
        /// Every backlight job shares this helper: practice mode reports 1 without sending
        /// anything.
        /// </summary>
        private short Backlight(c_MciCmd_PowerMod.eBacklightCmdFunction function, bool IsPractice)
        {
            if (IsPractice) return 1;
            return Result(Connected() && c_MciCmd_PowerMod.Backlight(g_UsbHandle, function));
        }

        public short TurnOnPowerOnBacklight(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return Backlight(c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightPowerOn, IsPractice);
        }

        public short TurnOnReadyForTestingBacklight(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return Backlight(c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightReadyForTest, IsPractice);
        }

        public short TurnOnEmaxTestingBacklight(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return Backlight(c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightEmaxCurrent, IsPractice);
        }

        public short TurnOnMceTestingBacklight(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return Backlight(c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightMCE, IsPractice);
        }

        /// <summary>Power-testing backlight; it also tells the tester not to go to sleep.</summary>
        public short TurnOnPowerTestingBacklight(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return Backlight(c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightEmaxPower, IsPractice);
        }

        public short TurnOffBacklight(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return Backlight(c_MciCmd_PowerMod.eBacklightCmdFunction.ekMciCmdBacklightOff, IsPractice);
        }

        /// <summary>
        /// green chooses the LED (true for green, false for red) and on chooses its state. The four
        /// ComboBox calls below are the four combinations.
        /// </summary>
        private short Combo(bool green, bool on, bool IsPractice)
        {
            if (IsPractice) return 1;
            return Result(Connected() && c_MciCmd_PowerMod.ComboLed(g_UsbHandle, green, on));
        }

        public short ComboBoxGreenOn([MarshalAs(UnmanagedType.U1)] ref bool IsPractice) { return Combo(true, true, IsPractice); }
        public short ComboBoxGreenOff([MarshalAs(UnmanagedType.U1)] ref bool IsPractice) { return Combo(true, false, IsPractice); }
        public short ComboBoxRedOn([MarshalAs(UnmanagedType.U1)] ref bool IsPractice) { return Combo(false, true, IsPractice); }
        public short ComboBoxRedOff([MarshalAs(UnmanagedType.U1)] ref bool IsPractice) { return Combo(false, false, IsPractice); }
        #endregion

        #region MCE power
        /// <summary>
        /// Powers the MCE module with MaxVoltage as the limit of what it may meet on the leads; UnitID returns the
        /// module's unit (Z8 chip) id.
        /// </summary>
        public short MCEPowerOn(ref short UnitID, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // Practice mode reports unit 0.
            if (IsPractice) { UnitID = 0; return 1; }
            short unit = 0;
            // The incoming UnitID goes to PowerOn as an argument and is then replaced by the unit
            // the module reports. On failure it keeps the caller's value.
            if (!Connected() || !c_MciCmd_MCE.PowerOn(g_UsbHandle, UnitID, ref unit)) return 0;
            UnitID = unit;
            if (TestLogOn) { LogData("MCEPowerOn", unit.ToString(CultureInfo.InvariantCulture)); }
            return 1;
        }

        /// <summary>
        /// Powers on with unit 0 and throws the reported unit away.
        /// </summary>
        public short MCEPowerUp(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            short unit = 0;
            return MCEPowerOn(ref unit, ref FilePath, ref IsPractice);
        }

        public short MCEPowerDown(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return MCEPowerOff(IsPractice);
        }

        public short MCEPowerOff([MarshalAs(UnmanagedType.U1)] bool IsPractice)
        {
            if (IsPractice) return 1;
            return Result(Connected() && c_MciCmd_MCE.PowerOff(g_UsbHandle));
        }

        /// <summary>Reads the unit (Z8 chip) id of the powered MCE module.</summary>
        [return: MarshalAs(UnmanagedType.U1)]
        public bool ModUnitIDCheck(ref long zChipID, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // Practice mode reports chip id 0. On a failed read, zChipID is left unchanged.
            if (IsPractice) { zChipID = 0; return true; }
            long id = 0;
            if (!Connected() || !c_MciCmd_MCE.ReadUnitID(g_UsbHandle, ref id)) return false;
            zChipID = id;
            return true;
        }
        #endregion

        #region High voltage
        public short OpenHVCommport(ref short CommPort, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice, ref string Message)
        {
            if (IsPractice) return 1;
            string message = "";
            // Unlike Connected, this passes ConnectTester's own message back to the caller.
            if (!ConnectTester(ref message)) { Message = message; return 0; }
            if (!c_MciCmd_RTG.Open(g_UsbHandle)) { Message = MultiLang.Translate("The high voltage supply did not answer."); return 0; }
            return 1;
        }

        public short CloseHVCommport(ref string FilePath, [MarshalAs(UnmanagedType.U1)] bool LeavePowerOn, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // LeavePowerOn goes to the supply's close command unchanged.
            if (IsPractice) return 1;
            return Result(Connected() && c_MciCmd_RTG.Close(g_UsbHandle, LeavePowerOn));
        }

        public short SetUISONonRamping(ref short Voltage, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // In practice mode the voltage is only remembered, so the later practice readings in
            // ReadHV report it back.
            if (IsPractice) { m_PracticeVoltage = Voltage; return 1; }
            bool ok = Connected() && c_MciCmd_RTG.SetVoltage(g_UsbHandle, Voltage);
            // The commanded voltage is logged whether or not the command succeeded.
            if (TestLogOn) LogData("SetUISO", Voltage.ToString(CultureInfo.InvariantCulture));
            return Result(ok);
        }

        /// <summary>
        /// There is no separate stepping: a new step is set exactly like a non-ramping voltage.
        /// </summary>
        public short SetNewStepUISO(ref short Voltage, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return SetUISONonRamping(ref Voltage, ref FilePath, ref IsPractice);
        }

        /// <summary>
        /// Holds the last practice voltage. SupplyShort and DeEnergizedCheck set it to 0 in
        /// practice mode.
        /// </summary>
        private float m_PracticeVoltage;

        private bool ReadHV(bool IsPractice, ref float volts, ref float microAmps, ref float megOhms)
        {
            // The practice reading is fixed at 1000 MΩ, and the current is volts divided by
            // megohms. For example, 500 V gives 0.5 µA.
            if (IsPractice)
            {
                volts = m_PracticeVoltage;
                megOhms = 1000f;
                microAmps = volts / megOhms;
                return true;
            }
            return Connected() && c_MciCmd_RTG.Read(g_UsbHandle, ref volts, ref microAmps, ref megOhms);
        }

        /// <summary>Good when the output is within HighVoltageTolerance percent (25 % when not set) of the commanded voltage.</summary>
        public short HVPowerToleranceCheck(ref short commandedVoltage, ref short DataQuality, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            float volts = 0, microAmps = 0, megOhms = 0;
            // HighVoltageTolerance is a percentage, and a value of 0 or less means 25. With 1000 V
            // commanded and 25 %, readings from 750 to 1250 V pass.
            float tolerance = (HighVoltageTolerance > 0 ? HighVoltageTolerance : 25f) / 100f;
            bool ok = ReadHV(IsPractice, ref volts, ref microAmps, ref megOhms) &&
                      Math.Abs(volts - commandedVoltage) <= commandedVoltage * tolerance;
            // A failed read also counts as Bad, with status 0.
            DataQuality = (short)(ok ? eDataQuality.Good : eDataQuality.Bad);
            return Result(ok);
        }

        /// <summary>Leakage current (µA) and insulation resistance (MΩ) at the present output.</summary>
        public short ReadCurrent(ref short DataQuality, ref float RawDataCur, ref float RawDataRes, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            float volts = 0, microAmps = 0, megOhms = 0;
            bool ok = ReadHV(IsPractice, ref volts, ref microAmps, ref megOhms);
            DataQuality = (short)(ok ? eDataQuality.Good : eDataQuality.Bad);
            // On a failed read, the caller's raw values are left as they were.
            if (ok) { RawDataCur = microAmps; RawDataRes = megOhms; }
            return Result(ok);
        }

        /// <summary>Insulation resistance (MΩ) and the output voltage it was read at.</summary>
        public short ReadResistancePlus(ref ValueType DataQuality, ref ValueType RawData, ref ValueType OutputVoltage, string FilePath, [MarshalAs(UnmanagedType.U1)] bool IsPractice)
        {
            float volts = 0, microAmps = 0, megOhms = 0;
            bool ok = ReadHV(IsPractice, ref volts, ref microAmps, ref megOhms);
            // The ValueType parameters receive boxed values: a short for DataQuality, and floats
            // for the resistance and voltage.
            DataQuality = (short)(ok ? eDataQuality.Good : eDataQuality.Bad);
            if (ok) { RawData = megOhms; OutputVoltage = volts; }
            return Result(ok);
        }

        public short SupplyShort(ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // A practice short sets the remembered voltage to zero, so later practice readings
            // show 0 V.
            if (IsPractice) { m_PracticeVoltage = 0; return 1; }
            return Result(Connected() && c_MciCmd_RTG.ShortSupply(g_UsbHandle));
        }

        /// <summary>
        /// Discharges the winding until the voltage on it is below VoltageCheckLimit (25 V when not set), reading it
        /// every half second for at most maxDischargeTime seconds. 1 = de-energized; 0 = still charged (MessageText tells).
        /// </summary>
        public short DeEnergizedCheck(ref short CommPort, ref string FilePath, ref short maxDischargeTime, ref short DisChargeMode,
                                      ref string MLocName, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice,
                                      [MarshalAs(UnmanagedType.U1)] ref bool CloseOpenAISPort)
        {
            if (IsPractice) { m_PracticeVoltage = 0; return 1; }
            if (!Connected()) return 0;
            // A VoltageCheckLimit of 0 or less means 25 V.
            float limit = VoltageCheckLimit > 0 ? VoltageCheckLimit : 25f;
            const int step = 500;
            float volts = 0;
            if (TestLogOn) StartLogNode("DeEnergizedCheck");
            bool done = false;
            // elapsed counts 500 per pass, not wall time, so there are maxDischargeTime × 2 + 1
            // readings. For example, 10 s gives 21 readings and 0 gives one. A failed voltage read
            // ends the loop as not de-energized.
            for (int elapsed = 0; elapsed <= maxDischargeTime * 1000; elapsed += step)
            {
                if (!c_MciCmd_MCE.WindingVoltage(g_UsbHandle, ref volts)) break;
                if (TestLogOn) LogData("Voltage", volts.ToString("0.0", CultureInfo.InvariantCulture));
                if (volts < limit) { done = true; break; }
                // Each pass asks the supply to discharge with the step value and then pauses 50 ms
                // (step / 10) before the next reading.
                c_MciCmd_RTG.Discharge(g_UsbHandle, step);
                Thread.Sleep(step / 10);
            }
            if (TestLogOn) FinishLogNode("DeEnergizedCheck");
            // The message goes into MLocName and shows the last voltage read, rounded to whole
            // volts.
            if (!done)
                MLocName = MultiLang.Translate("The motor is not de-energized: ") + volts.ToString("0", CultureInfo.InvariantCulture) + " V";
            return Result(done);
        }
        #endregion

        #region MCE measurements
        /// <summary>Continuity of one lead: Good when its impedance is at most TestLimit.</summary>
        public short ContinuityCheck(short LeadNum, float TestLimit, ref ValueType TestValue, ref ValueType DataQuality, string FilePath,
                                     ref string MessageText, [MarshalAs(UnmanagedType.U1)] bool IsPractice)
        {
            // PracticeContinuityCheckImpedance is the reading in practice mode; otherwise the
            // tester's answer overwrites it.
            float ohms = PracticeContinuityCheckImpedance;
            if (!IsPractice && (!Connected() || !c_MciCmd_MCE.LeadImpedance(g_UsbHandle, LeadNum, ref ohms)))
            {
                MessageText = MultiLang.Translate("The tester did not answer the continuity check.");
                DataQuality = (short)eDataQuality.Bad;
                return 0;
            }
            TestValue = ohms;
            // The limit is inclusive. For example, with a limit of 2.0 Ω, a reading of 2.0 passes
            // and 2.1 fails.
            bool ok = ohms <= TestLimit;
            DataQuality = (short)(ok ? eDataQuality.Good : eDataQuality.Bad);
            if (!ok) MessageText = MultiLang.Translate("Lead ") + LeadNum + MultiLang.Translate(" has no continuity.");
            return Result(ok);
        }

        /// <summary>
        /// Lead check (CaptureMode: eLeadCheckMode Standard, First, Continued, Last): Good when the lead's impedance lies
        /// between MinimumLeadCheckImpedance and MaximumLeadCheckImpedance (no upper bound when that is 0).
        /// </summary>
        public short LeadCheck(short CaptureMode, ref short Lead, ref float TestValue, ref short DataQuality, ref string FilePath,
                               ref string MessageText, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // PracticeLeadCheckImpedance is the reading in practice mode.
            float ohms = PracticeLeadCheckImpedance;
            if (!IsPractice && (!Connected() || !c_MciCmd_MCE.LeadImpedance(g_UsbHandle, Lead, ref ohms)))
            {
                MessageText = MultiLang.Translate("The tester did not answer the lead check.");
                DataQuality = (short)eDataQuality.Bad;
                return 0;
            }
            TestValue = ohms;
            // With a minimum of 0.5 Ω and a maximum of 0, any reading of 0.5 Ω or more passes.
            // With a maximum of 5, only readings from 0.5 to 5 Ω pass.
            bool ok = ohms >= MinimumLeadCheckImpedance && (MaximumLeadCheckImpedance <= 0 || ohms <= MaximumLeadCheckImpedance);
            DataQuality = (short)(ok ? eDataQuality.Good : eDataQuality.Bad);
            if (!ok) MessageText = MultiLang.Translate("Check the connection of lead ") + Lead;
            // The log key joins the lead number and the mode's enum name, so lead 2 in a mode
            // named First is logged as LeadCheck2First.
            if (TestLogOn) LogData("LeadCheck" + Lead + ((eLeadCheckMode)CaptureMode), ohms.ToString("0.000", CultureInfo.InvariantCulture));
            return Result(ok);
        }

        /// <summary>
        /// Phase-to-phase resistance (Ω) of PhToPh (1 = T1-T2, 2 = T2-T3, 3 = T3-T1); ActualScale names the range it was
        /// read in and ScaleFactor converts ohms to that range.
        /// </summary>
        public short CaptureResPhToPh(short ResistanceMode, ref short PhToPh, ref float ScaleFactor, ref string InitialScale, ref string ActualScale,
                                      ref float TestValue, ref short DataQuality, ref string FilePath, ref string MessageText,
                                      [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // The practice reading is 1 Ω.
            float ohms = 1f;
            if (!IsPractice && (!Connected() || !c_MciCmd_MCE.Resistance(g_UsbHandle, PhToPh, ref ohms)))
            {
                MessageText = MultiLang.Translate("The tester did not answer the resistance reading.");
                DataQuality = (short)eDataQuality.Bad;
                return 0;
            }
            // InitialScale is filled from the incoming ActualScale only while it is still empty,
            // so it keeps the first range seen.
            if (string.IsNullOrEmpty(InitialScale)) InitialScale = ActualScale ?? "";
            // The range is chosen from the reading in ohms. For example, 0.25 Ω gives mOhm with
            // factor 1000 (250 mOhm), and 2500 Ω gives kOhm with factor 0.001 (2.5 kOhm).
            // TestValue itself stays in ohms.
            ActualScale = ohms < 1f ? "mOhm" : ohms < 1000f ? "Ohm" : "kOhm";
            ScaleFactor = ohms < 1f ? 1000f : ohms < 1000f ? 1f : 0.001f;
            TestValue = ohms;
            DataQuality = (short)eDataQuality.Good;
            // ResistanceMode is used only to name this log entry.
            if (TestLogOn) LogData("ResPhToPh" + PhToPh + ((eResistanceMode)ResistanceMode), ohms.ToString("0.0000", CultureInfo.InvariantCulture));
            return 1;
        }

        /// <summary>Phase-to-phase inductance (mH) at TestFreq Hz.</summary>
        public short CaptureIndPhToPh(ref float ResisVal, ref short PhToPh, ref short TestFreq, ref float TestValue, ref short DataQuality,
                                      ref string FilePath, ref string MessageText, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // The practice reading is 10 mH.
            float milliHenry = 10f;
            if (!IsPractice && (!Connected() || !c_MciCmd_MCE.Inductance(g_UsbHandle, PhToPh, TestFreq, ref milliHenry)))
            {
                MessageText = MultiLang.Translate("The tester did not answer the inductance reading.");
                DataQuality = (short)eDataQuality.Bad;
                return 0;
            }
            TestValue = milliHenry;
            DataQuality = (short)eDataQuality.Good;
            return 1;
        }

        /// <summary>Capacitance of a lead to ground (nF).</summary>
        public short CaptureCapToGND(ref short LeadNum, ref float CapValue, ref short DataQuality, ref string FilePath, ref string MessageText,
                                     [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // The practice reading is 20 nF.
            float nanoFarad = 20f;
            if (!IsPractice && (!Connected() || !c_MciCmd_MCE.CapacitanceToGround(g_UsbHandle, LeadNum, ref nanoFarad)))
            {
                MessageText = MultiLang.Translate("The tester did not answer the capacitance reading.");
                DataQuality = (short)eDataQuality.Bad;
                return 0;
            }
            CapValue = nanoFarad;
            DataQuality = (short)eDataQuality.Good;
            return 1;
        }
        #endregion

        #region Logging of results
        public short LogResistance(ref float Resistance, ref float AverageResistance, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            // Result logging runs whether or not TestLogOn is set and whether or not practice mode
            // is on. The status comes from FinishLogNode.
            StartLogNode("Resistance");
            LogData("Value", Resistance.ToString(CultureInfo.InvariantCulture));
            LogData("Average", AverageResistance.ToString(CultureInfo.InvariantCulture));
            return FinishLogNode("Resistance");
        }

        public short LogPI(ref float RawDataPI, ref float PolynomialPI, ref float MovingAveragePI, ref float PIndex, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return LogFour("PI", RawDataPI, PolynomialPI, MovingAveragePI, PIndex);
        }

        public short LogDA(ref float RawDataDA, ref float PolynomialDA, ref float MovingAverageDA, ref float DA, ref string FilePath, [MarshalAs(UnmanagedType.U1)] ref bool IsPractice)
        {
            return LogFour("DA", RawDataDA, PolynomialDA, MovingAverageDA, DA);
        }

        /// <summary>
        /// Writes one node with four children in a fixed order: Raw, Polynomial, MovingAverage and
        /// Index.
        /// </summary>
        private short LogFour(string node, float raw, float polynomial, float movingAverage, float index)
        {
            StartLogNode(node);
            LogData("Raw", raw.ToString(CultureInfo.InvariantCulture));
            LogData("Polynomial", polynomial.ToString(CultureInfo.InvariantCulture));
            LogData("MovingAverage", movingAverage.ToString(CultureInfo.InvariantCulture));
            LogData("Index", index.ToString(CultureInfo.InvariantCulture));
            return FinishLogNode(node);
        }
        #endregion

        #region Self tests (results in FilePath + TestName + ".xml")
        private static void WriteResult(string FilePath, string TestName, StringBuilder items, bool passed)
        {
            // FilePath is joined directly to the test name, so it must end with a separator to
            // name a folder. TestName also names the root element and is not escaped, so it must
            // be a valid XML name. An existing file is overwritten.
            File.WriteAllText(FilePath + TestName + ".xml",
                "<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n<" + TestName + ">\r\n" + items +
                "  <Result>" + (passed ? "Pass" : "Fail") + "</Result>\r\n</" + TestName + ">\r\n");
        }

        private static void Item(StringBuilder items, string name, string value, bool passed)
        {
            // Name and value are escaped for use inside XML attribute quotes.
            items.Append("  <Item Name=\"" + SecurityElement.Escape(name) + "\" Value=\"" + SecurityElement.Escape(value) +
                         "\" Result=\"" + (passed ? "Pass" : "Fail") + "\" />\r\n");
        }

        /// <summary>Resistance-to-ground self check: the supply is stepped to 500 V and 1000 V and must reach each within tolerance.</summary>
        public short RtgSelfTest(string FilePath, string TestName, ref string Message)
        {
            StringBuilder items = new StringBuilder();
            bool passed = Connected() && c_MciCmd_RTG.Open(g_UsbHandle);
            // The Open step is always the first item. If it fails, the voltage steps below are
            // skipped.
            Item(items, "Open", "", passed);
            foreach (short target in new short[] { 500, 1000 })
            {
                if (!passed) break;
                float volts = 0, microAmps = 0, megOhms = 0;
                // The tolerance is a fixed 5 %: 500 V must read 475 to 525 V, and 1000 V must read
                // 950 to 1050 V. A failure at 500 V stops the loop before 1000 V is tried.
                bool ok = c_MciCmd_RTG.SetVoltage(g_UsbHandle, target) && c_MciCmd_RTG.Read(g_UsbHandle, ref volts, ref microAmps, ref megOhms) &&
                          Math.Abs(volts - target) <= target * 0.05f;
                Item(items, target + " V", volts.ToString("0", CultureInfo.InvariantCulture) + " V, " +
                     megOhms.ToString("0", CultureInfo.InvariantCulture) + " MOhm", ok);
                passed &= ok;
            }
            // Whenever a handle exists, even after a failure, the supply is shorted and then
            // closed without leaving power on.
            if (g_UsbHandle != 0) { c_MciCmd_RTG.ShortSupply(g_UsbHandle); c_MciCmd_RTG.Close(g_UsbHandle, false); }
            WriteResult(FilePath, TestName, items, passed);
            // On success, Message is left as the caller passed it.
            if (!passed) Message = MultiLang.Translate("Resistance to ground self check failed.");
            return Result(passed);
        }

        /// <summary>Moves the lead switch through its six positions.</summary>
        public short SwitchMoveTest(string FilePath, string TestName, ref string Message)
        {
            StringBuilder items = new StringBuilder();
            bool passed = Connected();
            // The switch moves through positions 1 to 6 and stops at the first position that
            // fails.
            for (int position = 1; position <= 6 && passed; position++)
            {
                bool ok = c_MciCmd_Switch.Move(g_UsbHandle, position);
                Item(items, "Position " + position, "", ok);
                passed &= ok;
            }
            // It returns to position 0 only after all six moves succeeded.
            if (passed) c_MciCmd_Switch.Move(g_UsbHandle, 0);
            WriteResult(FilePath, TestName, items, passed);
            if (!passed) Message = MultiLang.Translate("Switch move test failed.");
            return Result(passed);
        }

        /// <summary>Powers the MCE module and checks the three leads as a standard lead check does.</summary>
        public short MCELeadCheck(string FilePath, string TestName, ref string Message)
        {
            StringBuilder items = new StringBuilder();
            short unit = 0;
            // Powers on with unit 0. The reported unit id becomes the value of the first item.
            bool passed = Connected() && c_MciCmd_MCE.PowerOn(g_UsbHandle, 0, ref unit);
            Item(items, "MCE Power On", unit.ToString(CultureInfo.InvariantCulture), passed);
            for (short lead = 1; lead <= 3 && passed; lead++)
            {
                float ohms = 0;
                // The impedance window is the same one LeadCheck uses.
                bool ok = c_MciCmd_MCE.LeadImpedance(g_UsbHandle, lead, ref ohms) && ohms >= MinimumLeadCheckImpedance &&
                          (MaximumLeadCheckImpedance <= 0 || ohms <= MaximumLeadCheckImpedance);
                Item(items, "Lead " + lead, ohms.ToString("0.000", CultureInfo.InvariantCulture), ok);
                passed &= ok;
            }
            // The module is powered off whenever a handle exists, whether or not the checks
            // passed.
            if (g_UsbHandle != 0) c_MciCmd_MCE.PowerOff(g_UsbHandle);
            WriteResult(FilePath, TestName, items, passed);
            if (!passed) Message = MultiLang.Translate("MCE lead check failed.");
            return Result(passed);
        }

        /// <summary>Writes the power module's battery gauge.</summary>
        public short PowerBatteryStatus(string FilePath, string TestName, ref string Message)
        {
            StringBuilder items = new StringBuilder();
            int percent = 0, temperature = 0, minutes = 0;
            float volts = 0, amps = 0;
            // One battery read feeds all five items, and they share its result. On failure, each
            // value is reported as zero.
            bool passed = Connected() && c_MciCmd_PowerMod.ReadBattery(g_UsbHandle, ref percent, ref temperature, ref minutes, ref volts, ref amps);
            Item(items, "PercentRemaining", percent.ToString(CultureInfo.InvariantCulture), passed);
            Item(items, "Temperature", temperature.ToString(CultureInfo.InvariantCulture), passed);
            Item(items, "TimeToEmpty", minutes.ToString(CultureInfo.InvariantCulture), passed);
            Item(items, "Voltage", volts.ToString(CultureInfo.InvariantCulture), passed);
            Item(items, "Current", amps.ToString(CultureInfo.InvariantCulture), passed);
            WriteResult(FilePath, TestName, items, passed);
            if (!passed) Message = MultiLang.Translate("The power module did not answer.");
            return Result(passed);
        }
        #endregion
    }
}
