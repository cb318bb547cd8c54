// Stand-in for the M-series modular tester on USB and the command classes of its native driver
// (libMcDriverStandardDotNet_2_4.DLL: CMciUsb, c_MciCmd_* per module). No hardware: a simulated tester that answers each
// command with values computed from what is asked and from its settings file McTesterStandIn.xml (beside this assembly,
// or the file named by the environment variable MCI_TESTER_STANDIN): serial number, unit id, battery state, and the
// motor it is connected to (winding resistance, inductance, insulation resistance, capacitance, residual voltage, line).
using System;
using System.Globalization;
using System.IO;
using System.Xml.Linq;

/// <summary>The simulated tester: its settings and its state between commands.</summary>
public static class SimulatedTester
{
    public static bool Connected;
    public static bool UsbOpen;
    public static uint Handle;
    public static string SerialNumber = "";
    public static short UnitID;
    public static long MTapSerialNumber;
    public static int BatteryPercent;
    public static int BatteryTemperature;
    public static int BatteryMinutesToEmpty;
    public static float BatteryVoltage;
    public static float BatteryCurrent;
    public static float WindingResistance;
    public static float WindingInductance;
    public static float InsulationResistance;
    public static float CapacitanceToGround;
    public static float LineVoltage;
    public static float LineCurrent;

    // State
    public static int Backlight = -1;
    public static bool ComboGreen, ComboRed;
    public static bool McePowered;
    public static short MceMaxVoltage;
    public static bool HvOpen;
    public static float HvSetVoltage;
    /// <summary>Voltage on the motor winding (HV output, or residual charge while discharging).</summary>
    public static float MotorVoltage;
    public static int SwitchPosition;

    private static bool s_Loaded;

    public static string SettingsFile()
    {
        string file = Environment.GetEnvironmentVariable("MCI_TESTER_STANDIN");
        if (!string.IsNullOrEmpty(file)) return file;
        return Path.Combine(Path.GetDirectoryName(typeof(SimulatedTester).Assembly.Location), "McTesterStandIn.xml");
    }

    /// <summary>Reads the settings file; a missing file is a tester that is not there.</summary>
    public static void LoadSettings()
    {
        string file = SettingsFile();
        if (!File.Exists(file)) { Connected = false; return; }
        XElement x = XElement.Load(file);
        Func<string, string> s = n => (string)x.Element(n) ?? "0";
        Func<string, float> f = n => float.Parse(s(n), CultureInfo.InvariantCulture);
        Connected = string.Equals(s("Connected"), "true", StringComparison.OrdinalIgnoreCase);
        SerialNumber = (string)x.Element("SerialNumber") ?? "";
        UnitID = short.Parse(s("UnitID"), CultureInfo.InvariantCulture);
        MTapSerialNumber = long.Parse(s("MTapSerialNumber"), CultureInfo.InvariantCulture);
        BatteryPercent = (int)f("BatteryPercent");
        BatteryTemperature = (int)f("BatteryTemperature");
        BatteryMinutesToEmpty = (int)f("BatteryMinutesToEmpty");
        BatteryVoltage = f("BatteryVoltage");
        BatteryCurrent = f("BatteryCurrent");
        WindingResistance = f("WindingResistance");
        WindingInductance = f("WindingInductance");
        InsulationResistance = f("InsulationResistance");
        CapacitanceToGround = f("CapacitanceToGround");
        if (!s_Loaded) MotorVoltage = f("ResidualVoltage");
        s_Loaded = true;
        LineVoltage = f("LineVoltage");
        LineCurrent = f("LineCurrent");
    }

    internal static bool Ready(uint handle)
    {
        return UsbOpen && Connected && handle == Handle && handle != 0;
    }
}

public partial struct CMciUsb
{
    /// <summary>Opens the USB connection to the tester (each command checks it again, so a tester unplugged in the
    /// settings stops answering): false with a message when no tester answers.</summary>
    public static bool Open(ref uint handle, ref string message)
    {
        if (DLLItf.gsFakeUsbBool && SimulatedTester.UsbOpen && DLLItf.gsFakeUsbHandle == SimulatedTester.Handle)
        {
            handle = SimulatedTester.Handle;
            return true;
        }
        SimulatedTester.LoadSettings();
        if (!SimulatedTester.Connected)
        {
            SimulatedTester.UsbOpen = false;
            handle = 0;
            message = "No M-series tester found on the USB.";
            return false;
        }
        SimulatedTester.UsbOpen = true;
        SimulatedTester.Handle = 0x4D43;
        handle = SimulatedTester.Handle;
        return true;
    }

    public static void Close(uint handle)
    {
        if (handle == SimulatedTester.Handle) SimulatedTester.UsbOpen = false;
    }
}

/// <summary>Identity commands every module answers.</summary>
public static class c_MciCmd_Module
{
    public static bool HardwareData(uint handle, eCmdModuleAddress address, ref string product, ref string serialNumber, ref ushort bcdVersion)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        product = address == eCmdModuleAddress.CMD_EMAX_MODULE_ADDR ? "EMax" : address == eCmdModuleAddress.CMD_MCE_MODULE_ADDR ? "MCE" : "MCEMax";
        serialNumber = SimulatedTester.SerialNumber;
        bcdVersion = 0x0204;
        return true;
    }

    public static bool FirmwareData(uint handle, eCmdModuleAddress address, ref ushort version, ref string moduleName, ref string date, ref string time)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        version = 0x0204;
        moduleName = address.ToString().Replace("CMD_", "").Replace("_MODULE_ADDR", "");
        date = "2014-06-02";
        time = "12:00:00";
        return true;
    }
}

/// <summary>Power module: backlights, battery fuel gauge, DC combo LEDs.</summary>
public static class c_MciCmd_PowerMod
{
    public enum eBacklightCmdFunction
    {
        ekMciCmdBacklightReadyForTest,
        ekMciCmdBacklightEmaxCurrent,
        ekMciCmdBacklightEmaxPower,
        ekMciCmdBacklightMCE,
        ekMciCmdBacklightMCEVoltage,
        ekMciCmdBacklightDeEnergize,
        ekMciCmdBacklightRTG,
        ekMciCmdBacklightRTGVoltage,
        ekMciCmdBacklightRTG_Discharge,
        ekMciCmdBacklightConnectWyeDelta,
        ekMciCmdBacklightDisconnectWyeDelta,
        ekMciCmdBacklightFuelGaugeTest,
        ekMciCmdBacklightPowerOn,
        ekMciCmdBacklightOff,
    }

    public static bool Backlight(uint handle, eBacklightCmdFunction function)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.Backlight = (int)function;
        return true;
    }

    public static bool ReadBattery(uint handle, ref int percent, ref int temperature, ref int minutesToEmpty, ref float volts, ref float amps)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        percent = SimulatedTester.BatteryPercent;
        temperature = SimulatedTester.BatteryTemperature;
        minutesToEmpty = SimulatedTester.BatteryMinutesToEmpty;
        volts = SimulatedTester.BatteryVoltage;
        amps = SimulatedTester.BatteryCurrent;
        return true;
    }

    public static bool ComboLed(uint handle, bool green, bool on)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        if (green) SimulatedTester.ComboGreen = on; else SimulatedTester.ComboRed = on;
        return true;
    }
}

public static class c_MciCmd_KeyPad
{
    public static unsafe bool BacklightSetBrightnessPercent(CMciBase* data, int percent, int number)
    {
        return SimulatedTester.UsbOpen;
    }
}

/// <summary>EMax module: the 16-bit ADC capture of voltage and current channels.</summary>
public static class c_MciCmd_EMax
{
    public enum eModeBits { AC_ADC_WYE = 1, AC_ADC_PART_WYE = 2 }

    /// <summary>ADC counts per volt and per ampere of the simulated front end.</summary>
    public const float CountsPerVolt = 20f;
    public const float CountsPerAmp = 400f;

    /// <summary>The EMax module's calibration: counts a volt of each voltage channel and counts an ampere of each current
    /// channel (with a probe of output 1), as Capture fills its samples.</summary>
    public static bool ReadCalibration(uint handle, float[] countsPerVolt, float[] countsPerAmp)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        for (int c = 0; c < 3; c++)
        {
            countsPerVolt[c] = CountsPerVolt / 10f;
            countsPerAmp[c] = CountsPerAmp / 10f;
        }
        return true;
    }

    /// <summary>Serial number of the MTAP (voltage tap) on the EMax module, 0 when none is fitted.</summary>
    public static bool MTapSerialNumber(uint handle, ref long serial)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        serial = SimulatedTester.MTapSerialNumber;
        return true;
    }

    /// <summary>Fills data with numSamples interleaved samples of the given channels (V1,C1,V2,C2,V3,C3 for power,
    /// C1,C2,C3 for current): three-phase sines at lineFreq sampled at sampFreq; dc gives constant values.</summary>
    public static bool Capture(uint handle, int numSamples, bool voltageAndCurrent, float sampFreq, int lineFreq, bool dc, short[] data)
    {
        if (!SimulatedTester.Ready(handle) || sampFreq <= 0) return false;
        int channels = voltageAndCurrent ? 6 : 3;
        double vPeak = SimulatedTester.LineVoltage / Math.Sqrt(3) * Math.Sqrt(2) * CountsPerVolt / 10;
        double iPeak = SimulatedTester.LineCurrent * Math.Sqrt(2) * CountsPerAmp / 10;
        for (int n = 0; n < numSamples; n++)
        {
            double t = n / (double)sampFreq;
            for (int c = 0; c < channels; c++)
            {
                int phase = voltageAndCurrent ? c / 2 : c;
                bool isVoltage = voltageAndCurrent && c % 2 == 0;
                double peak = isVoltage ? vPeak : iPeak;
                double angle = 2 * Math.PI * lineFreq * t - phase * 2 * Math.PI / 3 - (isVoltage ? 0 : Math.PI / 6);
                double v = dc ? peak / Math.Sqrt(2) : peak * Math.Sin(angle);
                data[n * channels + c] = (short)Math.Round(Math.Max(short.MinValue, Math.Min(short.MaxValue, v)));
            }
        }
        return true;
    }
}

/// <summary>MCE module: power, unit id, and the low-voltage measurements of the motor.</summary>
public static class c_MciCmd_MCE
{
    public static bool PowerOn(uint handle, short maxVoltage, ref short unitID)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.McePowered = true;
        SimulatedTester.MceMaxVoltage = maxVoltage;
        unitID = SimulatedTester.UnitID;
        return true;
    }

    public static bool PowerOff(uint handle)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.McePowered = false;
        return true;
    }

    public static bool ReadUnitID(uint handle, ref long unitID)
    {
        if (!SimulatedTester.Ready(handle) || !SimulatedTester.McePowered) return false;
        unitID = SimulatedTester.UnitID;
        return true;
    }

    /// <summary>Impedance of test lead 1..3 through the winding to the other leads, and of the ground lead 4.</summary>
    public static bool LeadImpedance(uint handle, short lead, ref float ohms)
    {
        if (!SimulatedTester.Ready(handle) || !SimulatedTester.McePowered || lead < 1 || lead > 4) return false;
        ohms = SimulatedTester.WindingResistance / 2f + 0.05f * lead;
        return true;
    }

    /// <summary>Phase-to-phase resistance (1 = T1-T2, 2 = T2-T3, 3 = T3-T1), slightly unbalanced by phase.</summary>
    public static bool Resistance(uint handle, short phToPh, ref float ohms)
    {
        if (!SimulatedTester.Ready(handle) || !SimulatedTester.McePowered) return false;
        ohms = SimulatedTester.WindingResistance * (1f + 0.004f * (phToPh - 1));
        return true;
    }

    /// <summary>Phase-to-phase inductance in mH at the test frequency; the winding's reactance drops a little with frequency.</summary>
    public static bool Inductance(uint handle, short phToPh, short testFreq, ref float milliHenry)
    {
        if (!SimulatedTester.Ready(handle) || !SimulatedTester.McePowered || testFreq <= 0) return false;
        milliHenry = SimulatedTester.WindingInductance * (1f + 0.006f * (phToPh - 1)) * (float)Math.Pow(100.0 / testFreq, 0.05);
        return true;
    }

    /// <summary>Capacitance of lead 1..3 to ground in nF.</summary>
    public static bool CapacitanceToGround(uint handle, short lead, ref float nanoFarad)
    {
        if (!SimulatedTester.Ready(handle) || !SimulatedTester.McePowered) return false;
        nanoFarad = SimulatedTester.CapacitanceToGround;
        return true;
    }

    /// <summary>Voltage present on the winding (de-energized check).</summary>
    public static bool WindingVoltage(uint handle, ref float volts)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        volts = SimulatedTester.MotorVoltage;
        return true;
    }
}

/// <summary>RTG module: the high-voltage supply for resistance to ground, PI and step voltage.</summary>
public static class c_MciCmd_RTG
{
    public static bool Open(uint handle)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.HvOpen = true;
        return true;
    }

    public static bool Close(uint handle, bool leavePowerOn)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.HvOpen = leavePowerOn;
        if (!leavePowerOn) SimulatedTester.HvSetVoltage = 0;
        return true;
    }

    /// <summary>Sets the output; the supply reaches it at once, up to the limit set at MCE power-on (5000 V without one).</summary>
    public static bool SetVoltage(uint handle, float volts)
    {
        if (!SimulatedTester.Ready(handle) || !SimulatedTester.HvOpen || volts < 0) return false;
        float limit = 5000f;
        if (volts > limit) return false;
        SimulatedTester.HvSetVoltage = volts;
        SimulatedTester.MotorVoltage = volts;
        return true;
    }

    /// <summary>Output voltage, leakage current (µA = V / MΩ) and insulation resistance (MΩ).</summary>
    public static bool Read(uint handle, ref float volts, ref float microAmps, ref float megOhms)
    {
        if (!SimulatedTester.Ready(handle) || !SimulatedTester.HvOpen) return false;
        volts = SimulatedTester.MotorVoltage;
        megOhms = SimulatedTester.InsulationResistance;
        microAmps = megOhms > 0 ? volts / megOhms : 0;
        return true;
    }

    /// <summary>Drops the output and shorts the winding through the discharge resistor for the given time:
    /// the voltage decays with the winding's RC time constant (discharge resistor 1 MΩ).</summary>
    public static bool Discharge(uint handle, int milliseconds)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.HvSetVoltage = 0;
        double tau = 1e6 * SimulatedTester.CapacitanceToGround * 1e-9 * 1000; // ms
        SimulatedTester.MotorVoltage = (float)(SimulatedTester.MotorVoltage * Math.Exp(-milliseconds / Math.Max(tau, 1)));
        if (SimulatedTester.MotorVoltage < 0.5f) SimulatedTester.MotorVoltage = 0;
        return true;
    }

    public static bool ShortSupply(uint handle)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.HvSetVoltage = 0;
        SimulatedTester.MotorVoltage = 0;
        return true;
    }
}

/// <summary>Switch module: moves the lead switch matrix.</summary>
public static class c_MciCmd_Switch
{
    public static bool Move(uint handle, int position)
    {
        if (!SimulatedTester.Ready(handle)) return false;
        SimulatedTester.SwitchPosition = position;
        return true;
    }
}
