namespace TeldaNia
{
    partial class RebootForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.RebootLabel = new System.Windows.Forms.Label();
            this.RebootButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // RebootLabel
            // 
            this.RebootLabel.AutoSize = true;
            this.RebootLabel.Location = new System.Drawing.Point(12, 40);
            this.RebootLabel.Name = "RebootLabel";
            this.RebootLabel.Size = new System.Drawing.Size(250, 13);
            this.RebootLabel.TabIndex = 0;
            this.RebootLabel.Text = "Reboot the camera to run its new settings.";
            // 
            // RebootButton
            // 
            this.RebootButton.Location = new System.Drawing.Point(270, 324);
            this.RebootButton.Name = "RebootButton";
            this.RebootButton.Size = new System.Drawing.Size(102, 26);
            this.RebootButton.TabIndex = 1;
            this.RebootButton.Text = "Reboot Camera";
            this.RebootButton.UseVisualStyleBackColor = true;
            this.RebootButton.Click += new System.EventHandler(this.RebootButton_Click);
            // 
            // RebootForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 362);
            this.Controls.Add(this.RebootButton);
            this.Controls.Add(this.RebootLabel);
            this.Name = "RebootForm";
            this.Text = "Reboot Camera";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label RebootLabel;
        private System.Windows.Forms.Button RebootButton;
    }
}
