/*
 * Runs a tray-only application context whose constructor shows a notify icon and routes its two
 * menu items to handlers. Configuration opens a modal settings form at the primary screen's
 * bottom-right corner, and Exit hides the icon before ending the message loop.
 */
using System;
using System.Windows.Forms;

namespace MMRestConfigHelper
{
    public class MyCustomApplicationContext : ApplicationContext
    {
        private NotifyIcon trayIcon;

        public MyCustomApplicationContext()
        {
            // Initialize Tray Icon
            trayIcon = new NotifyIcon()
            {
                Icon = MMRestConfigHelper.Properties.Resources.ixvilor_icon,
                ContextMenu = new ContextMenu(new MenuItem[] {
                    new MenuItem("Configuration", new EventHandler(Configuration)),
                    new MenuItem("Exit", new EventHandler(Exit))
                }),
                Visible = true
            };
        }

        void Configuration(object sender, EventArgs e)
        {
            MMWebAppConfigForm myForm = new MMWebAppConfigForm(false);
            // Manual placement is needed, or the Left and Top set below would be overridden by the
            // default start position.
            myForm.StartPosition = FormStartPosition.Manual;

            foreach (Screen screen in Screen.AllScreens)
            {
                if (screen.Primary) // this is your primary screen
                {
                    // WorkingArea leaves out the taskbar, so with a 1920-wide area and a 400-wide
                    // form, Left becomes 1520.
                    myForm.Left = screen.WorkingArea.Right - myForm.Width;
                    myForm.Top = screen.WorkingArea.Bottom - myForm.Height;
                    break;
                }
            }

            myForm.ShowDialog();
            myForm.Dispose();
        }

        void Exit(object sender, EventArgs e)
        {
            // Hide tray icon, otherwise it will remain shown even after application exits
            trayIcon.Visible = false;

            Application.Exit();
        }

    }
}
