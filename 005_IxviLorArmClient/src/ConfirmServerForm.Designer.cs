namespace IxviLor.Arm.Client
{
    partial class ConfirmServerForm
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

        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ConfirmServerForm));
            this.ResourceGroupsComboBox = new System.Windows.Forms.ComboBox();
            this.OkConfirmationButton = new System.Windows.Forms.Button();
            this.ResourceGroupLabel = new System.Windows.Forms.Label();
            this.CancelConfirmationButton = new System.Windows.Forms.Button();
            this.ResourcesComboBox = new System.Windows.Forms.ComboBox();
            this.ResourceLabel = new System.Windows.Forms.Label();
            this.TitleLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // ResourceGroupsComboBox
            // 
            this.ResourceGroupsComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ResourceGroupsComboBox.FormattingEnabled = true;
            this.ResourceGroupsComboBox.Location = new System.Drawing.Point(131, 52);
            this.ResourceGroupsComboBox.Name = "ResourceGroupsComboBox";
            this.ResourceGroupsComboBox.SelectionChangeCommitted += new System.EventHandler(this.ResourceGroupsComboBox_SelectionChangeCommitted);
            this.ResourceGroupsComboBox.Size = new System.Drawing.Size(215, 21);
            this.ResourceGroupsComboBox.TabIndex = 1;
            // 
            // OkConfirmationButton
            // 
            this.OkConfirmationButton.Location = new System.Drawing.Point(271, 132);
            this.OkConfirmationButton.Name = "OkConfirmationButton";
            this.OkConfirmationButton.Size = new System.Drawing.Size(75, 23);
            this.OkConfirmationButton.TabIndex = 0;
            this.OkConfirmationButton.Text = "OK";
            this.OkConfirmationButton.Click += new System.EventHandler(this.OkConfirmationButton_Click);
            this.OkConfirmationButton.UseVisualStyleBackColor = true;
            // 
            // ResourceGroupLabel
            // 
            this.ResourceGroupLabel.AutoSize = true;
            this.ResourceGroupLabel.Location = new System.Drawing.Point(40, 55);
            this.ResourceGroupLabel.Name = "ResourceGroupLabel";
            this.ResourceGroupLabel.Size = new System.Drawing.Size(85, 13);
            this.ResourceGroupLabel.TabIndex = 2;
            this.ResourceGroupLabel.Text = "Resource Group";
            // 
            // CancelConfirmationButton
            // 
            this.CancelConfirmationButton.Location = new System.Drawing.Point(12, 132);
            this.CancelConfirmationButton.Name = "CancelConfirmationButton";
            this.CancelConfirmationButton.Size = new System.Drawing.Size(75, 23);
            this.CancelConfirmationButton.TabIndex = 3;
            this.CancelConfirmationButton.Text = "Cancel";
            this.CancelConfirmationButton.Click += new System.EventHandler(this.CancelConfirmationButton_Click);
            this.CancelConfirmationButton.UseVisualStyleBackColor = true;
            // 
            // ResourcesComboBox
            // 
            this.ResourcesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ResourcesComboBox.FormattingEnabled = true;
            this.ResourcesComboBox.Location = new System.Drawing.Point(131, 92);
            this.ResourcesComboBox.Name = "ResourcesComboBox";
            this.ResourcesComboBox.Size = new System.Drawing.Size(215, 21);
            this.ResourcesComboBox.TabIndex = 2;
            // 
            // ResourceLabel
            // 
            this.ResourceLabel.AutoSize = true;
            this.ResourceLabel.Location = new System.Drawing.Point(55, 95);
            this.ResourceLabel.Name = "ResourceLabel";
            this.ResourceLabel.Size = new System.Drawing.Size(70, 13);
            this.ResourceLabel.TabIndex = 5;
            this.ResourceLabel.Text = "IxviLor Server";
            // 
            // TitleLabel
            // 
            this.TitleLabel.AutoSize = true;
            this.TitleLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, System.Convert.ToByte(0));
            this.TitleLabel.Location = new System.Drawing.Point(12, 12);
            this.TitleLabel.Name = "TitleLabel";
            this.TitleLabel.Size = new System.Drawing.Size(221, 16);
            this.TitleLabel.TabIndex = 6;
            this.TitleLabel.Text = "Choose the IxviLor Server to update:";
            // 
            // ConfirmServerForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(359, 166);
            this.Controls.Add(this.TitleLabel);
            this.Controls.Add(this.ResourceLabel);
            this.Controls.Add(this.ResourcesComboBox);
            this.Controls.Add(this.CancelConfirmationButton);
            this.Controls.Add(this.ResourceGroupLabel);
            this.Controls.Add(this.OkConfirmationButton);
            this.Controls.Add(this.ResourceGroupsComboBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ConfirmServerForm";
            this.Text = "IxviLor Manufacturing - Confirm Server";
            this.Load += new System.EventHandler(this.ConfirmServerForm_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        internal System.Windows.Forms.ComboBox ResourceGroupsComboBox;
        internal System.Windows.Forms.Button OkConfirmationButton;
        internal System.Windows.Forms.Label ResourceGroupLabel;
        internal System.Windows.Forms.Button CancelConfirmationButton;
        internal System.Windows.Forms.ComboBox ResourcesComboBox;
        internal System.Windows.Forms.Label ResourceLabel;
        internal System.Windows.Forms.Label TitleLabel;
    }
}
