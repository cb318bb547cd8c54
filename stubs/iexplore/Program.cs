// Stand-in for Internet Explorer (iexplore.exe) as the viewer the tester tools (046 CommCheck, 047 MCIRunM) start on
// their XML result files: it writes each file named on its command line to its output. Mono starts it from the current
// folder, so the tools are started from the program folder (cd bin).
using System;
using System.IO;

namespace iexplore
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            int result = 0;
            foreach (string file in args)
            {
                if (File.Exists(file))
                {
                    Console.WriteLine("---- " + file);
                    // IEXPLORE_SHOWN, when set, names a file that keeps the list of the files shown.
                    string shown = Environment.GetEnvironmentVariable("IEXPLORE_SHOWN");
                    if (shown != null) File.AppendAllText(shown, file + Environment.NewLine);
                    Console.WriteLine(File.ReadAllText(file));
                }
                else
                {
                    Console.Error.WriteLine("Cannot find " + file);
                    result = 1;
                }
            }
            return result;
        }
    }
}
