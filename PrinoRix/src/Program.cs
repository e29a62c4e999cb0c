using System;
using System.Windows.Forms;

namespace PrinoRix
{
    /// <summary>
    /// Starts the main form, which runs the host-message demo on the UI thread.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new formMain());
        }
    }
}
