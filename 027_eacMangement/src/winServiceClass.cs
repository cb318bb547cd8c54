/*
 * Controls one Windows service by the name it is given. Each instance call looks the service up
 * again with find, then reads, starts or stops it and waits up to the caller's timeout. Static
 * helpers do the rest: install or uninstall a service program through the .NET installer helper,
 * read its program path from the registry, and set its start mode by running sc. Errors are caught
 * inside every call. Control calls return quietly, the status query answers false, and install and
 * uninstall pass the error text back through msg. The stored service name is the only state.
 */
using System;
using System.Configuration.Install;
using System.Diagnostics;
using System.Linq;
using System.ServiceProcess;

namespace eacMangement
{
    /// <summary>
    /// setWinServiceStartMode turns these values into sc start modes: automatic becomes auto,
    /// manual becomes demand, and disabled stays disabled.
    /// </summary>
    public enum startupType
    {
        automatic,
        manual,
        disabled
    }

    /// <summary>
    /// Control of a Windows service (the "EAC Service"). Where the service is not there (or there are no Windows
    /// services, as under Mono) it is not registered and not started, and the commands do nothing.
    /// </summary>
    public class winServiceClass
    {
        private readonly string _serviceName;

        public winServiceClass(string serviceName)
        {
            _serviceName = serviceName;
        }

        /// <summary>
        /// The name match ignores case. Any error while listing the services, such as a platform
        /// with no service manager, gives null, and every caller treats null as "not installed".
        /// </summary>
        private static ServiceController find(string name)
        {
            try
            {
                return ServiceController.GetServices().FirstOrDefault(s => s.ServiceName.Equals(name, StringComparison.OrdinalIgnoreCase));
            }
            catch (Exception)
            {
                return null;
            }
        }

        public bool isServiceStarted()
        {
            var service = find(_serviceName);
            // Reading Status asks the service manager and can throw, so it stays inside the try. A
            // missing service short-circuits to false before Status is touched.
            try
            {
                return service != null && service.Status == ServiceControllerStatus.Running;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public void StartService(int timeoutMs)
        {
            var service = find(_serviceName);
            try
            {
                // Nothing is sent when the service is missing or already running. A timeout in
                // WaitForStatus throws and is caught below, so the caller cannot tell a slow start
                // from a finished one.
                if (service == null || service.Status == ServiceControllerStatus.Running) return;
                service.Start();
                service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromMilliseconds(timeoutMs));
            }
            catch (Exception)
            {
            }
        }

        public void StopService(int timeoutMs)
        {
            var service = find(_serviceName);
            try
            {
                // The stop mirrors StartService: a missing or already stopped service is left
                // alone, and a timeout is swallowed.
                if (service == null || service.Status == ServiceControllerStatus.Stopped) return;
                service.Stop();
                service.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromMilliseconds(timeoutMs));
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// The start is tried whether or not the stop finished in time. Each step waits up to
        /// timeoutMs, so the whole call can take about twice that.
        /// </summary>
        public void RestartService(int timeoutMs)
        {
            StopService(timeoutMs);
            StartService(timeoutMs);
        }

        /// <summary>Whether the service is installed; path gets its program's path (from the registry) when known.</summary>
        public static bool isServiceRegistered(string name, ref string path)
        {
            var service = find(name);
            if (service == null) return false;
            try
            {
                // The key is opened under the name the service manager reports, not the caller's
                // spelling, which find matched without regard to case.
                using (var key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(@"SYSTEM\CurrentControlSet\Services\" + service.ServiceName))
                {
                    // Quotes at both ends of ImagePath are trimmed. When the key or the value is
                    // absent, path keeps the caller's value.
                    path = key?.GetValue("ImagePath")?.ToString().Trim('"') ?? path;
                }
            }
            catch (Exception)
            {
            }
            // True whenever find located the service, even if the registry read failed.
            return true;
        }

        public static bool registerWinService(string exePath, string[] args, ref string msg)
        {
            try
            {
                // The caller's options come first and the program path last. A null args gives
                // just the path.
                ManagedInstallerClass.InstallHelper((args ?? new string[0]).Concat(new[] { exePath }).ToArray());
                msg = "Service registered";
                return true;
            }
            catch (Exception ex)
            {
                // The installer helper wraps the real failure, so the inner exception's message is
                // preferred when there is one.
                msg = ex.InnerException?.Message ?? ex.Message;
                return false;
            }
        }

        public static bool unRegisterWinService(string exePath, ref string msg)
        {
            try
            {
                // /u makes the installer helper uninstall the services in the program.
                ManagedInstallerClass.InstallHelper(new[] { "/u", exePath });
                msg = "Service unregistered";
                return true;
            }
            catch (Exception ex)
            {
                msg = ex.InnerException?.Message ?? ex.Message;
                return false;
            }
        }

        /// <summary>Sets the start mode with the system's service tool (sc config).</summary>
        public static void setWinServiceStartMode(string name, startupType mode)
        {
            // Any value other than automatic or manual falls through to disabled.
            string start = mode == startupType.automatic ? "auto" : mode == startupType.manual ? "demand" : "disabled";
            try
            {
                // sc's syntax needs the space after "start=". The quotes keep a service name with
                // spaces as one argument.
                using (var process = Process.Start(new ProcessStartInfo("sc", "config \"" + name + "\" start= " + start) { UseShellExecute = false, CreateNoWindow = true }))
                {
                    // The wait is at most ten seconds, and sc's exit code is not read.
                    process?.WaitForExit(10000);
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
