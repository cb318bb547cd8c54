// Stand-in for the native part of the M-series tester driver (libMcDriverStandardDotNet_2_4.DLL, C++/CLI):
// the data blocks, the std::string layouts and the globals that the CalreLin driver (030) points into.
// Plain unmanaged structs in memory of this process; the tester they talk to is the simulation in SimulatedTester.cs.
using System;
using System.Runtime.InteropServices;
using System.Text;

namespace std
{
    /// <summary>std::string as laid out by the 32-bit native library: 16-byte inline buffer, size at 16, capacity at 20.
    /// The stand-in keeps every text inline (capacity 15), so readers never follow a pointer.</summary>
    [StructLayout(LayoutKind.Sequential, Size = 24)]
    public unsafe struct at
    {
        private fixed sbyte _Buf[16];
        private int _Size;
        private int _Res;

        public void assign(string text)
        {
            byte[] bytes = Encoding.Default.GetBytes(text ?? "");
            int n = Math.Min(bytes.Length, 15);
            fixed (sbyte* p = _Buf)
            {
                for (int i = 0; i < 16; i++) p[i] = i < n ? (sbyte)bytes[i] : (sbyte)0;
            }
            _Size = n;
            _Res = 15;
        }

        public sbyte* c_str()
        {
            fixed (sbyte* p = _Buf) return p;
        }
    }

    /// <summary>std::wstring as laid out by the 32-bit native library: inline buffer of 8 wide characters, capacity 7.</summary>
    [StructLayout(LayoutKind.Sequential, Size = 24)]
    public unsafe struct ar
    {
        private fixed char _Buf[8];
        private int _Size;
        private int _Res;

        public void assign(string text)
        {
            string t = text ?? "";
            int n = Math.Min(t.Length, 7);
            fixed (char* p = _Buf)
            {
                for (int i = 0; i < 8; i++) p[i] = i < n ? t[i] : '\0';
            }
            _Size = n;
            _Res = 7;
        }

        public char* c_str()
        {
            fixed (char* p = _Buf) return p;
        }
    }
}

/// <summary>Base of every native data block.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct CMciData
{
    public enum eEnvironment { PRODUCTION, TESTER, MTAP }
    public int Cancelled;
    public int MCIThreadCancelled;
    public eEnvironment Environment;
}

public struct CMciBase { public CMciData Data; }

/// <summary>A range of ADC samples being captured.</summary>
public struct CMciAdcRange
{
    public int m_Start;
    public int m_End;
    public int m_Count;
    public int Start() { return m_Start; }
    public int End() { return m_End; }
    public int SampleCount() { return m_Count; }
}

/// <summary>On-line (EMax / power) capture block; begins with the CMciData layout.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct CMciDataOnLine
{
    public int Cancelled;
    public int MCIThreadCancelled;
    public CMciData.eEnvironment Environment;
    public CMciAdcRange m_Total;
    public std.at m_ChannelCaptName;

    public CMciAdcRange TotalCaptureEMaxADC() { return m_Total; }
    public std.at RadioButtonChannelCaptName() { return m_ChannelCaptName; }
    public int SampleCount() { return m_Total.m_Count; }
    public void CancelCapture(bool cancel) { Cancelled = cancel ? 1 : 0; }
}

/// <summary>Triggered (spike) capture block.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct CMciDataOnLineTrigger
{
    public int Cancelled;
    public int MCIThreadCancelled;
    public CMciData.eEnvironment Environment;
    public CMciAdcRange m_Adc;
    public int m_SpikeType;
    public int m_ChannelIndex;
    public int m_CaptureNow;

    public int SpikeType() { return m_SpikeType; }
    public CMciAdcRange EMaxADC() { return m_Adc; }
    public int ChannelIndexNum() { return m_ChannelIndex; }
    public void CaptureDataNow(bool now) { m_CaptureNow = now ? 1 : 0; }
    public void CancelCapture(bool cancel) { Cancelled = cancel ? 1 : 0; }
}

/// <summary>Off-line (MCE / RTG / HV) settings block: a raw block whose fields the driver reads at fixed offsets.</summary>
[StructLayout(LayoutKind.Sequential)]
public unsafe struct CMciDataOffLine
{
    public const int BlockSize = 25000;
    public fixed byte m_Block[BlockSize];
}

/// <summary>Discharge voltage monitor shared with the voltage monitor form.</summary>
[StructLayout(LayoutKind.Sequential)]
public struct CMciVoltageMonitor
{
    public int m_DischargeStartTime;
    public std.at m_Message;
    public bool m_ManualMode;
    public float m_Voltage;
    public float m_ACVoltage;
    public float m_DCVoltage;
    public float m_MinimumVoltage;
    public float m_MaximumVoltage;
    /// <summary>Set when the discharge activity has finished (the monitor form closes).</summary>
    public bool m_Finished;
    /// <summary>Operator's answer: 1 = continue, 2 = cancel.</summary>
    public int m_OperatorAnswer;
}

public struct CMciActOffLine { public CMciData Data; }
public struct CMciLog { public int m_Open; }
public struct CMciPrdMCEMax { public int m_Practice; }
public partial struct CMciUsb { public uint m_Handle; }

/// <summary>Module addresses on the tester's internal bus.</summary>
public enum eCmdModuleAddress : short
{
    CMD_EMAX_MODULE_ADDR = 32,
    CMD_BAT_MODULE_ADDR = 34,
    CMD_MCE_MODULE_ADDR = 36,
    CMD_RTG_MODULE_ADDR = 38,
    CMD_SWITCH_MODULE_ADDR = 40,
}

/// <summary>Native globals of the driver.</summary>
public static unsafe class Module1
{
    public const float VOLTAGE_SCALE_FACTOR = 1.0f;
    public const float MTAP_VOLTAGE_SCALE_FACTOR = 100.0f;
    public static bool DC_OFFSET_FIX_Active;
    public static CMciDataOnLine* _pDataOnLine;

    public static uint GetTickCount() { return (uint)System.Environment.TickCount; }

    /// <summary>Allocates a zeroed native block of type T (the driver's "new").</summary>
    public static T* New<T>() where T : unmanaged
    {
        IntPtr p = Marshal.AllocHGlobal(sizeof(T));
        byte* b = (byte*)p;
        for (int i = 0; i < sizeof(T); i++) b[i] = 0;
        return (T*)p;
    }
}

/// <summary>Globals the driver reads to share a USB connection opened by another program.</summary>
public static class DLLItf
{
    public static bool gsFakeUsbBool;
    public static uint gsFakeUsbHandle;
}
