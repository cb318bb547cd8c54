/*
 * Copies the first subfolder of a configured source folder into a configured target folder, then
 * launches an update manager executable from the target folder. Both folders are resolved against
 * the running executable's own folder. Subfolders are recreated before any file is copied, and the
 * first command-line argument is passed on to the launched process.
 */
using System;
using System.Linq;
using System.Configuration;
using System.IO;
using System.Diagnostics;
using System.Reflection;

namespace Mover
{
    class Program
    {
        static void Main(string[] args)
        {
            string targetDir = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), ConfigurationManager.AppSettings["toDir"].ToString());
            string sourceDir = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), ConfigurationManager.AppSettings["fromDir"].ToString());

            // FileInfo treats targetDir as a file path; the target folder itself is created below.
            FileInfo backupDir = new FileInfo(targetDir); 

            if (!Directory.Exists(targetDir))
                Directory.CreateDirectory(targetDir);


            string[] uppers = Directory.GetDirectories(sourceDir);
            // Only the first subfolder returned is copied; if there are none, indexing throws.
            sourceDir = uppers[0];

            // Must run before the copy loop so each destination folder already exists.
            foreach (string dirPath in Directory.GetDirectories(sourceDir, "*", SearchOption.AllDirectories)) Directory.CreateDirectory(dirPath.Replace(sourceDir, targetDir));

            foreach (string newPath in Directory.GetFiles(sourceDir, "*.*", SearchOption.AllDirectories))
            {
                // Contains matches anywhere in the full path, so a folder named with ".zip" also
                // excludes its files.
                if (!newPath.Contains("Mover.exe") && !newPath.Contains(".zip"))
                {
                    // Existing files in the target are overwritten.
                    File.Copy(newPath, newPath.Replace(sourceDir, targetDir), true);
                }
            }

            Process updateProc = new Process();
            updateProc.StartInfo.FileName = Path.Combine(targetDir, "MCEGoldUpdateManager.exe");
            // Passes no argument when none is given.
            updateProc.StartInfo.Arguments = args.Length > 0 ? args[0] : string.Empty;
            // Start does not wait for the update manager, so Main returns right after launching
            // it.
            updateProc.Start();
        }
    }
}
