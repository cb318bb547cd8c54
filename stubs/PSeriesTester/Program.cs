// Stand-in for the P-series MCE tester (the older MCEmax) on its RS-232 link. It makes a pseudo-terminal pair, links the
// program side under the name given (the port the MCE run opens, see MCERun's setting SerialPortName) and answers, line
// by line, the exchange the MCE run (029 ModMCERun / ModLowLevel) sends:
//   data port:  POWER ON <max V> -> OK;<unit id>   UNITID? -> OK;<unit id>   LEAD <n> -> OK;<ohm>   RES <pair> -> OK;<ohm>
//               IND <pair>,<Hz> -> OK;<mH>   CAP <lead> -> OK;<nF>   COMBO ... / SETUPBAR / SHORT -> OK   CHECKBAR -> OK;1,<ohm>
//   HV supply:  REMOTE, START, STOP, FUNCTION <code> -> OK   BEEP, DOWN -> (no answer)   UISO <V> -> OK or FAIL;10,0 above
//               the supply's maximum   STATUS? -> STATUS;<insulation ohm>, <volts on the winding>
//               CALIBRATE 6,x,x,1 -> CALIBRATE;6,0,0,<counts of the volts on the winding>
// Commands it does not know answer FAIL;1,0. The winding follows the supply while its output is on (after START) and
// discharges with the set time constant once it is off (STOP, DOWN, SHORT). Settings: PSeriesTester.xml beside it.
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace PSeriesTester
{
    internal static class Native
    {
        [DllImport("libc", SetLastError = true)] public static extern int posix_openpt(int flags);
        [DllImport("libc", SetLastError = true)] public static extern int grantpt(int fd);
        [DllImport("libc", SetLastError = true)] public static extern int unlockpt(int fd);
        [DllImport("libc", SetLastError = true)] public static extern IntPtr ptsname(int fd);
        [DllImport("libc", SetLastError = true)] public static extern int open(string path, int flags);
        [DllImport("libc", SetLastError = true)] public static extern IntPtr read(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc", SetLastError = true)] public static extern IntPtr write(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc", SetLastError = true)] public static extern int tcgetattr(int fd, byte[] termios);
        [DllImport("libc", SetLastError = true)] public static extern void cfmakeraw(byte[] termios);
        [DllImport("libc", SetLastError = true)] public static extern int tcsetattr(int fd, int when, byte[] termios);
        [DllImport("libc", SetLastError = true)] public static extern int symlink(string target, string link);
        public const int O_RDWR = 2, O_NOCTTY = 0x100;
    }

    internal sealed class Tester
    {
        readonly XElement _settings;
        readonly double _maximumVoltage;
        double _setVoltage;
        bool _outputOn;
        double _windingVoltage;
        DateTime _since = DateTime.UtcNow;

        public Tester(XElement settings)
        {
            _settings = settings;
            _maximumVoltage = Value("MaximumVoltage");
            _windingVoltage = Value("ResidualVoltage");
        }

        double Value(string name) => double.Parse((string)_settings.Element(name), CultureInfo.InvariantCulture);

        static string F(double value) => value.ToString("0.####", CultureInfo.InvariantCulture);

        /// <summary>Volts on the winding now: the set output while the supply is on, else the charge decaying since it went off.</summary>
        double WindingVoltage()
        {
            if (_outputOn) return _windingVoltage = _setVoltage;
            double seconds = (DateTime.UtcNow - _since).TotalSeconds;
            double volts = _windingVoltage * Math.Exp(-seconds / Value("DischargeTimeConstant"));
            return volts < 0.5 ? 0 : volts;
        }

        void OutputOff()
        {
            _windingVoltage = WindingVoltage();
            _outputOn = false;
            _since = DateTime.UtcNow;
        }

        /// <summary>The answer line to one command, null for commands the tester does not answer.</summary>
        public string Answer(string line)
        {
            string[] words = line.Trim().Split(new[] { ' ' }, 2, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0) return null;
            string command = words[0].ToUpperInvariant();
            string argument = words.Length > 1 ? words[1].Trim() : "";
            string[] args = argument.Split(',');
            switch (command)
            {
                case "POWER": return "OK;" + F(Value("UnitID"));
                case "UNITID?": return "OK;" + F(Value("UnitID"));
                case "LEAD": return "OK;" + F(Value("LeadImpedance") + 0.01 * int.Parse(args[0], CultureInfo.InvariantCulture));
                case "RES": return "OK;" + F(Value("WindingResistance") * (1 + 0.004 * (int.Parse(args[0], CultureInfo.InvariantCulture) - 1)));
                case "IND":
                    double hz = double.Parse(args[1], CultureInfo.InvariantCulture);
                    return "OK;" + F(Value("WindingInductance") * (1 + 0.006 * (int.Parse(args[0], CultureInfo.InvariantCulture) - 1)) * Math.Pow(100 / hz, 0.05));
                case "CAP": return "OK;" + F(Value("CapacitanceToGround"));
                case "CHECKBAR": return "OK;1," + F(Value("LeadImpedance"));
                case "COMBO": case "SETUPBAR": case "REMOTE": case "FUNCTION": return "OK";
                case "SHORT": OutputOff(); _windingVoltage = 0; return "OK";
                case "BEEP": return null;
                case "DOWN": OutputOff(); return null;
                case "STOP": OutputOff(); return "OK";
                case "START": _outputOn = true; return "OK";
                case "UISO":
                    double volts = double.Parse(argument, CultureInfo.InvariantCulture);
                    if (volts < 0 || volts > _maximumVoltage) return "FAIL;10,0";
                    _setVoltage = volts;
                    return "OK";
                case "STATUS?":
                    return "STATUS;" + Value("InsulationResistance").ToString("000000000000000", CultureInfo.InvariantCulture) + ", " +
                           WindingVoltage().ToString("0000000000.0", CultureInfo.InvariantCulture);
                case "CALIBRATE":
                    double counts = WindingVoltage() * 100000.0 * 53687100.0 / 110225000.0;
                    return "CALIBRATE;6,0,0," + Math.Round(counts).ToString(CultureInfo.InvariantCulture);
                default: return "FAIL;1,0";
            }
        }
    }

    internal static class Program
    {
        static int Main(string[] args)
        {
            string link = args.Length > 0 ? args[0] : "/tmp/PSeriesTester/COM1";
            string settingsFile = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PSeriesTester.xml");
            Tester tester = new Tester(XElement.Load(settingsFile));

            int master = Native.posix_openpt(Native.O_RDWR | Native.O_NOCTTY);
            if (master < 0 || Native.grantpt(master) != 0 || Native.unlockpt(master) != 0)
            {
                Console.Error.WriteLine("No pseudo-terminal: error " + Marshal.GetLastWin32Error());
                return 1;
            }
            string slave = Marshal.PtrToStringAnsi(Native.ptsname(master));
            // The tester keeps its own side open in raw mode, so the line neither echoes nor hangs up between sessions.
            int slaveFd = Native.open(slave, Native.O_RDWR | Native.O_NOCTTY);
            byte[] termios = new byte[256];
            Native.tcgetattr(slaveFd, termios);
            Native.cfmakeraw(termios);
            Native.tcsetattr(slaveFd, 0, termios);

            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(link)));
            try { File.Delete(link); } catch (IOException) { }
            if (Native.symlink(slave, link) != 0)
            {
                Console.Error.WriteLine("Cannot link " + link + ": error " + Marshal.GetLastWin32Error());
                return 1;
            }
            Console.WriteLine("P-series tester on " + link + " (" + slave + ")");

            StringBuilder line = new StringBuilder();
            byte[] buffer = new byte[256];
            while (true)
            {
                long count = (long)Native.read(master, buffer, (IntPtr)buffer.Length);
                if (count <= 0) { Thread.Sleep(50); continue; }
                for (int i = 0; i < count; i++)
                {
                    char c = (char)buffer[i];
                    if (c == '\n')
                    {
                        string command = line.ToString().TrimEnd('\r');
                        line.Clear();
                        string answer = tester.Answer(command);
                        Console.WriteLine("> " + command + (answer != null ? "  < " + answer : ""));
                        if (answer != null)
                        {
                            byte[] reply = Encoding.ASCII.GetBytes(answer + "\r\n");
                            Native.write(master, reply, (IntPtr)reply.Length);
                        }
                    }
                    else line.Append(c);
                }
            }
        }
    }
}
