namespace TeldaNia
{
    partial class AdvConfigForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdvConfigForm));
            this.label5 = new System.Windows.Forms.Label();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.FPGAButton = new System.Windows.Forms.Button();
            this.FeatureButton = new System.Windows.Forms.Button();
            this.BackButton = new System.Windows.Forms.Button();
            this.NextButton = new System.Windows.Forms.Button();
            this.FilterWheelCheckBox = new System.Windows.Forms.CheckBox();
            this.ShutterCheckBox = new System.Windows.Forms.CheckBox();
            this.OverscanCheckBox = new System.Windows.Forms.CheckBox();
            this.AutoZeroCheckBox = new System.Windows.Forms.CheckBox();
            this.LoadEepromFile = new System.Windows.Forms.Button();
            this.loadResButton = new System.Windows.Forms.Button();
            this.saveEEPROMButton = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.SuspendLayout();
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, ((System.Drawing.FontStyle)((System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic))), System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(152, 29);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(161, 24);
            this.label5.TabIndex = 15;
            this.label5.Text = "Camera Updater";
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.InitialImage = null;
            this.pictureBox1.Location = new System.Drawing.Point(12, 12);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(134, 62);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox1.TabIndex = 14;
            this.pictureBox1.TabStop = false;
            // 
            // FPGAButton
            // 
            this.FPGAButton.Location = new System.Drawing.Point(212, 30);
            this.FPGAButton.Name = "FPGAButton";
            this.FPGAButton.Size = new System.Drawing.Size(113, 26);
            this.FPGAButton.TabIndex = 19;
            this.FPGAButton.Text = "Load FPGA CFG";
            this.FPGAButton.UseVisualStyleBackColor = true;
            this.FPGAButton.Click += new System.EventHandler(this.FPGAButton_Click);
            // 
            // FeatureButton
            // 
            this.FeatureButton.Enabled = false;
            this.FeatureButton.Location = new System.Drawing.Point(19, 94);
            this.FeatureButton.Name = "FeatureButton";
            this.FeatureButton.Size = new System.Drawing.Size(113, 26);
            this.FeatureButton.TabIndex = 20;
            this.FeatureButton.Text = "Load Feature File";
            this.FeatureButton.UseVisualStyleBackColor = true;
            this.FeatureButton.Visible = false;
            this.FeatureButton.Click += new System.EventHandler(this.FeatureButton_Click);
            this.FeatureButton.MouseDown += new System.Windows.Forms.MouseEventHandler(this.FeatureButton_MouseDown);
            // 
            // BackButton
            // 
            this.BackButton.Location = new System.Drawing.Point(12, 324);
            this.BackButton.Name = "BackButton";
            this.BackButton.Size = new System.Drawing.Size(84, 26);
            this.BackButton.TabIndex = 21;
            this.BackButton.Text = "<< Back";
            this.BackButton.UseVisualStyleBackColor = true;
            this.BackButton.Click += new System.EventHandler(this.BackButton_Click);
            // 
            // NextButton
            // 
            this.NextButton.Location = new System.Drawing.Point(288, 324);
            this.NextButton.Name = "NextButton";
            this.NextButton.Size = new System.Drawing.Size(84, 26);
            this.NextButton.TabIndex = 22;
            this.NextButton.Text = "Next >>";
            this.NextButton.UseVisualStyleBackColor = true;
            this.NextButton.Click += new System.EventHandler(this.NextButton_Click);
            // 
            // FilterWheelCheckBox
            // 
            this.FilterWheelCheckBox.AutoSize = true;
            this.FilterWheelCheckBox.Location = new System.Drawing.Point(63, 19);
            this.FilterWheelCheckBox.Name = "FilterWheelCheckBox";
            this.FilterWheelCheckBox.Size = new System.Drawing.Size(82, 17);
            this.FilterWheelCheckBox.TabIndex = 23;
            this.FilterWheelCheckBox.Text = "Filter Wheel";
            this.FilterWheelCheckBox.UseVisualStyleBackColor = true;
            this.FilterWheelCheckBox.CheckedChanged += new System.EventHandler(this.FilterWheelCheckBox_CheckedChanged);
            // 
            // ShutterCheckBox
            // 
            this.ShutterCheckBox.AutoSize = true;
            this.ShutterCheckBox.Location = new System.Drawing.Point(63, 51);
            this.ShutterCheckBox.Name = "ShutterCheckBox";
            this.ShutterCheckBox.Size = new System.Drawing.Size(60, 17);
            this.ShutterCheckBox.TabIndex = 24;
            this.ShutterCheckBox.Text = "Shutter";
            this.ShutterCheckBox.UseVisualStyleBackColor = true;
            this.ShutterCheckBox.CheckedChanged += new System.EventHandler(this.ShutterCheckBox_CheckedChanged);
            // 
            // OverscanCheckBox
            // 
            this.OverscanCheckBox.AutoSize = true;
            this.OverscanCheckBox.Location = new System.Drawing.Point(182, 19);
            this.OverscanCheckBox.Name = "OverscanCheckBox";
            this.OverscanCheckBox.Size = new System.Drawing.Size(72, 17);
            this.OverscanCheckBox.TabIndex = 25;
            this.OverscanCheckBox.Text = "Overscan";
            this.OverscanCheckBox.UseVisualStyleBackColor = true;
            this.OverscanCheckBox.CheckedChanged += new System.EventHandler(this.OverscanCheckBox_CheckedChanged);
            // 
            // AutoZeroCheckBox
            // 
            this.AutoZeroCheckBox.AutoSize = true;
            this.AutoZeroCheckBox.Enabled = false;
            this.AutoZeroCheckBox.Location = new System.Drawing.Point(182, 51);
            this.AutoZeroCheckBox.Name = "AutoZeroCheckBox";
            this.AutoZeroCheckBox.Size = new System.Drawing.Size(70, 17);
            this.AutoZeroCheckBox.TabIndex = 26;
            this.AutoZeroCheckBox.Text = "AutoZero";
            this.AutoZeroCheckBox.UseVisualStyleBackColor = true;
            this.AutoZeroCheckBox.Visible = false;
            this.AutoZeroCheckBox.CheckedChanged += new System.EventHandler(this.AutoZeroCheckBox_CheckedChanged);
            // 
            // LoadEepromFile
            // 
            this.LoadEepromFile.Enabled = false;
            this.LoadEepromFile.Location = new System.Drawing.Point(19, 62);
            this.LoadEepromFile.Name = "LoadEepromFile";
            this.LoadEepromFile.Size = new System.Drawing.Size(113, 26);
            this.LoadEepromFile.TabIndex = 27;
            this.LoadEepromFile.Text = "Load EEPROM File";
            this.LoadEepromFile.UseVisualStyleBackColor = true;
            this.LoadEepromFile.Visible = false;
            this.LoadEepromFile.Click += new System.EventHandler(this.LoadEepromFile_Click);
            // 
            // loadResButton
            // 
            this.loadResButton.Enabled = false;
            this.loadResButton.Location = new System.Drawing.Point(212, 94);
            this.loadResButton.Name = "loadResButton";
            this.loadResButton.Size = new System.Drawing.Size(113, 26);
            this.loadResButton.TabIndex = 28;
            this.loadResButton.Text = "Load Resource File";
            this.loadResButton.UseVisualStyleBackColor = true;
            this.loadResButton.Visible = false;
            this.loadResButton.Click += new System.EventHandler(this.loadResButton_Click);
            // 
            // saveEEPROMButton
            // 
            this.saveEEPROMButton.Enabled = false;
            this.saveEEPROMButton.Location = new System.Drawing.Point(19, 30);
            this.saveEEPROMButton.Name = "saveEEPROMButton";
            this.saveEEPROMButton.Size = new System.Drawing.Size(113, 26);
            this.saveEEPROMButton.TabIndex = 29;
            this.saveEEPROMButton.Text = "Save EEPROM";
            this.saveEEPROMButton.UseVisualStyleBackColor = true;
            this.saveEEPROMButton.Visible = false;
            this.saveEEPROMButton.Click += new System.EventHandler(this.saveEEPROMButton_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.ShutterCheckBox);
            this.groupBox1.Controls.Add(this.FilterWheelCheckBox);
            this.groupBox1.Controls.Add(this.AutoZeroCheckBox);
            this.groupBox1.Controls.Add(this.OverscanCheckBox);
            this.groupBox1.Location = new System.Drawing.Point(12, 80);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(360, 82);
            this.groupBox1.TabIndex = 30;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Features";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.saveEEPROMButton);
            this.groupBox2.Controls.Add(this.loadResButton);
            this.groupBox2.Controls.Add(this.LoadEepromFile);
            this.groupBox2.Controls.Add(this.FPGAButton);
            this.groupBox2.Controls.Add(this.FeatureButton);
            this.groupBox2.Location = new System.Drawing.Point(14, 179);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(357, 139);
            this.groupBox2.TabIndex = 31;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Configuration";
            // 
            // AdvConfigForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 362);
            this.Controls.Add(this.NextButton);
            this.Controls.Add(this.BackButton);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox2);
            this.Name = "AdvConfigForm";
            this.Text = "Advanced Configuration";
            this.Activated += new System.EventHandler(this.AdvConfigForm_Activated);
            this.MouseClick += new System.Windows.Forms.MouseEventHandler(this.AdvConfigForm_MouseClick);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Button FPGAButton;
        private System.Windows.Forms.Button FeatureButton;
        private System.Windows.Forms.Button BackButton;
        private System.Windows.Forms.Button NextButton;
        private System.Windows.Forms.CheckBox FilterWheelCheckBox;
        private System.Windows.Forms.CheckBox ShutterCheckBox;
        private System.Windows.Forms.CheckBox OverscanCheckBox;
        private System.Windows.Forms.CheckBox AutoZeroCheckBox;
        private System.Windows.Forms.Button LoadEepromFile;
        private System.Windows.Forms.Button loadResButton;
        private System.Windows.Forms.Button saveEEPROMButton;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
    }
}
