using System;
using System.Windows.Forms;

namespace TitsHttp
{
    static class Program
    {
        /// <summary>
        /// TitsHttp.exe: Tits starts it (maybe minimised) and stops it by killing the process.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new MainForm());
        }
    }
}
