using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace TeldaNia
{
    partial class Form1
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.ExitButton = new System.Windows.Forms.Button();
            this.UpdateFWButton = new System.Windows.Forms.Button();
            this.SelectCameraCB = new System.Windows.Forms.ComboBox();
            this.RefreshButton = new System.Windows.Forms.Button();
            this.ModelTB = new System.Windows.Forms.TextBox();
            this.SerialTB = new System.Windows.Forms.TextBox();
            this.FWVersionTB = new System.Windows.Forms.TextBox();
            this.MFGDateTB = new System.Windows.Forms.TextBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.FPGAVersionTB = new System.Windows.Forms.TextBox();
            this.label6 = new System.Windows.Forms.Label();
            this.AdvancedCFGButton = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.HWVersionTB = new System.Windows.Forms.TextBox();
            this.VersionLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ExitButton
            // 
            this.ExitButton.Location = new System.Drawing.Point(288, 324);
            this.ExitButton.Name = "ExitButton";
            this.ExitButton.Size = new System.Drawing.Size(84, 26);
            this.ExitButton.TabIndex = 6;
            this.ExitButton.Text = "Exit";
            this.ExitButton.UseVisualStyleBackColor = true;
            this.ExitButton.Click += new System.EventHandler(this.ExitButton_Click);
            // 
            // UpdateFWButton
            // 
            this.UpdateFWButton.Location = new System.Drawing.Point(237, 131);
            this.UpdateFWButton.Name = "UpdateFWButton";
            this.UpdateFWButton.Size = new System.Drawing.Size(135, 26);
            this.UpdateFWButton.TabIndex = 7;
            this.UpdateFWButton.Text = "Update Firmware >>";
            this.UpdateFWButton.UseVisualStyleBackColor = true;
            this.UpdateFWButton.Click += new System.EventHandler(this.UpdateFWButton_Click);
            // 
            // SelectCameraCB
            // 
            this.SelectCameraCB.FormattingEnabled = true;
            this.SelectCameraCB.Location = new System.Drawing.Point(99, 30);
            this.SelectCameraCB.Name = "SelectCameraCB";
            this.SelectCameraCB.Size = new System.Drawing.Size(85, 21);
            this.SelectCameraCB.TabIndex = 0;
            this.SelectCameraCB.SelectedIndexChanged += new System.EventHandler(this.SelectCameraCB_SelectedIndexChanged);
            // 
            // RefreshButton
            // 
            this.RefreshButton.Location = new System.Drawing.Point(18, 28);
            this.RefreshButton.Name = "RefreshButton";
            this.RefreshButton.Size = new System.Drawing.Size(75, 26);
            this.RefreshButton.TabIndex = 1;
            this.RefreshButton.Text = "Refresh";
            this.RefreshButton.UseVisualStyleBackColor = true;
            this.RefreshButton.Click += new System.EventHandler(this.RefreshButton_Click);
            // 
            // ModelTB
            // 
            this.ModelTB.Enabled = false;
            this.ModelTB.Location = new System.Drawing.Point(99, 97);
            this.ModelTB.Name = "ModelTB";
            this.ModelTB.Size = new System.Drawing.Size(85, 20);
            this.ModelTB.TabIndex = 2;
            // 
            // SerialTB
            // 
            this.SerialTB.Enabled = false;
            this.SerialTB.Location = new System.Drawing.Point(99, 70);
            this.SerialTB.Name = "SerialTB";
            this.SerialTB.Size = new System.Drawing.Size(85, 20);
            this.SerialTB.TabIndex = 3;
            // 
            // FWVersionTB
            // 
            this.FWVersionTB.Enabled = false;
            this.FWVersionTB.Location = new System.Drawing.Point(99, 149);
            this.FWVersionTB.Name = "FWVersionTB";
            this.FWVersionTB.Size = new System.Drawing.Size(85, 20);
            this.FWVersionTB.TabIndex = 4;
            // 
            // MFGDateTB
            // 
            this.MFGDateTB.Enabled = false;
            this.MFGDateTB.Location = new System.Drawing.Point(99, 123);
            this.MFGDateTB.Name = "MFGDateTB";
            this.MFGDateTB.Size = new System.Drawing.Size(85, 20);
            this.MFGDateTB.TabIndex = 5;
            // 
            // pictureBox1
            // 
            this.pictureBox1.Image = ((System.Drawing.Image)(resources.GetObject("pictureBox1.Image")));
            this.pictureBox1.InitialImage = null;
            this.pictureBox1.Location = new System.Drawing.Point(12, 12);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(134, 62);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.pictureBox1.TabIndex = 8;
            this.pictureBox1.TabStop = false;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(57, 100);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(36, 13);
            this.label1.TabIndex = 9;
            this.label1.Text = "Model";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(20, 73);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(73, 13);
            this.label2.TabIndex = 10;
            this.label2.Text = "Serial Number";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(44, 152);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(49, 13);
            this.label3.TabIndex = 11;
            this.label3.Text = "Firmware";
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(3, 126);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(90, 13);
            this.label4.TabIndex = 12;
            this.label4.Text = "Manufactered On";
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 14.25F, System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(152, 29);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(161, 24);
            this.label5.TabIndex = 13;
            this.label5.Text = "Camera Updater";
            // 
            // FPGAVersionTB
            // 
            this.FPGAVersionTB.Enabled = false;
            this.FPGAVersionTB.Location = new System.Drawing.Point(99, 175);
            this.FPGAVersionTB.Name = "FPGAVersionTB";
            this.FPGAVersionTB.Size = new System.Drawing.Size(85, 20);
            this.FPGAVersionTB.TabIndex = 14;
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(25, 179);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(68, 13);
            this.label6.TabIndex = 15;
            this.label6.Text = "FPGA Config";
            // 
            // AdvancedCFGButton
            // 
            this.AdvancedCFGButton.Location = new System.Drawing.Point(237, 274);
            this.AdvancedCFGButton.Name = "AdvancedCFGButton";
            this.AdvancedCFGButton.Size = new System.Drawing.Size(135, 26);
            this.AdvancedCFGButton.TabIndex = 18;
            this.AdvancedCFGButton.Text = "Advanced Configuration";
            this.AdvancedCFGButton.UseVisualStyleBackColor = true;
            this.AdvancedCFGButton.Click += new System.EventHandler(this.AdvancedCFGButton_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.HWVersionTB);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.FPGAVersionTB);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.RefreshButton);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.SelectCameraCB);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.MFGDateTB);
            this.groupBox1.Controls.Add(this.FWVersionTB);
            this.groupBox1.Controls.Add(this.SerialTB);
            this.groupBox1.Controls.Add(this.ModelTB);
            this.groupBox1.Location = new System.Drawing.Point(12, 103);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(209, 247);
            this.groupBox1.TabIndex = 19;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Camera";
            // 
            // label7
            // 
            this.label7.AutoSize = true;
            this.label7.Location = new System.Drawing.Point(27, 204);
            this.label7.Name = "label7";
            this.label7.Size = new System.Drawing.Size(66, 13);
            this.label7.TabIndex = 17;
            this.label7.Text = "PCB Version";
            this.label7.TextAlign = System.Drawing.ContentAlignment.TopRight;
            // 
            // HWVersionTB
            // 
            this.HWVersionTB.Enabled = false;
            this.HWVersionTB.Location = new System.Drawing.Point(99, 201);
            this.HWVersionTB.Name = "HWVersionTB";
            this.HWVersionTB.Size = new System.Drawing.Size(85, 20);
            this.HWVersionTB.TabIndex = 16;
            // 
            // VersionLabel
            // 
            this.VersionLabel.AutoSize = true;
            this.VersionLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.VersionLabel.Location = new System.Drawing.Point(152, 53);
            this.VersionLabel.Name = "VersionLabel";
            this.VersionLabel.Size = new System.Drawing.Size(108, 16);
            this.VersionLabel.TabIndex = 20;
            this.VersionLabel.Text = "Camera Updater";
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(384, 362);
            this.Controls.Add(this.VersionLabel);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.AdvancedCFGButton);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.UpdateFWButton);
            this.Controls.Add(this.ExitButton);
            this.Name = "Form1";
            this.Text = "Select Camera";
            this.Activated += new System.EventHandler(this.Form1_Activated);
            this.Load += new System.EventHandler(this.Form1_Load);
            this.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Form1_MouseClick);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button ExitButton;
        private System.Windows.Forms.Button UpdateFWButton;
        private System.Windows.Forms.ComboBox SelectCameraCB;
        private System.Windows.Forms.Button RefreshButton;
        private System.Windows.Forms.TextBox ModelTB;
        private System.Windows.Forms.TextBox SerialTB;
        private System.Windows.Forms.TextBox FWVersionTB;
        private System.Windows.Forms.TextBox MFGDateTB;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox FPGAVersionTB;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Button AdvancedCFGButton;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox HWVersionTB;
        private System.Windows.Forms.Label VersionLabel;

    }
}
