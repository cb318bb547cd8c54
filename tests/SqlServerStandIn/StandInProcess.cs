using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    /// <summary>Starts a stand-in server (a dotnet program under out/) on a free port of 127.0.0.1 and stops it: shared by the fixtures of the SQL Server and update-server stand-ins.</summary>
    public static class StandInProcess
    {
        /// <summary>The folder of MCEGold.sln above the test's own folder.</summary>
        public static string FindRoot()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null && !File.Exists(Path.Combine(dir.FullName, "MCEGold.sln"))) dir = dir.Parent;
            if (dir == null) throw new InvalidOperationException("MCEGold.sln not found above " + AppDomain.CurrentDomain.BaseDirectory);
            return dir.FullName;
        }

        /// <summary>Runs dll with "--port N" and the arguments, and returns once the port takes a connection.</summary>
        public static Process Start(string name, string dll, string arguments, out int port)
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            Process process = Process.Start(new ProcessStartInfo("dotnet", "\"" + dll + "\" --port " + port + " " + arguments)
            {
                UseShellExecute = false,
                // Its output is not taken: an unread pipe that fills would stop the stand-in.
            });
            for (int i = 0; i < 150; i++)
            {
                try
                {
                    using (var c = new TcpClient()) { c.Connect(IPAddress.Loopback, port); return process; }
                }
                catch (SocketException) { Thread.Sleep(200); }
            }
            throw new InvalidOperationException("The " + name + " stand-in did not start on port " + port);
        }

        /// <summary>Ends the stand-in and removes its data folder.</summary>
        public static void Stop(Process process, string data)
        {
            try { if (!process.HasExited) process.Kill(); process.WaitForExit(5000); } catch (InvalidOperationException) { }
            try { Directory.Delete(data, true); } catch (IOException) { }
        }
    }
}
