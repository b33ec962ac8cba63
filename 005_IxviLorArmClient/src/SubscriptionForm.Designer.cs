using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// SubscriptionForm is a form to obtain the scope of resource deployment
    /// </summary>
    public partial class SubscriptionForm : Form
    {
        /// <summary>
        /// The SubscriptionForm designer
        /// </summary>
        private IContainer components;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        #region

        /// <summary>
        /// Intializes SubscriptionForm components.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(SubscriptionForm));
            this.SubscriptionPanel = new System.Windows.Forms.Panel();
            this.TenantSubscriptionLabel = new System.Windows.Forms.Label();
            this.UsernameLabel = new System.Windows.Forms.Label();
            this.TenantComboBox = new System.Windows.Forms.ComboBox();
            this.SubscriptionComboBox = new System.Windows.Forms.ComboBox();
            this.SubscriptionLabel = new System.Windows.Forms.Label();
            this.TenantLabel = new System.Windows.Forms.Label();
            this.IxviLorPictureBox = new System.Windows.Forms.PictureBox();
            this.LoadingPictureBox = new System.Windows.Forms.PictureBox();
            this.NextButton = new System.Windows.Forms.Button();
            this.TitleLabel = new System.Windows.Forms.Label();
            this.SignOutButton = new System.Windows.Forms.Button();
            this.AccountTypePanel = new System.Windows.Forms.Panel();
            this.PersonalAccountRadioButton = new System.Windows.Forms.RadioButton();
            this.WorkAccountRadioButton = new System.Windows.Forms.RadioButton();
            this.AccountTypeLabel = new System.Windows.Forms.Label();
            this.SubscriptionPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.IxviLorPictureBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LoadingPictureBox)).BeginInit();
            this.AccountTypePanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // SubscriptionPanel
            // 
            this.SubscriptionPanel.Controls.Add(this.TenantSubscriptionLabel);
            this.SubscriptionPanel.Controls.Add(this.UsernameLabel);
            this.SubscriptionPanel.Controls.Add(this.TenantComboBox);
            this.SubscriptionPanel.Controls.Add(this.SubscriptionComboBox);
            this.SubscriptionPanel.Controls.Add(this.SubscriptionLabel);
            this.SubscriptionPanel.Controls.Add(this.TenantLabel);
            this.SubscriptionPanel.Enabled = false;
            this.SubscriptionPanel.Location = new System.Drawing.Point(203, 185);
            this.SubscriptionPanel.Name = "SubscriptionPanel";
            this.SubscriptionPanel.Size = new System.Drawing.Size(330, 155);
            this.SubscriptionPanel.TabIndex = 8;
            // 
            // TenantSubscriptionLabel
            // 
            this.TenantSubscriptionLabel.AutoSize = true;
            this.TenantSubscriptionLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TenantSubscriptionLabel.Location = new System.Drawing.Point(12, 12);
            this.TenantSubscriptionLabel.Name = "TenantSubscriptionLabel";
            this.TenantSubscriptionLabel.Size = new System.Drawing.Size(268, 16);
            this.TenantSubscriptionLabel.TabIndex = 20;
            this.TenantSubscriptionLabel.Text = "Which Subscription is IxviLor to be installed?";
            // 
            // UsernameLabel
            // 
            this.UsernameLabel.AutoSize = true;
            this.UsernameLabel.Location = new System.Drawing.Point(12, 40);
            this.UsernameLabel.Name = "UsernameLabel";
            this.UsernameLabel.Size = new System.Drawing.Size(68, 13);
            this.UsernameLabel.TabIndex = 19;
            this.UsernameLabel.Text = "Signed in as:";
            // 
            // TenantComboBox
            // 
            this.TenantComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.TenantComboBox.FormattingEnabled = true;
            this.TenantComboBox.Location = new System.Drawing.Point(95, 62);
            this.TenantComboBox.Name = "TenantComboBox";
            this.TenantComboBox.Size = new System.Drawing.Size(215, 21);
            this.TenantComboBox.TabIndex = 0;
            this.TenantComboBox.SelectionChangeCommitted += new System.EventHandler(this.TenantComboBox_SelectionChangeCommitted);
            // 
            // SubscriptionComboBox
            // 
            this.SubscriptionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.SubscriptionComboBox.FormattingEnabled = true;
            this.SubscriptionComboBox.Location = new System.Drawing.Point(95, 102);
            this.SubscriptionComboBox.Name = "SubscriptionComboBox";
            this.SubscriptionComboBox.Size = new System.Drawing.Size(215, 21);
            this.SubscriptionComboBox.TabIndex = 1;
            // 
            // SubscriptionLabel
            // 
            this.SubscriptionLabel.AutoSize = true;
            this.SubscriptionLabel.Location = new System.Drawing.Point(24, 105);
            this.SubscriptionLabel.Name = "SubscriptionLabel";
            this.SubscriptionLabel.Size = new System.Drawing.Size(65, 13);
            this.SubscriptionLabel.TabIndex = 18;
            this.SubscriptionLabel.Text = "Subscription";
            // 
            // TenantLabel
            // 
            this.TenantLabel.AutoSize = true;
            this.TenantLabel.Location = new System.Drawing.Point(48, 65);
            this.TenantLabel.Name = "TenantLabel";
            this.TenantLabel.Size = new System.Drawing.Size(41, 13);
            this.TenantLabel.TabIndex = 17;
            this.TenantLabel.Text = "Tenant";
            // 
            // IxviLorPictureBox
            // 
            this.IxviLorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.IxviLorPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("IxviLorPictureBox.Image")));
            this.IxviLorPictureBox.Location = new System.Drawing.Point(12, 12);
            this.IxviLorPictureBox.Name = "IxviLorPictureBox";
            this.IxviLorPictureBox.Size = new System.Drawing.Size(185, 351);
            this.IxviLorPictureBox.TabIndex = 9;
            this.IxviLorPictureBox.TabStop = false;
            // 
            // LoadingPictureBox
            // 
            this.LoadingPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.LoadingPictureBox.Image = ((System.Drawing.Image)(resources.GetObject("LoadingPictureBox.Image")));
            this.LoadingPictureBox.Location = new System.Drawing.Point(291, 379);
            this.LoadingPictureBox.Name = "LoadingPictureBox";
            this.LoadingPictureBox.Size = new System.Drawing.Size(141, 23);
            this.LoadingPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.LoadingPictureBox.TabIndex = 14;
            this.LoadingPictureBox.TabStop = false;
            this.LoadingPictureBox.Visible = false;
            // 
            // NextButton
            // 
            this.NextButton.Enabled = false;
            this.NextButton.Location = new System.Drawing.Point(438, 379);
            this.NextButton.Name = "NextButton";
            this.NextButton.Size = new System.Drawing.Size(75, 23);
            this.NextButton.TabIndex = 0;
            this.NextButton.Text = "Next";
            this.NextButton.UseVisualStyleBackColor = true;
            this.NextButton.Click += new System.EventHandler(this.NextButton_Click);
            // 
            // TitleLabel
            // 
            this.TitleLabel.AutoSize = true;
            this.TitleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TitleLabel.Location = new System.Drawing.Point(203, 12);
            this.TitleLabel.Name = "TitleLabel";
            this.TitleLabel.Size = new System.Drawing.Size(145, 17);
            this.TitleLabel.TabIndex = 18;
            this.TitleLabel.Text = "Azure Subscription";
            // 
            // SignOutButton
            // 
            this.SignOutButton.Enabled = false;
            this.SignOutButton.Location = new System.Drawing.Point(12, 379);
            this.SignOutButton.Name = "SignOutButton";
            this.SignOutButton.Size = new System.Drawing.Size(75, 23);
            this.SignOutButton.TabIndex = 1;
            this.SignOutButton.TabStop = false;
            this.SignOutButton.Text = "Sign out";
            this.SignOutButton.UseVisualStyleBackColor = true;
            this.SignOutButton.Click += new System.EventHandler(this.SignOutButton_Click);
            // 
            // AccountTypePanel
            // 
            this.AccountTypePanel.Controls.Add(this.PersonalAccountRadioButton);
            this.AccountTypePanel.Controls.Add(this.WorkAccountRadioButton);
            this.AccountTypePanel.Controls.Add(this.AccountTypeLabel);
            this.AccountTypePanel.Location = new System.Drawing.Point(203, 32);
            this.AccountTypePanel.Name = "AccountTypePanel";
            this.AccountTypePanel.Size = new System.Drawing.Size(330, 147);
            this.AccountTypePanel.TabIndex = 19;
            // 
            // PersonalAccountRadioButton
            // 
            this.PersonalAccountRadioButton.Location = new System.Drawing.Point(50, 86);
            this.PersonalAccountRadioButton.Name = "PersonalAccountRadioButton";
            this.PersonalAccountRadioButton.Size = new System.Drawing.Size(260, 40);
            this.PersonalAccountRadioButton.TabIndex = 1;
            this.PersonalAccountRadioButton.Text = "A personal account \r\n(e.g. Teams, XBox, or e-mail service)";
            this.PersonalAccountRadioButton.UseVisualStyleBackColor = true;
            this.PersonalAccountRadioButton.Click += new System.EventHandler(this.AccountTypeRadioButton_Click);
            // 
            // WorkAccountRadioButton
            // 
            this.WorkAccountRadioButton.Location = new System.Drawing.Point(50, 40);
            this.WorkAccountRadioButton.Name = "WorkAccountRadioButton";
            this.WorkAccountRadioButton.Size = new System.Drawing.Size(260, 40);
            this.WorkAccountRadioButton.TabIndex = 0;
            this.WorkAccountRadioButton.Text = "A work account \r\n(e.g. username@mydomain.onmicrosoft.com)";
            this.WorkAccountRadioButton.UseVisualStyleBackColor = true;
            this.WorkAccountRadioButton.Click += new System.EventHandler(this.AccountTypeRadioButton_Click);
            // 
            // AccountTypeLabel
            // 
            this.AccountTypeLabel.AutoSize = true;
            this.AccountTypeLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.AccountTypeLabel.Location = new System.Drawing.Point(12, 12);
            this.AccountTypeLabel.Name = "AccountTypeLabel";
            this.AccountTypeLabel.Size = new System.Drawing.Size(303, 16);
            this.AccountTypeLabel.TabIndex = 0;
            this.AccountTypeLabel.Text = "What type of account will be used to install IxviLor?";
            // 
            // SubscriptionForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(539, 416);
            this.Controls.Add(this.AccountTypePanel);
            this.Controls.Add(this.SignOutButton);
            this.Controls.Add(this.TitleLabel);
            this.Controls.Add(this.LoadingPictureBox);
            this.Controls.Add(this.NextButton);
            this.Controls.Add(this.IxviLorPictureBox);
            this.Controls.Add(this.SubscriptionPanel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SubscriptionForm";
            this.Text = "IxviLor Manufacturing - Azure Subscription";
            this.SubscriptionPanel.ResumeLayout(false);
            this.SubscriptionPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.IxviLorPictureBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LoadingPictureBox)).EndInit();
            this.AccountTypePanel.ResumeLayout(false);
            this.AccountTypePanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private Panel SubscriptionPanel;
        private ComboBox SubscriptionComboBox;
        private Label SubscriptionLabel;
        private Label TenantLabel;
        private PictureBox IxviLorPictureBox;
        private PictureBox LoadingPictureBox;
        private Button NextButton;
        private Label TitleLabel;
        private ComboBox TenantComboBox;
        private Button SignOutButton;
        private Panel AccountTypePanel;
        private Label AccountTypeLabel;
        private RadioButton PersonalAccountRadioButton;
        private RadioButton WorkAccountRadioButton;
        private Label TenantSubscriptionLabel;
        private Label UsernameLabel;
    }
}
