/*
 * Settings form of the configuration helper. It edits the IxviLor server address (appSettings key
 * MMUrl, read by AlneDex.Helper.GetMMUrl and by GarviRex) in the web.config that stands in this
 * program's folder, the extension's root, and in bin\MMWebAppConnector.exe.config and
 * bin\AlneDex.exe.config when the connector and the self-hosted REST service are installed there,
 * as each reads the key from its own config.
 * Save writes the value and closes the form; Cancel closes it unchanged.
 */
using System;
using System.Configuration;
using System.IO;
using System.Windows.Forms;

namespace MMRestConfigHelper
{
    public class MMWebAppConfigForm : Form
    {
        private const string MMUrlKey = "MMUrl";
        private readonly string configPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "web.config");
        private readonly string connectorConfigPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin", "MMWebAppConnector.exe.config");
        private readonly string serviceConfigPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bin", "AlneDex.exe.config");
        private readonly TextBox mmUrlTextBox = new TextBox { Left = 12, Top = 30, Width = 360 };

        // The tray menu opens the form beside the notify icon with showInTaskbar false.
        public MMWebAppConfigForm(bool showInTaskbar)
        {
            Text = "IxviLor Manufacturing EXT Configuration";
            Icon = Properties.Resources.ixvilor_icon;
            ShowInTaskbar = showInTaskbar;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new System.Drawing.Size(384, 100);

            Button saveButton = new Button { Text = "Save", Left = 216, Top = 64, DialogResult = DialogResult.OK };
            Button cancelButton = new Button { Text = "Cancel", Left = 297, Top = 64, DialogResult = DialogResult.Cancel };
            saveButton.Click += (s, e) => SaveSettings();
            Controls.Add(new Label { Text = "IxviLor server URL:", Left = 12, Top = 10, AutoSize = true });
            Controls.Add(mmUrlTextBox);
            Controls.Add(saveButton);
            Controls.Add(cancelButton);
            AcceptButton = saveButton;
            CancelButton = cancelButton;

            mmUrlTextBox.Text = OpenConfig(configPath).AppSettings.Settings[MMUrlKey]?.Value ?? "";
        }

        private static Configuration OpenConfig(string path)
        {
            return ConfigurationManager.OpenMappedExeConfiguration(new ExeConfigurationFileMap { ExeConfigFilename = path }, ConfigurationUserLevel.None);
        }

        private void SaveSettings()
        {
            try
            {
                SaveMMUrl(configPath);
                if (File.Exists(connectorConfigPath))
                    SaveMMUrl(connectorConfigPath);
                if (File.Exists(serviceConfigPath))
                    SaveMMUrl(serviceConfigPath);
            }
            catch (Exception ex)
            {
                MessageBox.Show("The settings could not be saved: " + ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                DialogResult = DialogResult.None;
            }
        }

        private void SaveMMUrl(string path)
        {
            Configuration config = OpenConfig(path);
            KeyValueConfigurationCollection settings = config.AppSettings.Settings;
            if (settings[MMUrlKey] == null)
                settings.Add(MMUrlKey, mmUrlTextBox.Text.Trim());
            else
                settings[MMUrlKey].Value = mmUrlTextBox.Text.Trim();
            config.Save(ConfigurationSaveMode.Modified);
        }
    }
}
