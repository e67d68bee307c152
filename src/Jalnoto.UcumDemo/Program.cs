using System;
using System.Windows.Forms;

namespace Jalnoto.UcumDemo
{
    static class Program
    {
        /// <summary>
        /// The start of the UCUM demo: runs the <see cref="UcumDemo"/> form.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new UcumDemo());
        }
    }
}
