/*
 * Lets the user pick a web server deployed by the product and fetches its FTP upload details.
 * Loading lists the resource groups tagged CreatedBy=IxviLor, then loads the web sites of the
 * first one, and choosing another group reloads the sites. OK reads the chosen site's publish
 * profile and stores the FTP credentials and address in FtpNetworkCredential and FtpPublishUrl
 * before closing. Every call to _armClient shows a wait cursor and, on failure, shows its error in
 * a message box.
 */
using System;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace IxviLor.Arm.Client
{
    public partial class ConfirmServerForm : Form
    {
        private readonly ArmClient _armClient;

        public string ResourceGroupName { get; set; }
        public string ResourceName { get; set; }

        public NetworkCredential FtpNetworkCredential { get; set; }
        public string FtpPublishUrl { get; set; }

        public ConfirmServerForm(ArmClient armClient)
        {
            _armClient = armClient;
            InitializeComponent();
        }

        private async void ConfirmServerForm_Load(object sender, EventArgs e)
        {
            await LoadResourceGroups();
        }

        private async void OkConfirmationButton_Click(object sender, EventArgs e)
        {
            if (ResourcesComboBox.SelectedItem == null)
                return;
            ResourceName = ((Entities.Resource)ResourcesComboBox.SelectedItem).Name;
            // The form closes even if the profile fetch failed, so FtpNetworkCredential and
            // FtpPublishUrl then keep their previous values, which are null unless the caller set
            // them.
            await SetFtpProfile();
            Close();
        }

        private void CancelConfirmationButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        private async void ResourceGroupsComboBox_SelectionChangeCommitted(object sender, EventArgs e)
        {
            if (ResourceGroupsComboBox.SelectedItem == null)
                return;
            ResourceGroupName = ((Entities.ResourceGroup)ResourceGroupsComboBox.SelectedItem).Name;

            await LoadResources();
        }

        private async Task SetFtpProfile()
        {
            this.UseWaitCursor = true;
            var xml = await _armClient.GetPublishProfile(ResourceGroupName, ResourceName);
            if (xml.Failure)
            {
                this.UseWaitCursor = false;
                MessageBox.Show(xml.Error);
                return;
            }

            // All three values come from the first publishProfile element whose publishMethod is
            // FTP; with no such element, each one is null.
            var userName = xml.Value.Descendants("publishProfile").FirstOrDefault(p => p.Attribute("publishMethod")?.Value == "FTP")?.Attribute("userName")?.Value;
            var userPwd = xml.Value.Descendants("publishProfile").FirstOrDefault(p => p.Attribute("publishMethod")?.Value == "FTP")?.Attribute("userPWD")?.Value;
            FtpNetworkCredential = new NetworkCredential(userName, userPwd);
            FtpPublishUrl = xml.Value.Descendants("publishProfile").FirstOrDefault(p => p.Attribute("publishMethod")?.Value == "FTP")?.Attribute("publishUrl")?.Value;
            this.UseWaitCursor = false;
        }

        private async Task LoadResources()
        {
            this.UseWaitCursor = true;
            var resources = await _armClient.GetResources(ResourceGroupName, "", "", null);
            if (resources.Failure)
            {
                this.UseWaitCursor = false;
                MessageBox.Show(resources.Error);
                ResourceGroupsComboBox.Select();
                return;
            }

            // Only resources of type Microsoft.Web/sites whose CreatedBy tag is IxviLor are
            // listed; a resource without tags is excluded because of the null-conditional.
            ResourcesComboBox.DataSource = resources.Value.Where(r => r.Type == "Microsoft.Web/sites" && r.Tags?.CreatedBy == "IxviLor").ToList();
            ResourcesComboBox.DisplayMember = "Name";
            ResourcesComboBox.ValueMember = "Id";
            this.UseWaitCursor = false;
        }

        private async Task LoadResourceGroups()
        {
            this.UseWaitCursor = true;
            var resourceGroups = await _armClient.GetResourceGroups("tagName eq 'CreatedBy' and tagValue eq 'IxviLor'", null);
            if (resourceGroups.Failure)
            {
                this.UseWaitCursor = false;
                MessageBox.Show(resourceGroups.Error);
                return;
            }

            ResourceGroupsComboBox.DataSource = resourceGroups.Value;
            ResourceGroupsComboBox.DisplayMember = "Name";
            ResourceGroupsComboBox.ValueMember = "Id";

            this.UseWaitCursor = false;
            // Binding a DataSource does not raise SelectionChangeCommitted, which fires only on a
            // user choice, so it is called directly to load the sites for the group selected by
            // default.
            ResourceGroupsComboBox_SelectionChangeCommitted(this, null);
        }
    }
}
