using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace MMWebAppConnector.Tests
{
    public class WorkerTests
    {
        // Once shown, the window starts the worker; with no service named MSMQ (Mono has no service
        // manager) each pass shows the not-installed line in the Recent Log box and writes it to the
        // day's log file, after the "Application started" line.
        [Fact]
        public void WorkerLogsMessageQueuingNotInstalled()
        {
            const string line = "Message Queuing has not been installed on this computer.";
            var form = new Form1();
            var box = (TextBox)typeof(Form1).GetField("textBox1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
            string shown = "";
            int ticks = 0;
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                shown = box.Text;
                if (!shown.Contains(line) && ++ticks < 100) return;
                timer.Stop();
                Form1.bContinue = false;
                Application.ExitThread();
            };
            timer.Start();
            Application.Run(form);

            Assert.Contains(line, shown);
            string folder = (string)typeof(Form1).GetField("_logFolderPath", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
            string log = File.ReadAllText(folder + "\\" + DateTime.Now.ToString("yyyyMMdd") + ".log");
            Assert.Contains("Application started", log);
            Assert.Contains(line, log);
        }
    }
}
