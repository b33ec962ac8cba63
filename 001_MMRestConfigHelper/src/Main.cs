/*
 * Starts the tray-only program: no main window, only the notify icon of MyCustomApplicationContext.
 */
using System;
using System.Windows.Forms;

namespace MMRestConfigHelper
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new MyCustomApplicationContext());
        }
    }
}
