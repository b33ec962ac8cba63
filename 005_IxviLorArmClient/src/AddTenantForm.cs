/*
 * Collects a tenant identifier into TenantId, typed and confirmed with OK or pasted from the
 * clipboard.
 */
using System;
using System.Windows.Forms;

namespace IxviLor.Arm.Client
{
    public partial class AddTenantForm : Form
    {
        private const int TenantIdLength = 36;

        public string TenantId { get; private set; }

        public AddTenantForm()
        {
            InitializeComponent();
        }

        private void AddTenantForm_Load(object sender, EventArgs e)
        {
            TenantIdTextBox.Select();
        }

        private void OkAddTenantButton_Click(object sender, EventArgs e)
        {
            TenantId = TenantIdTextBox.Text;
        }

        private void PasteButton_Click(object sender, EventArgs e)
        {
            TenantIdTextBox.Text = Clipboard.GetText();
            // A GUID paste sets DialogResult, which closes the modal dialog at once; any other
            // text is selected whole so typing replaces it.
            if (Guid.TryParse(TenantIdTextBox.Text, out var _))
            {
                TenantId = TenantIdTextBox.Text;
                this.DialogResult = DialogResult.OK;
            }
            else
            {
                TenantIdTextBox.SelectAll();
                TenantIdTextBox.Select();
            }
        }

        private void TenantIdTextBox_TextChanged(object sender, EventArgs e)
        {
            // 36 is the length of a hyphenated GUID; OK enables only while the text reaches it and
            // parses as a GUID, and the button's DialogResult then closes the dialog.
            if (TenantIdTextBox.Text.Length < TenantIdLength) { OkAddTenantButton.Enabled = false; return; }
            OkAddTenantButton.Enabled = Guid.TryParse(TenantIdTextBox.Text, out var _);
        }
    }
}
