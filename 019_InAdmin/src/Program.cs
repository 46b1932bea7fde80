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
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new frmLogin());
        }
    }
}
