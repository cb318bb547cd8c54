// Stand-in for the MCE port-arbitration service: the COM class "MceComService.ClscomService" of a Windows service that
// tells the programs sharing the tester's serial port whether the MCE run holds it. Here it is a plain class with that
// ProgId (CreateObject finds it in the program folder); the flag is kept for the process, in which the MCE run and the
// tools that ask it run.
using System.Runtime.InteropServices;

namespace MceComService
{
    [ProgId("MceComService.ClscomService")]
    [ComVisible(true)]
    public class ClscomService
    {
        private static readonly object s_Lock = new object();
        private static bool s_MCEOpenPort = true;

        /// <summary>True while the serial port is free for others; the MCE run sets it False while it holds the port.</summary>
        public bool MCEOpenPort
        {
            get { lock (s_Lock) return s_MCEOpenPort; }
            set { lock (s_Lock) s_MCEOpenPort = value; }
        }
    }
}
