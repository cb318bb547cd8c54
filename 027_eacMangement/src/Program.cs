/*
 * Visual styles and the text-rendering default are set before any window exists, as WinForms
 * requires; the program then runs until mainForm closes.
 */
using System;
using System.Windows.Forms;

namespace eacMangement
{
    static class Program
    {
        /// <summary>The console's start: its main window.</summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new mainForm());
        }
    }
}
