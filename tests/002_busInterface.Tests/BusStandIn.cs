using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using SqlServerStandIn;

namespace busInterface.Tests
{
    /// <summary>
    /// The Service Bus stand-in (out/ServiceBus) on 127.0.0.1 (AMQP 5671, management 443: the ports the real client
    /// uses), with its certificate trusted by Mono (cert-sync --user), and the bus component loaded from the program
    /// folder as the main program loads it (registry row "AzureBus": busInterface.dll, class busInterface.bus).
    /// </summary>
    public sealed class BusStandIn : IDisposable
    {
        public static readonly string ProgramFolder = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "install", "UI"));

        public const string ReceiverTopic = "eac-to-mcegold";
        public const string SenderTopic = "mcegold-to-eac";
        public const string Address = "Endpoint=sb://127.0.0.1/;SharedAccessKeyName=RootManageSharedAccessKey;SharedAccessKey=c3RhbmQtaW4ta2V5";

        private readonly Process _process;

        public BusStandIn()
        {
            string folder = Path.Combine(StandInProcess.FindRoot(), "out", "ServiceBus");
            _process = Process.Start(new ProcessStartInfo("dotnet", "\"" + Path.Combine(folder, "ServiceBus.dll") + "\"") { UseShellExecute = false });
            for (int i = 0; ; i++)
            {
                try
                {
                    using (var c = new TcpClient()) { c.Connect(IPAddress.Loopback, 443); break; }
                }
                catch (SocketException) when (i < 150) { Thread.Sleep(200); }
            }
            Trust(Path.Combine(folder, "ServiceBus.pem"));
        }

        /// <summary>
        /// Mono trusts the stand-in's certificate (cert-sync --user). Its BTLS store keeps a certificate under a file named
        /// by its subject: where another certificate for 127.0.0.1 was trusted before (an earlier clone's stand-in),
        /// cert-sync writes the new one under that name and then removes "the old one", the same file, which leaves the
        /// certificate untrusted; a second run finds none and adds it (and changes nothing where the first one held).
        /// </summary>
        public static void Trust(string pem)
        {
            for (int run = 0; run < 2; run++)
            {
                using (var sync = Process.Start(new ProcessStartInfo("cert-sync", "--user \"" + pem + "\"") { UseShellExecute = false, RedirectStandardOutput = true }))
                {
                    sync.StandardOutput.ReadToEnd();
                    sync.WaitForExit();
                }
            }
        }

        /// <summary>A new instance of the component (its clients and parent list are static, shared by all).</summary>
        public static dynamic NewBus()
        {
            return Assembly.LoadFrom(Path.Combine(ProgramFolder, "busInterface.dll")).CreateInstance("busInterface.bus");
        }

        public void Dispose()
        {
            try { if (!_process.HasExited) _process.Kill(); _process.WaitForExit(5000); } catch (InvalidOperationException) { }
        }
    }
}
