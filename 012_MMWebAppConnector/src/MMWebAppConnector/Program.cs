/*
 * Starts the connector's main window. The launch-at-login Run value adds "-autoStart", which
 * starts the window minimized to the tray.
 */
using System;
using System.Linq;
using System.Windows.Forms;

namespace MMWebAppConnector
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Form1(args.Contains("-autoStart")));
        }
    }
}
