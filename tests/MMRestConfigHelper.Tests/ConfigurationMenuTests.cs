/*
 * Drives the tray application's Configuration menu end to end. The test writes a web.config beside
 * the binary and two configs in bin, then clicks the menu item. A WinForms timer finds the form
 * that opens, reads its URL, replaces it and presses the accept button, after which the three
 * files are checked.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Xunit;

namespace MMRestConfigHelper.Tests
{
    public class ConfigurationMenuTests
    {
        // The tray's Configuration item opens the form on the web.config beside the program; Save
        // writes the edited server URL back, keeps the file's other sections, adds the key to the
        // connector's config in bin and sets it in the self-hosted REST service's config there.
        [Fact]
        public void ConfigurationMenuEditsMMUrlInWebConfig()
        {
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "web.config");
            File.WriteAllText(path, "<?xml version=\"1.0\" encoding=\"utf-8\"?><configuration>" +
                "<appSettings><add key=\"MMUrl\" value=\"http://old/\" /></appSettings>" +
                "<system.web><compilation debug=\"false\" /></system.web>" +
                "<system.webServer><handlers /></system.webServer></configuration>");
            string connectorPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin", "MMWebAppConnector.exe.config");
            Directory.CreateDirectory(Path.GetDirectoryName(connectorPath));
            // The connector's config starts with no appSettings, so the save must add the key
            // rather than only set it.
            File.WriteAllText(connectorPath, "<?xml version=\"1.0\" encoding=\"utf-8\"?><configuration />");
            string servicePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin", "AlneDex.exe.config");
            File.WriteAllText(servicePath, "<?xml version=\"1.0\" encoding=\"utf-8\"?><configuration>" +
                "<appSettings><add key=\"MMUrl\" value=\"http://old/\" /></appSettings></configuration>");
            var context = new MyCustomApplicationContext();
            var trayIcon = (NotifyIcon)typeof(MyCustomApplicationContext)
                .GetField("trayIcon", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(context);
            string shown = null;
            // A WinForms timer ticks only while a message loop pumps on this thread, so the form
            // is found and saved while the menu click is still running; the test depends on that
            // click not returning until then.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                var form = Application.OpenForms.OfType<MMWebAppConfigForm>().FirstOrDefault();
                if (form == null) return;
                timer.Stop();
                // Single throws unless the form has exactly one TextBox among its top-level
                // controls.
                TextBox box = form.Controls.OfType<TextBox>().Single();
                shown = box.Text;
                box.Text = "http://localhost:8080/";
                ((Button)form.AcceptButton).PerformClick();
            };
            timer.Start();
            trayIcon.ContextMenu.MenuItems[0].PerformClick();
            // Hiding the icon keeps it from lingering in the tray after the test.
            trayIcon.Visible = false;

            Assert.Equal("http://old/", shown);
            string saved = File.ReadAllText(path);
            Assert.Contains("value=\"http://localhost:8080/\"", saved);
            // The handlers element is kept, showing that sections other than appSettings survive
            // the save.
            Assert.Contains("<handlers />", saved);
            Assert.Contains("key=\"MMUrl\" value=\"http://localhost:8080/\"", File.ReadAllText(connectorPath));
            Assert.Contains("key=\"MMUrl\" value=\"http://localhost:8080/\"", File.ReadAllText(servicePath));
        }
    }
}
