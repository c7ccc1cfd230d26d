using System;
using System.Windows.Forms;

namespace Access2007
{
    static class Program
    {
        /// <summary>
        /// Access2007.exe [database file]: the file given is connected at start.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            if (args.Length > 0)
            {
                Form1.dbPath = args[0];
            }
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Form1());
        }
    }
}
