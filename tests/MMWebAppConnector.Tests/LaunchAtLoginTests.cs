using System;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Win32;
using Xunit;

namespace MMWebAppConnector.Tests
{
    public class LaunchAtLoginTests
    {
        // Tools > Launch at Login stores the program's path in quotes, so that a path with spaces
        // names one file, followed by -autoStart; opening Tools reads it back and keeps the tick.
        [Fact]
        public void LaunchAtLoginStoresQuotedPathAndKeepsTheTick()
        {
            const string run = @"HKEY_CURRENT_USER\SOFTWARE\Microsoft\Windows\CurrentVersion\Run";
            var form = new Form1();
            var item = (ToolStripMenuItem)typeof(Form1).GetField("launchAtLoginToolStripMenuItem", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
            item.PerformClick();
            try
            {
                string exe = new Uri(typeof(Form1).Assembly.CodeBase).LocalPath;
                Assert.Equal("\"" + exe + "\" -autoStart", Registry.GetValue(run, "MMWebAppConnector", null));
                typeof(Form1).GetMethod("toolMenuItem_DropDownOpening", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
                Assert.True(item.Checked);
            }
            finally
            {
                if (item.Checked)
                    item.PerformClick();
            }
            Assert.Null(Registry.GetValue(run, "MMWebAppConnector", null));
        }
    }
}
