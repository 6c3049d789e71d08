using System;
using System.Windows.Forms;

namespace TeldaNia
{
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

            // The app context, not a single form, keeps the message loop running until it exits.
            Application.Run(new DORVILIAUpdaterAppContext());
        }
    }
}
