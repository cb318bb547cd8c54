using System;
using System.IO;
using System.Web.Http;

namespace ProcessLayerAPI.Controllers
{
    public partial class MobileController : ApiController
    {
        /// <summary>The server's version: this assembly's version (major.minor.build).</summary>
        private static string ResolveServerVersion()
        {
            return typeof(MobileController).Assembly.GetName().Version.ToString(3);
        }

        /// <summary>
        /// Appends a time-stamped line to the mobile controller's log (logFilePath), one writer at a time; past
        /// LogMaxBytes the log starts again. A log that cannot be written is skipped.
        /// </summary>
        private void LogToFile(string message)
        {
            try
            {
                lock (_logLock)
                {
                    FileInfo log = new FileInfo(logFilePath);
                    if (log.Exists && log.Length > LogMaxBytes)
                        log.Delete();
                    File.AppendAllText(logFilePath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") + " " + message + Environment.NewLine);
                }
            }
            catch (Exception)
            {
            }
        }
    }
}
