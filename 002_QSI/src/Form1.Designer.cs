namespace QSI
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
            this.components = new System.ComponentModel.Container();
            this.label1 = new System.Windows.Forms.Label();
            this.saveImageButton = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.connectButton = new System.Windows.Forms.Button();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.setupButton = new System.Windows.Forms.Button();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.exposeButton = new System.Windows.Forms.Button();
            this.tempTimer = new System.Windows.Forms.Timer(this.components);
            this.coolerOnCheckBox = new System.Windows.Forms.CheckBox();
            this.label3 = new System.Windows.Forms.Label();
            this.ccdTempUpDown = new System.Windows.Forms.NumericUpDown();
            this.ccdTempTextBox = new System.Windows.Forms.TextBox();
            this.heatsinkTextBox = new System.Windows.Forms.TextBox();
            this.exposureUpDown = new System.Windows.Forms.NumericUpDown();
            this.label4 = new System.Windows.Forms.Label();
            this.openShutterCheckBox = new System.Windows.Forms.CheckBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.westButton = new System.Windows.Forms.Button();
            this.eastButton = new System.Windows.Forms.Button();
            this.southButton = new System.Windows.Forms.Button();
            this.northButton = new System.Windows.Forms.Button();
            this.PowerTextBox = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.label6 = new System.Windows.Forms.Label();
            this.filterWheelComboBox = new System.Windows.Forms.ComboBox();
            this.descTextBox = new System.Windows.Forms.TextBox();
            this.nameTextBox = new System.Windows.Forms.TextBox();
            this.serialTextBox = new System.Windows.Forms.TextBox();
            this.modelNumberTextBox = new System.Windows.Forms.TextBox();
            this.versionTextBox = new System.Windows.Forms.TextBox();
            this.lastExpLabel = new System.Windows.Forms.Label();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.ManualShutterOpenButton = new System.Windows.Forms.Button();
            this.manualShutterCheckBox = new System.Windows.Forms.CheckBox();
            this.TrigGroupBox = new System.Windows.Forms.GroupBox();
            this.LongTrigButton = new System.Windows.Forms.RadioButton();
            this.ShortTrigButton = new System.Windows.Forms.RadioButton();
            this.DisTrigButton = new System.Windows.Forms.RadioButton();
            this.ShutterStatusCheckBox = new System.Windows.Forms.CheckBox();
            this.TrigPolGroupBox = new System.Windows.Forms.GroupBox();
            this.HighToLowButton = new System.Windows.Forms.RadioButton();
            this.LowToHighButton = new System.Windows.Forms.RadioButton();
            this.AbortTriggerButton = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ccdTempUpDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.exposureUpDown)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.TrigGroupBox.SuspendLayout();
            this.TrigPolGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(38, 24);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(59, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "CCD Temp";
            // 
            // saveImageButton
            // 
            this.saveImageButton.Location = new System.Drawing.Point(865, 12);
            this.saveImageButton.Name = "saveImageButton";
            this.saveImageButton.Size = new System.Drawing.Size(75, 23);
            this.saveImageButton.TabIndex = 1;
            this.saveImageButton.Text = "Save Image";
            this.saveImageButton.UseVisualStyleBackColor = true;
            this.saveImageButton.Click += new System.EventHandler(this.saveImageButton_Click);
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(18, 51);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(79, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "Heatsink Temp";
            // 
            // connectButton
            // 
            this.connectButton.Location = new System.Drawing.Point(12, 11);
            this.connectButton.Name = "connectButton";
            this.connectButton.Size = new System.Drawing.Size(75, 23);
            this.connectButton.TabIndex = 3;
            this.connectButton.Text = "Connect";
            this.connectButton.UseVisualStyleBackColor = true;
            this.connectButton.Click += new System.EventHandler(this.connectButton_Click);
            // 
            // pictureBox1
            // 
            this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.pictureBox1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pictureBox1.Location = new System.Drawing.Point(0, 306);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(994, 512);
            this.pictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            this.pictureBox1.TabIndex = 4;
            this.pictureBox1.TabStop = false;
            this.pictureBox1.WaitOnLoad = true;
            // 
            // setupButton
            // 
            this.setupButton.Location = new System.Drawing.Point(93, 11);
            this.setupButton.Name = "setupButton";
            this.setupButton.Size = new System.Drawing.Size(75, 23);
            this.setupButton.TabIndex = 5;
            this.setupButton.Text = "Setup";
            this.setupButton.UseVisualStyleBackColor = true;
            this.setupButton.Click += new System.EventHandler(this.setupButton_Click);
            // 
            // exposeButton
            // 
            this.exposeButton.Enabled = false;
            this.exposeButton.Location = new System.Drawing.Point(6, 18);
            this.exposeButton.Name = "exposeButton";
            this.exposeButton.Size = new System.Drawing.Size(75, 23);
            this.exposeButton.TabIndex = 6;
            this.exposeButton.Text = "Expose";
            this.exposeButton.UseVisualStyleBackColor = true;
            this.exposeButton.Click += new System.EventHandler(this.exposeButton_Click);
            // 
            // tempTimer
            // 
            this.tempTimer.Interval = 1000;
            this.tempTimer.Tick += new System.EventHandler(this.tempTimer_Tick);
            // 
            // coolerOnCheckBox
            // 
            this.coolerOnCheckBox.AutoSize = true;
            this.coolerOnCheckBox.Location = new System.Drawing.Point(164, 50);
            this.coolerOnCheckBox.Name = "coolerOnCheckBox";
            this.coolerOnCheckBox.Size = new System.Drawing.Size(73, 17);
            this.coolerOnCheckBox.TabIndex = 7;
            this.coolerOnCheckBox.Text = "Cooler On";
            this.coolerOnCheckBox.UseVisualStyleBackColor = true;
            this.coolerOnCheckBox.CheckedChanged += new System.EventHandler(this.coolerOnCheckBox_CheckedChanged);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(222, 24);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(83, 13);
            this.label3.TabIndex = 9;
            this.label3.Text = "Cooler Set Point";
            // 
            // ccdTempUpDown
            // 
            this.ccdTempUpDown.DecimalPlaces = 1;
            this.ccdTempUpDown.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.ccdTempUpDown.Location = new System.Drawing.Point(164, 22);
            this.ccdTempUpDown.Maximum = new decimal(new int[] {
            50,
            0,
            0,
            0});
            this.ccdTempUpDown.Minimum = new decimal(new int[] {
            500,
            0,
            0,
            -2147418112});
            this.ccdTempUpDown.Name = "ccdTempUpDown";
            this.ccdTempUpDown.Size = new System.Drawing.Size(52, 20);
            this.ccdTempUpDown.TabIndex = 10;
            this.ccdTempUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.ccdTempUpDown.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.ccdTempUpDown.ValueChanged += new System.EventHandler(this.ccdTempUpDown_ValueChanged);
            // 
            // ccdTempTextBox
            // 
            this.ccdTempTextBox.Enabled = false;
            this.ccdTempTextBox.Location = new System.Drawing.Point(103, 22);
            this.ccdTempTextBox.Name = "ccdTempTextBox";
            this.ccdTempTextBox.Size = new System.Drawing.Size(52, 20);
            this.ccdTempTextBox.TabIndex = 11;
            this.ccdTempTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // heatsinkTextBox
            // 
            this.heatsinkTextBox.Enabled = false;
            this.heatsinkTextBox.Location = new System.Drawing.Point(103, 48);
            this.heatsinkTextBox.Name = "heatsinkTextBox";
            this.heatsinkTextBox.Size = new System.Drawing.Size(52, 20);
            this.heatsinkTextBox.TabIndex = 12;
            this.heatsinkTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // exposureUpDown
            // 
            this.exposureUpDown.DecimalPlaces = 2;
            this.exposureUpDown.Increment = new decimal(new int[] {
            1,
            0,
            0,
            131072});
            this.exposureUpDown.Location = new System.Drawing.Point(87, 21);
            this.exposureUpDown.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.exposureUpDown.Name = "exposureUpDown";
            this.exposureUpDown.Size = new System.Drawing.Size(64, 20);
            this.exposureUpDown.TabIndex = 13;
            this.exposureUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.exposureUpDown.Value = new decimal(new int[] {
            5,
            0,
            0,
            65536});
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(157, 26);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(47, 13);
            this.label4.TabIndex = 14;
            this.label4.Text = "Duration";
            // 
            // openShutterCheckBox
            // 
            this.openShutterCheckBox.AutoSize = true;
            this.openShutterCheckBox.Location = new System.Drawing.Point(99, 50);
            this.openShutterCheckBox.Name = "openShutterCheckBox";
            this.openShutterCheckBox.Size = new System.Drawing.Size(89, 17);
            this.openShutterCheckBox.TabIndex = 15;
            this.openShutterCheckBox.Text = "Open Shutter";
            this.openShutterCheckBox.UseVisualStyleBackColor = true;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.westButton);
            this.groupBox1.Controls.Add(this.eastButton);
            this.groupBox1.Controls.Add(this.southButton);
            this.groupBox1.Controls.Add(this.northButton);
            this.groupBox1.Location = new System.Drawing.Point(748, 11);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(107, 130);
            this.groupBox1.TabIndex = 16;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Guider";
            // 
            // westButton
            // 
            this.westButton.Enabled = false;
            this.westButton.Location = new System.Drawing.Point(18, 51);
            this.westButton.Name = "westButton";
            this.westButton.Size = new System.Drawing.Size(26, 22);
            this.westButton.TabIndex = 17;
            this.westButton.Text = "W";
            this.westButton.UseVisualStyleBackColor = true;
            this.westButton.MouseDown += new System.Windows.Forms.MouseEventHandler(this.westButton_MouseDown);
            this.westButton.MouseUp += new System.Windows.Forms.MouseEventHandler(this.westButton_MouseUp);
            // 
            // eastButton
            // 
            this.eastButton.Enabled = false;
            this.eastButton.Location = new System.Drawing.Point(65, 51);
            this.eastButton.Name = "eastButton";
            this.eastButton.Size = new System.Drawing.Size(26, 22);
            this.eastButton.TabIndex = 17;
            this.eastButton.Text = "E";
            this.eastButton.UseVisualStyleBackColor = true;
            this.eastButton.MouseDown += new System.Windows.Forms.MouseEventHandler(this.eastButton_MouseDown);
            this.eastButton.MouseUp += new System.Windows.Forms.MouseEventHandler(this.eastButton_MouseUp);
            // 
            // southButton
            // 
            this.southButton.Enabled = false;
            this.southButton.Location = new System.Drawing.Point(42, 71);
            this.southButton.Name = "southButton";
            this.southButton.Size = new System.Drawing.Size(26, 22);
            this.southButton.TabIndex = 1;
            this.southButton.Text = "S";
            this.southButton.UseVisualStyleBackColor = true;
            this.southButton.MouseDown += new System.Windows.Forms.MouseEventHandler(this.southButton_MouseDown);
            this.southButton.MouseUp += new System.Windows.Forms.MouseEventHandler(this.southButton_MouseUp);
            // 
            // northButton
            // 
            this.northButton.Enabled = false;
            this.northButton.Location = new System.Drawing.Point(42, 31);
            this.northButton.Name = "northButton";
            this.northButton.Size = new System.Drawing.Size(26, 22);
            this.northButton.TabIndex = 0;
            this.northButton.Text = "N";
            this.northButton.UseVisualStyleBackColor = true;
            this.northButton.MouseDown += new System.Windows.Forms.MouseEventHandler(this.northButton_MouseDown);
            this.northButton.MouseUp += new System.Windows.Forms.MouseEventHandler(this.northButton_MouseUp);
            // 
            // PowerTextBox
            // 
            this.PowerTextBox.Enabled = false;
            this.PowerTextBox.Location = new System.Drawing.Point(103, 77);
            this.PowerTextBox.Name = "PowerTextBox";
            this.PowerTextBox.Size = new System.Drawing.Size(52, 20);
            this.PowerTextBox.TabIndex = 17;
            this.PowerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(27, 80);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(70, 13);
            this.label5.TabIndex = 18;
            this.label5.Text = "Cooler Power";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.label5);
            this.groupBox2.Controls.Add(this.PowerTextBox);
            this.groupBox2.Controls.Add(this.heatsinkTextBox);
            this.groupBox2.Controls.Add(this.ccdTempTextBox);
            this.groupBox2.Controls.Add(this.ccdTempUpDown);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.coolerOnCheckBox);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.label1);
            this.groupBox2.Location = new System.Drawing.Point(206, 11);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(311, 130);
            this.groupBox2.TabIndex = 19;
            this.groupBox2.TabStop = false;
            this.groupBox2.Text = "Cooler";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.label6);
            this.groupBox3.Controls.Add(this.filterWheelComboBox);
            this.groupBox3.Controls.Add(this.openShutterCheckBox);
            this.groupBox3.Controls.Add(this.label4);
            this.groupBox3.Controls.Add(this.exposureUpDown);
            this.groupBox3.Controls.Add(this.exposeButton);
            this.groupBox3.Location = new System.Drawing.Point(522, 11);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(220, 130);
            this.groupBox3.TabIndex = 20;
            this.groupBox3.TabStop = false;
            this.groupBox3.Text = "Exposure";
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Location = new System.Drawing.Point(27, 89);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(29, 13);
            this.label6.TabIndex = 22;
            this.label6.Text = "Filter";
            // 
            // filterWheelComboBox
            // 
            this.filterWheelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.filterWheelComboBox.Enabled = false;
            this.filterWheelComboBox.FormattingEnabled = true;
            this.filterWheelComboBox.Location = new System.Drawing.Point(84, 86);
            this.filterWheelComboBox.Name = "filterWheelComboBox";
            this.filterWheelComboBox.Size = new System.Drawing.Size(120, 21);
            this.filterWheelComboBox.TabIndex = 21;
            this.filterWheelComboBox.SelectedIndexChanged += new System.EventHandler(this.filterWheelComboBox_SelectedIndexChanged);
            // 
            // descTextBox
            // 
            this.descTextBox.Enabled = false;
            this.descTextBox.Location = new System.Drawing.Point(12, 40);
            this.descTextBox.Name = "descTextBox";
            this.descTextBox.Size = new System.Drawing.Size(156, 20);
            this.descTextBox.TabIndex = 21;
            // 
            // nameTextBox
            // 
            this.nameTextBox.Enabled = false;
            this.nameTextBox.Location = new System.Drawing.Point(12, 66);
            this.nameTextBox.Name = "nameTextBox";
            this.nameTextBox.Size = new System.Drawing.Size(156, 20);
            this.nameTextBox.TabIndex = 22;
            // 
            // serialTextBox
            // 
            this.serialTextBox.Enabled = false;
            this.serialTextBox.Location = new System.Drawing.Point(12, 91);
            this.serialTextBox.Name = "serialTextBox";
            this.serialTextBox.Size = new System.Drawing.Size(156, 20);
            this.serialTextBox.TabIndex = 23;
            // 
            // modelNumberTextBox
            // 
            this.modelNumberTextBox.Enabled = false;
            this.modelNumberTextBox.Location = new System.Drawing.Point(12, 117);
            this.modelNumberTextBox.Name = "modelNumberTextBox";
            this.modelNumberTextBox.Size = new System.Drawing.Size(156, 20);
            this.modelNumberTextBox.TabIndex = 24;
            // 
            // versionTextBox
            // 
            this.versionTextBox.Enabled = false;
            this.versionTextBox.Location = new System.Drawing.Point(12, 143);
            this.versionTextBox.Name = "versionTextBox";
            this.versionTextBox.Size = new System.Drawing.Size(156, 20);
            this.versionTextBox.TabIndex = 25;
            // 
            // lastExpLabel
            // 
            this.lastExpLabel.AutoSize = true;
            this.lastExpLabel.Location = new System.Drawing.Point(206, 158);
            this.lastExpLabel.Name = "lastExpLabel";
            this.lastExpLabel.Size = new System.Drawing.Size(0, 13);
            this.lastExpLabel.TabIndex = 26;
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.ManualShutterOpenButton);
            this.groupBox4.Controls.Add(this.manualShutterCheckBox);
            this.groupBox4.Location = new System.Drawing.Point(870, 49);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(112, 92);
            this.groupBox4.TabIndex = 27;
            this.groupBox4.TabStop = false;
            this.groupBox4.Text = "Shutter Control";
            // 
            // ManualShutterOpenButton
            // 
            this.ManualShutterOpenButton.Enabled = false;
            this.ManualShutterOpenButton.Location = new System.Drawing.Point(21, 48);
            this.ManualShutterOpenButton.Name = "ManualShutterOpenButton";
            this.ManualShutterOpenButton.Size = new System.Drawing.Size(75, 23);
            this.ManualShutterOpenButton.TabIndex = 1;
            this.ManualShutterOpenButton.Text = "Open";
            this.ManualShutterOpenButton.UseVisualStyleBackColor = true;
            this.ManualShutterOpenButton.Click += new System.EventHandler(this.ManualShutterOpenButton_Click);
            // 
            // manualShutterCheckBox
            // 
            this.manualShutterCheckBox.AutoSize = true;
            this.manualShutterCheckBox.Enabled = false;
            this.manualShutterCheckBox.Location = new System.Drawing.Point(11, 24);
            this.manualShutterCheckBox.Name = "manualShutterCheckBox";
            this.manualShutterCheckBox.Size = new System.Drawing.Size(98, 17);
            this.manualShutterCheckBox.TabIndex = 0;
            this.manualShutterCheckBox.Text = "Manual Shutter";
            this.manualShutterCheckBox.UseVisualStyleBackColor = true;
            this.manualShutterCheckBox.CheckedChanged += new System.EventHandler(this.manualShutterCheckBox_CheckedChanged);
            // 
            // TrigGroupBox
            // 
            this.TrigGroupBox.Controls.Add(this.LongTrigButton);
            this.TrigGroupBox.Controls.Add(this.ShortTrigButton);
            this.TrigGroupBox.Controls.Add(this.DisTrigButton);
            this.TrigGroupBox.Location = new System.Drawing.Point(208, 147);
            this.TrigGroupBox.Name = "TrigGroupBox";
            this.TrigGroupBox.Size = new System.Drawing.Size(153, 123);
            this.TrigGroupBox.TabIndex = 28;
            this.TrigGroupBox.TabStop = false;
            this.TrigGroupBox.Text = "External Trigger Input";
            // 
            // LongTrigButton
            // 
            this.LongTrigButton.AutoSize = true;
            this.LongTrigButton.Location = new System.Drawing.Point(10, 79);
            this.LongTrigButton.Name = "LongTrigButton";
            this.LongTrigButton.Size = new System.Drawing.Size(110, 17);
            this.LongTrigButton.TabIndex = 2;
            this.LongTrigButton.Text = "Long Wait Trigger";
            this.LongTrigButton.UseVisualStyleBackColor = true;
            this.LongTrigButton.CheckedChanged += new System.EventHandler(this.LongTrigButton_CheckedChanged);
            // 
            // ShortTrigButton
            // 
            this.ShortTrigButton.AutoSize = true;
            this.ShortTrigButton.Location = new System.Drawing.Point(10, 56);
            this.ShortTrigButton.Name = "ShortTrigButton";
            this.ShortTrigButton.Size = new System.Drawing.Size(111, 17);
            this.ShortTrigButton.TabIndex = 1;
            this.ShortTrigButton.Text = "Short Wait Trigger";
            this.ShortTrigButton.UseVisualStyleBackColor = true;
            this.ShortTrigButton.CheckedChanged += new System.EventHandler(this.ShortTrigButton_CheckedChanged);
            // 
            // DisTrigButton
            // 
            this.DisTrigButton.AutoSize = true;
            this.DisTrigButton.Checked = true;
            this.DisTrigButton.Location = new System.Drawing.Point(10, 33);
            this.DisTrigButton.Name = "DisTrigButton";
            this.DisTrigButton.Size = new System.Drawing.Size(102, 17);
            this.DisTrigButton.TabIndex = 0;
            this.DisTrigButton.TabStop = true;
            this.DisTrigButton.Text = "Trigger Disabled";
            this.DisTrigButton.UseVisualStyleBackColor = true;
            this.DisTrigButton.CheckedChanged += new System.EventHandler(this.DisTrigButton_CheckedChanged);
            // 
            // ShutterStatusCheckBox
            // 
            this.ShutterStatusCheckBox.AutoSize = true;
            this.ShutterStatusCheckBox.Location = new System.Drawing.Point(529, 158);
            this.ShutterStatusCheckBox.Name = "ShutterStatusCheckBox";
            this.ShutterStatusCheckBox.Size = new System.Drawing.Size(128, 17);
            this.ShutterStatusCheckBox.TabIndex = 3;
            this.ShutterStatusCheckBox.Text = "Shutter Status Output";
            this.ShutterStatusCheckBox.UseVisualStyleBackColor = true;
            this.ShutterStatusCheckBox.CheckedChanged += new System.EventHandler(this.ShutterStatusCheckBox_CheckedChanged);
            // 
            // TrigPolGroupBox
            // 
            this.TrigPolGroupBox.Controls.Add(this.LowToHighButton);
            this.TrigPolGroupBox.Controls.Add(this.HighToLowButton);
            this.TrigPolGroupBox.Location = new System.Drawing.Point(370, 147);
            this.TrigPolGroupBox.Name = "TrigPolGroupBox";
            this.TrigPolGroupBox.Size = new System.Drawing.Size(146, 122);
            this.TrigPolGroupBox.TabIndex = 29;
            this.TrigPolGroupBox.TabStop = false;
            this.TrigPolGroupBox.Text = "Ext Trigger Polarity";
            // 
            // HighToLowButton
            // 
            this.HighToLowButton.AutoSize = true;
            this.HighToLowButton.Checked = true;
            this.HighToLowButton.Location = new System.Drawing.Point(7, 33);
            this.HighToLowButton.Name = "HighToLowButton";
            this.HighToLowButton.Size = new System.Drawing.Size(82, 17);
            this.HighToLowButton.TabIndex = 0;
            this.HighToLowButton.TabStop = true;
            this.HighToLowButton.Text = "High to Low";
            this.HighToLowButton.UseVisualStyleBackColor = true;
            this.HighToLowButton.CheckedChanged += new System.EventHandler(this.HighToLowButton_CheckedChanged);
            // 
            // LowToHighButton
            // 
            this.LowToHighButton.AutoSize = true;
            this.LowToHighButton.Location = new System.Drawing.Point(7, 57);
            this.LowToHighButton.Name = "LowToHighButton";
            this.LowToHighButton.Size = new System.Drawing.Size(82, 17);
            this.LowToHighButton.TabIndex = 1;
            this.LowToHighButton.Text = "Low to High";
            this.LowToHighButton.UseVisualStyleBackColor = true;
            this.LowToHighButton.CheckedChanged += new System.EventHandler(this.LowToHighButton_CheckedChanged);
            // 
            // AbortTriggerButton
            // 
            this.AbortTriggerButton.Location = new System.Drawing.Point(529, 201);
            this.AbortTriggerButton.Name = "AbortTriggerButton";
            this.AbortTriggerButton.Size = new System.Drawing.Size(164, 23);
            this.AbortTriggerButton.TabIndex = 30;
            this.AbortTriggerButton.Text = "Terminate Pending Trigger";
            this.AbortTriggerButton.UseVisualStyleBackColor = true;
            this.AbortTriggerButton.Click += new System.EventHandler(this.AbortTriggerButton_Click);
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(994, 818);
            this.Controls.Add(this.AbortTriggerButton);
            this.Controls.Add(this.TrigPolGroupBox);
            this.Controls.Add(this.ShutterStatusCheckBox);
            this.Controls.Add(this.TrigGroupBox);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.lastExpLabel);
            this.Controls.Add(this.versionTextBox);
            this.Controls.Add(this.modelNumberTextBox);
            this.Controls.Add(this.serialTextBox);
            this.Controls.Add(this.nameTextBox);
            this.Controls.Add(this.descTextBox);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.setupButton);
            this.Controls.Add(this.connectButton);
            this.Controls.Add(this.saveImageButton);
            this.Controls.Add(this.pictureBox1);
            this.Name = "Form1";
            this.Text = "Form1";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ccdTempUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.exposureUpDown)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.TrigGroupBox.ResumeLayout(false);
            this.TrigGroupBox.PerformLayout();
            this.TrigPolGroupBox.ResumeLayout(false);
            this.TrigPolGroupBox.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button saveImageButton;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button connectButton;
        private System.Windows.Forms.PictureBox pictureBox1;
        private System.Windows.Forms.Button setupButton;
        private System.Windows.Forms.SaveFileDialog saveFileDialog;
        private System.Windows.Forms.Button exposeButton;
        private System.Windows.Forms.Timer tempTimer;
        private System.Windows.Forms.CheckBox coolerOnCheckBox;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown ccdTempUpDown;
        private System.Windows.Forms.TextBox ccdTempTextBox;
        private System.Windows.Forms.TextBox heatsinkTextBox;
        private System.Windows.Forms.NumericUpDown exposureUpDown;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.CheckBox openShutterCheckBox;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button westButton;
        private System.Windows.Forms.Button eastButton;
        private System.Windows.Forms.Button southButton;
        private System.Windows.Forms.Button northButton;
        private System.Windows.Forms.TextBox PowerTextBox;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.ComboBox filterWheelComboBox;
        private System.Windows.Forms.TextBox descTextBox;
        private System.Windows.Forms.TextBox nameTextBox;
        private System.Windows.Forms.TextBox serialTextBox;
        private System.Windows.Forms.TextBox modelNumberTextBox;
        private System.Windows.Forms.TextBox versionTextBox;
        private System.Windows.Forms.Label lastExpLabel;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.CheckBox manualShutterCheckBox;
        private System.Windows.Forms.Button ManualShutterOpenButton;
        private System.Windows.Forms.GroupBox TrigGroupBox;
        private System.Windows.Forms.RadioButton LongTrigButton;
        private System.Windows.Forms.RadioButton ShortTrigButton;
        private System.Windows.Forms.RadioButton DisTrigButton;
        private System.Windows.Forms.CheckBox ShutterStatusCheckBox;
        private System.Windows.Forms.GroupBox TrigPolGroupBox;
        private System.Windows.Forms.RadioButton LowToHighButton;
        private System.Windows.Forms.RadioButton HighToLowButton;
        private System.Windows.Forms.Button AbortTriggerButton;
    }
}
