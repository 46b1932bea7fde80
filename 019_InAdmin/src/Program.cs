using System;
using System.Windows.Forms;

namespace InAdmin
{
    static class Program
    {
        /// <summary>
        /// Backs every User property, so it must be assigned before User is used.
        /// </summary>
        public static LoginUser loginUsr;

        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            // Mono queues the reply of a WCF call made on this thread to WinForms' context, so the waiting call would end only at its timeout.
            WindowsFormsSynchronizationContext.AutoInstall = false;
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmLogin());
        }
    }
}
