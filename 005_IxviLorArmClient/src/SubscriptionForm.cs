/*
 * Drives the sign-in step of the installer. Choosing an account type authenticates, fills the
 * tenant list, then fills the subscription list. Changing the tenant repeats authentication and
 * the subscription load for that tenant. Next stores the chosen subscription on the shared
 * ArmClient and closes the form. Authentication writes the token, client IP, session ID and
 * signed-in account into shared state that the later ARM calls and sign-out rely on, so
 * AuthenticateTenant must succeed before GetTenants or GetSubscriptions is called. Sign-out clears
 * that account and puts the controls back into their starting state.
 */
using Microsoft.Identity.Client;
using IxviLor.Arm.Client.Entities;
using System;
using System.ComponentModel;
using System.Configuration;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Resources;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// SubscriptionForm form
    /// </summary>
    public partial class SubscriptionForm : Form
    {
        /// <summary>
        /// The account for which ARM is being installed
        /// </summary>
        private IAccount _account;
        /// <summary>
        /// Shared with the caller. This form writes Token, ClientIPAddress, SessionId and
        /// Subscription into it, and the caller reads Subscription after the form closes.
        /// </summary>
        private readonly ArmClient _armClient;
        /// <summary>
        /// Supplies the message texts. Where GetString returns null, the format calls fall back to
        /// "{0}" so the raw value is still shown.
        /// </summary>
        private readonly ResourceManager _resourceManager;

        /// <summary>
        /// Initializes a new instance of the <see cref="SubscriptionForm"/> class.
        /// </summary>
        /// <param name="armClient">orchestrator sdk for ARM</param>
        public SubscriptionForm(ArmClient armClient)
        {
            _armClient = armClient;
            _resourceManager = new ResourceManager(
                   "IxviLor.Arm.Client.Properties.Resources",
                         typeof(SubscriptionForm).Assembly);
            InitializeComponent();
        }

        /// <summary>
        /// Triggered after the Personal or Work radio button is clicked.
        /// 
        /// If the account is a personal Microsoft Live account, <see cref="AddTenantForm"/> will be invoked to give the 
        /// user the ability to enter the Tenant ID to use.
        /// 
        /// Otherwise, this method authenticates to login.microsoftonline.com and fills in the appropriate values in the ComboBox
        /// fields.
        /// </summary>
        /// 
        /// <param name="sender">Object triggering the event</param>
        /// <param name="e">Event args</param>
        private async void AccountTypeRadioButton_Click(object sender, EventArgs e)
        {
            // Work accounts sign in against "common"; a personal account replaces it with the
            // tenant ID entered in AddTenantForm.
            var tenantId = "common";
            var accountTypeRadioButton = (RadioButton)sender;
            
            // Handle personal accounts as special cases
            if (accountTypeRadioButton.Name == "PersonalAccountRadioButton")
            {
                using (var tenantIdForm = new AddTenantForm())
                {
                    // Cancelling the tenant dialog unchecks the radio button and warns the user;
                    // no sign-in is attempted.
                    if (tenantIdForm.ShowDialog() == DialogResult.Cancel)
                    {
                        PersonalAccountRadioButton.Checked = false;
                        MessageBox.Show(_resourceManager.GetString("TenantIdRequired"), _resourceManager.GetString("MessageBoxCaption"), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }

                    tenantId = tenantIdForm.TenantId;
                }
            }

            // Authenticate the account
            if (!await AuthenticateTenant(tenantId))
            {
                // On a failed sign-in the radio button is cleared so that the same choice can be
                // clicked again.
                accountTypeRadioButton.Checked = false;
                return;
            }

            // Display the username that's been authenticated
            UsernameLabel.Text = string.Format(_resourceManager.GetString("SignedInAs") ?? "{0}", _account.Username);

            // Load the tenant IDs that are valid for this account
            if (await LoadTenants(tenantId))
            {
                // Load the subscriptions this tenant ID can access
                await LoadSubscriptions();

                // Allow the user to view and modify the Subscription panel, and to sign out of the account
                SubscriptionPanel.Enabled = true;
                // Locking the account type panel prevents a second sign-in from starting until
                // Sign out re-enables it.
                AccountTypePanel.Enabled = false;
                SignOutButton.Enabled = true;
            }
            else
            {
                await _armClient.SignOut(_account);
                _account = null;
                ResetSubscriptionPanel();
                accountTypeRadioButton.Checked = false;
            }
        }

        /// <summary>
        /// Remove the account from Microsoft.Identity.Client and revert the form back to its original state
        /// </summary>
        /// <param name="sender">Object triggering the event</param>
        /// <param name="e">Event args</param>
        private async void SignOutButton_Click(object sender, EventArgs e)
        {
            // A disabled subscription panel means nothing is signed in, so there is nothing to
            // reset.
            if (!SubscriptionPanel.Enabled)
            {
                // Not signed in, so bail
                return;
            }

            // Sign out of the application
            if (_account != null)
            {
                // The account is removed through the ARM client before the reference is dropped,
                // and the reference is then cleared so that a later sign-in starts fresh.
                await _armClient.SignOut(_account);
                _account = null;
            }

            // Reset the subscription panel's text and dropdowns
            ResetSubscriptionPanel();

            // Disable the Subscription Panel and associated buttons, and clear the radio buttons
            SubscriptionPanel.Enabled = false;
            // Both radio buttons are cleared, because either may be the one that was checked.
            WorkAccountRadioButton.Checked = false;
            PersonalAccountRadioButton.Checked = false;
            AccountTypePanel.Enabled = true;
            // Next is disabled again because the subscription list has just been emptied.
            NextButton.Enabled = false;
            SignOutButton.Enabled = false;
        }

        /// <summary>
        /// Handles the <see cref="C:Button.Click"/> for the Next button
        /// </summary>
        /// <param name="sender">Object triggering the event</param>
        /// <param name="e">Event args</param>
        private void NextButton_Click(object sender, EventArgs e)
        {
            // Next is enabled only after LoadSubscriptions binds a non-empty list, so the selected
            // item comes from that data source.
            _armClient.Subscription = (Subscription)SubscriptionComboBox.SelectedItem;

            Close();
        }

        /// <summary>
        /// Handles the <see cref="C:ComboBox.SelectionChangeCommitted"/> for the Tenant dropdown box.
        /// </summary>
        /// <param name="sender">Object triggering the event</param>
        /// <param name="e">Event args</param>
        private async void TenantComboBox_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // Authenticate the account
            if (await AuthenticateTenant(((TenantIdDescription)TenantComboBox.SelectedItem).TenantId))
            {
                // Load the subscriptions this tenant ID can access
                await LoadSubscriptions();
            }
        }

        /// <summary>
        /// Authenticate, return a token, and obtain the IP address
        /// </summary>
        /// <param name="tenantId">The tenant ID, defaulting to common if not a personal Microsoft account</param>
        /// <returns>True if successful, otherwise False</returns>
        [SuppressMessage("Reliability", "CA2007:Consider calling ConfigureAwait on the awaited task", Justification = "Invoking Form must call await on same thread without ConfigureAwait")]
        private async Task<bool> AuthenticateTenant(string tenantId = "common")
        {
            // Show the wait cursor
            ShowWaiting();

            // Authenticate the tenant
            var scopes = ConfigurationManager.AppSettings["scopes"].Split(',').Select(s => s.Trim());
            // Scopes come from the "scopes" app setting, split on commas and trimmed; for example,
            // "a, b" yields "a" and "b".
            var result = await _armClient.Authenticate(scopes, tenantId, null);
            if (result.Failure)
            {
                // The wait indicator is hidden before the modal message box appears, so it does
                // not stay visible behind the dialog.
                ShowWaiting(false);
                MessageBox.Show(
                    string.Format(_resourceManager.GetString("AuthenticationError") ?? "{0}", result.Error),
                    _resourceManager.GetString("MessageBoxCaption"),
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
                return false;
            }

            // Grab only the access token, which is all we need
            _armClient.Token = result.Value.AccessToken;

            // Save the IP Address for later
            _armClient.ClientIPAddress = result.Value.ClaimsPrincipal.Claims.FirstOrDefault(c => c.Type == "ipaddr")?.Value;

            // Save the session ID for later
            _armClient.SessionId = result.Value.ClaimsPrincipal.Claims.FirstOrDefault(c => c.Type == "sid")?.Value;

            // Stored last, after the token, IP address and session ID. If the "ipaddr" or "sid"
            // claim is absent, the property set above becomes null. The stored account is what
            // Sign out later removes and what the username label displays.
            _account = result.Value.Account;

            // Hide the wait cursor
            ShowWaiting(false);

            // Returns true only after all shared values have been written.
            return true;
        }

        /// <summary>
        /// Loads ARM Subscriptions and saves the ARM Subscription ID into the form
        /// </summary>
        [SuppressMessage("Reliability", "CA2007:Consider calling ConfigureAwait on the awaited task", Justification = "Invoking Form must call await on same thread without ConfigureAwait")]
        private async Task LoadSubscriptions()
        {
            // Show the wait cursor
            ShowWaiting();

            // Get all Subscriptions the logged - in identity has access to
            SubscriptionComboBox.DataSource = null;
            NextButton.Enabled = false;
            var subscriptions = await _armClient.GetSubscriptions();
            // On failure, focus returns to the tenant list so that the user can choose another
            // tenant.
            if (subscriptions.Failure)
            {
                ShowWaiting(false);
                MessageBox.Show(subscriptions.Error, _resourceManager.GetString("MessageBoxCaption"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                TenantComboBox.Select();
                return;
            }

            // An empty list is not treated as an error here; the user is told after the wait
            // indicator is hidden.
            var isValidAccess = subscriptions.Value.Any();
            if (isValidAccess)
            {
                // Populate the ComboBox with all accessible Subscriptions
                SubscriptionComboBox.DataSource = subscriptions.Value;
                // The combo box shows DisplayName and uses SubscriptionId as its value, so these
                // property names must match the Subscription type.
                SubscriptionComboBox.DisplayMember = @"DisplayName";
                SubscriptionComboBox.ValueMember = @"SubscriptionId";
                // Next becomes available only when at least one subscription has been bound.
                NextButton.Enabled = true;
                NextButton.Select();
            }

            // Hide the wait cursor
            ShowWaiting(false);

            // Inform the user if they have no Subscriptions they can install to
            if (!isValidAccess)
            {
                // Names the tenant currently selected in the tenant list in the "no subscriptions"
                // message.
                var selectedTenant = (TenantIdDescription)TenantComboBox.SelectedItem;
                MessageBox.Show(string.Format(_resourceManager.GetString("NoSubscriptionsFound") ?? "{0}", selectedTenant.DisplayName), _resourceManager.GetString("MessageBoxCaption"), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Obtain all Tenants the authenticated user has access to, and fill in the field in the ComboBox
        /// </summary>
        /// <param name="selectedTenantId">A specific tenant ID to select</param>
        /// <returns>True if any tenants were found, otherwise False</returns>
        [SuppressMessage("Reliability", "CA2007:Consider calling ConfigureAwait on the awaited task", Justification = "Invoking Form must call await on same thread without ConfigureAwait")]
        private async Task<bool> LoadTenants(string selectedTenantId = "")
        {
            // Show the wait cursor
            ShowWaiting();

            // Get all Tenant IDs for the logged-in identity
            var tenants = await _armClient.GetTenants();

            // A failed tenant query returns false, so the caller leaves the subscription panel
            // disabled.
            if (tenants.Failure)
            {
                ShowWaiting(false);
                MessageBox.Show(tenants.Error, _resourceManager.GetString("MessageBoxCaption"), MessageBoxButtons.OK, MessageBoxIcon.Error);
                return false;
            }

            // An empty tenant list also returns false, and the combo box keeps whatever it held
            // before.
            var tenantIdsFound = tenants.Value.Any();
            if (tenantIdsFound)
            {
                // Populate the ComboBox with all Tenant IDs, names and defaults
                TenantComboBox.DataSource = tenants.Value;
                // The combo box shows DisplayName and uses TenantId as its value, so SelectedValue
                // below matches on TenantId.
                TenantComboBox.DisplayMember = @"DisplayName";
                TenantComboBox.ValueMember = @"TenantId";

                // If a specific tenant ID is provided, set the combo to that value
                if (selectedTenantId != "common" && !string.IsNullOrEmpty(selectedTenantId))
                {
                    // Selects the tenant ID entered for a personal account. For "common" or an
                    // empty ID, the first bound tenant stays selected.
                    TenantComboBox.SelectedValue = selectedTenantId;
                }
            }

            // Hide the wait cursor
            ShowWaiting(false);

            // True means the tenant list was bound, and the caller goes on to load subscriptions.
            return tenantIdsFound;
        }

        /// <summary>
        /// Reset the labels and dropdowns in the Subscription panel.
        /// </summary>
        private void ResetSubscriptionPanel()
        {
            // Reset the UsernameLabel to a blank user name
            UsernameLabel.Text = string.Format(_resourceManager.GetString("SignedInAs") ?? "{0}", "");

            // Reset the Tenant and Subscription dropdowns to null
            TenantComboBox.DataSource = null;
            // Clearing both data sources empties the combo boxes, so stale tenants or
            // subscriptions cannot be picked after sign-out.
            SubscriptionComboBox.DataSource = null;
            // Disabling the panel also makes the guard in SignOutButton_Click treat the form as
            // signed out.
            SubscriptionPanel.Enabled = false;
        }

        /// <summary>
        /// Triggers the visibility of the wait symbol
        /// </summary>
        /// <param name="show">Whether to show the item; the default is True</param>
        private void ShowWaiting(bool show = true)
        {
            // The loading image and the wait cursor are always switched together. Every path
            // through the loaders hides both again before showing a message box or returning.
            LoadingPictureBox.Visible = show;
            UseWaitCursor = show;
        }
    }
}
