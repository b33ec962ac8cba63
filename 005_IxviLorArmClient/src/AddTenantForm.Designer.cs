namespace IxviLor.Arm.Client
{
    partial class AddTenantForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AddTenantForm));
            this.TitleLabel = new System.Windows.Forms.Label();
            this.CancelAddTenantButton = new System.Windows.Forms.Button();
            this.OkAddTenantButton = new System.Windows.Forms.Button();
            this.TenantIdLabel = new System.Windows.Forms.Label();
            this.TenantIdTextBox = new System.Windows.Forms.TextBox();
            this.PasteButton = new System.Windows.Forms.Button();
            this.TenantIdPanel = new System.Windows.Forms.Panel();
            this.ToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.TenantIdPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // TitleLabel
            // 
            this.TitleLabel.AutoSize = true;
            this.TitleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TitleLabel.Location = new System.Drawing.Point(12, 12);
            this.TitleLabel.Name = "TitleLabel";
            this.TitleLabel.Size = new System.Drawing.Size(230, 16);
            this.TitleLabel.TabIndex = 0;
            this.TitleLabel.Text = "What Tenant is IxviLor to be installed?";
            // 
            // CancelAddTenantButton
            // 
            this.CancelAddTenantButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CancelAddTenantButton.Location = new System.Drawing.Point(12, 119);
            this.CancelAddTenantButton.Name = "CancelAddTenantButton";
            this.CancelAddTenantButton.Size = new System.Drawing.Size(75, 23);
            this.CancelAddTenantButton.TabIndex = 1;
            this.CancelAddTenantButton.Text = "Cancel";
            this.CancelAddTenantButton.UseVisualStyleBackColor = true;
            // 
            // OkAddTenantButton
            // 
            this.OkAddTenantButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.OkAddTenantButton.Enabled = false;
            this.OkAddTenantButton.Location = new System.Drawing.Point(272, 119);
            this.OkAddTenantButton.Name = "OkAddTenantButton";
            this.OkAddTenantButton.Size = new System.Drawing.Size(75, 23);
            this.OkAddTenantButton.TabIndex = 0;
            this.OkAddTenantButton.Text = "OK";
            this.OkAddTenantButton.UseVisualStyleBackColor = true;
            this.OkAddTenantButton.Click += new System.EventHandler(this.OkAddTenantButton_Click);
            // 
            // TenantIdLabel
            // 
            this.TenantIdLabel.AutoSize = true;
            this.TenantIdLabel.Location = new System.Drawing.Point(34, 3);
            this.TenantIdLabel.Name = "TenantIdLabel";
            this.TenantIdLabel.Size = new System.Drawing.Size(59, 13);
            this.TenantIdLabel.TabIndex = 6;
            this.TenantIdLabel.Text = "Tenant ID*";
            // 
            // TenantIdTextBox
            // 
            this.TenantIdTextBox.Location = new System.Drawing.Point(95, 0);
            this.TenantIdTextBox.Name = "TenantIdTextBox";
            this.TenantIdTextBox.Size = new System.Drawing.Size(215, 20);
            this.TenantIdTextBox.TabIndex = 0;
            this.ToolTip.SetToolTip(this.TenantIdTextBox, resources.GetString("TenantIdTextBox.ToolTip"));
            this.TenantIdTextBox.TextChanged += new System.EventHandler(this.TenantIdTextBox_TextChanged);
            // 
            // PasteButton
            // 
            this.PasteButton.Location = new System.Drawing.Point(235, 26);
            this.PasteButton.Name = "PasteButton";
            this.PasteButton.Size = new System.Drawing.Size(75, 23);
            this.PasteButton.TabIndex = 1;
            this.PasteButton.Text = "Paste";
            this.PasteButton.UseVisualStyleBackColor = true;
            this.PasteButton.Click += new System.EventHandler(this.PasteButton_Click);
            // 
            // TenantIdPanel
            // 
            this.TenantIdPanel.Controls.Add(this.TenantIdTextBox);
            this.TenantIdPanel.Controls.Add(this.PasteButton);
            this.TenantIdPanel.Controls.Add(this.TenantIdLabel);
            this.TenantIdPanel.Location = new System.Drawing.Point(17, 40);
            this.TenantIdPanel.Name = "TenantIdPanel";
            this.TenantIdPanel.Size = new System.Drawing.Size(330, 61);
            this.TenantIdPanel.TabIndex = 14;
            // 
            // AddTenantForm
            // 
            this.AcceptButton = this.OkAddTenantButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.CancelAddTenantButton;
            this.ClientSize = new System.Drawing.Size(359, 151);
            this.Controls.Add(this.TenantIdPanel);
            this.Controls.Add(this.CancelAddTenantButton);
            this.Controls.Add(this.OkAddTenantButton);
            this.Controls.Add(this.TitleLabel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AddTenantForm";
            this.Text = "IxviLor Manufacturing - Install Tenant";
            this.Load += new System.EventHandler(this.AddTenantForm_Load);
            this.TenantIdPanel.ResumeLayout(false);
            this.TenantIdPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label TitleLabel;
        internal System.Windows.Forms.Button CancelAddTenantButton;
        internal System.Windows.Forms.Button OkAddTenantButton;
        private System.Windows.Forms.Label TenantIdLabel;
        private System.Windows.Forms.TextBox TenantIdTextBox;
        internal System.Windows.Forms.Button PasteButton;
        private System.Windows.Forms.Panel TenantIdPanel;
        private System.Windows.Forms.ToolTip ToolTip;
    }
}
