<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer = Nothing

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.label1 = New System.Windows.Forms.Label()
        Me.saveImageButton = New System.Windows.Forms.Button()
        Me.label2 = New System.Windows.Forms.Label()
        Me.connectButton = New System.Windows.Forms.Button()
        Me.pictureBox1 = New System.Windows.Forms.PictureBox()
        Me.setupButton = New System.Windows.Forms.Button()
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.exposeButton = New System.Windows.Forms.Button()
        Me.tempTimer = New System.Windows.Forms.Timer(Me.components)
        Me.coolerOnCheckBox = New System.Windows.Forms.CheckBox()
        Me.label3 = New System.Windows.Forms.Label()
        Me.ccdTempUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ccdTempTextBox = New System.Windows.Forms.TextBox()
        Me.heatsinkTextBox = New System.Windows.Forms.TextBox()
        Me.exposureUpDown = New System.Windows.Forms.NumericUpDown()
        Me.label4 = New System.Windows.Forms.Label()
        Me.openShutterCheckBox = New System.Windows.Forms.CheckBox()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.westButton = New System.Windows.Forms.Button()
        Me.eastButton = New System.Windows.Forms.Button()
        Me.southButton = New System.Windows.Forms.Button()
        Me.northButton = New System.Windows.Forms.Button()
        Me.PowerTextBox = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.groupBox3 = New System.Windows.Forms.GroupBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.filterWheelComboBox = New System.Windows.Forms.ComboBox()
        Me.descTextBox = New System.Windows.Forms.TextBox()
        Me.nameTextBox = New System.Windows.Forms.TextBox()
        Me.serialTextBox = New System.Windows.Forms.TextBox()
        Me.modelNumberTextBox = New System.Windows.Forms.TextBox()
        Me.versionTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ManualShutterCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShutterControlButton = New System.Windows.Forms.Button()
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ccdTempUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.exposureUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBox1.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.groupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(38, 24)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(59, 13)
        Me.label1.TabIndex = 0
        Me.label1.Text = "CCD Temp"
        '
        'saveImageButton
        '
        Me.saveImageButton.Location = New System.Drawing.Point(865, 12)
        Me.saveImageButton.Name = "saveImageButton"
        Me.saveImageButton.Size = New System.Drawing.Size(75, 23)
        Me.saveImageButton.TabIndex = 1
        Me.saveImageButton.Text = "Save Image"
        Me.saveImageButton.UseVisualStyleBackColor = True
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(18, 51)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(79, 13)
        Me.label2.TabIndex = 2
        Me.label2.Text = "Heatsink Temp"
        '
        'connectButton
        '
        Me.connectButton.Location = New System.Drawing.Point(12, 11)
        Me.connectButton.Name = "connectButton"
        Me.connectButton.Size = New System.Drawing.Size(75, 23)
        Me.connectButton.TabIndex = 3
        Me.connectButton.Text = "Connect"
        Me.connectButton.UseVisualStyleBackColor = True
        '
        'pictureBox1
        '
        Me.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pictureBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pictureBox1.Location = New System.Drawing.Point(0, 190)
        Me.pictureBox1.Name = "pictureBox1"
        Me.pictureBox1.Size = New System.Drawing.Size(994, 512)
        Me.pictureBox1.TabIndex = 4
        Me.pictureBox1.TabStop = False
        Me.pictureBox1.WaitOnLoad = True
        '
        'setupButton
        '
        Me.setupButton.Location = New System.Drawing.Point(93, 11)
        Me.setupButton.Name = "setupButton"
        Me.setupButton.Size = New System.Drawing.Size(75, 23)
        Me.setupButton.TabIndex = 5
        Me.setupButton.Text = "Setup"
        Me.setupButton.UseVisualStyleBackColor = True
        '
        'exposeButton
        '
        Me.exposeButton.Enabled = False
        Me.exposeButton.Location = New System.Drawing.Point(6, 18)
        Me.exposeButton.Name = "exposeButton"
        Me.exposeButton.Size = New System.Drawing.Size(75, 23)
        Me.exposeButton.TabIndex = 6
        Me.exposeButton.Text = "Expose"
        Me.exposeButton.UseVisualStyleBackColor = True
        '
        'tempTimer
        '
        Me.tempTimer.Interval = 1000
        '
        'coolerOnCheckBox
        '
        Me.coolerOnCheckBox.AutoSize = True
        Me.coolerOnCheckBox.Location = New System.Drawing.Point(164, 50)
        Me.coolerOnCheckBox.Name = "coolerOnCheckBox"
        Me.coolerOnCheckBox.Size = New System.Drawing.Size(73, 17)
        Me.coolerOnCheckBox.TabIndex = 7
        Me.coolerOnCheckBox.Text = "Cooler On"
        Me.coolerOnCheckBox.UseVisualStyleBackColor = True
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(222, 24)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(83, 13)
        Me.label3.TabIndex = 9
        Me.label3.Text = "Cooler Set Point"
        '
        'ccdTempUpDown
        '
        Me.ccdTempUpDown.DecimalPlaces = 1
        Me.ccdTempUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.ccdTempUpDown.Location = New System.Drawing.Point(164, 22)
        Me.ccdTempUpDown.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.ccdTempUpDown.Minimum = New Decimal(New Integer() {500, 0, 0, -2147418112})
        Me.ccdTempUpDown.Name = "ccdTempUpDown"
        Me.ccdTempUpDown.Size = New System.Drawing.Size(52, 20)
        Me.ccdTempUpDown.TabIndex = 10
        Me.ccdTempUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ccdTempTextBox
        '
        Me.ccdTempTextBox.Enabled = False
        Me.ccdTempTextBox.Location = New System.Drawing.Point(103, 22)
        Me.ccdTempTextBox.Name = "ccdTempTextBox"
        Me.ccdTempTextBox.Size = New System.Drawing.Size(52, 20)
        Me.ccdTempTextBox.TabIndex = 11
        Me.ccdTempTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'heatsinkTextBox
        '
        Me.heatsinkTextBox.Enabled = False
        Me.heatsinkTextBox.Location = New System.Drawing.Point(103, 48)
        Me.heatsinkTextBox.Name = "heatsinkTextBox"
        Me.heatsinkTextBox.Size = New System.Drawing.Size(52, 20)
        Me.heatsinkTextBox.TabIndex = 12
        Me.heatsinkTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'exposureUpDown
        '
        Me.exposureUpDown.DecimalPlaces = 2
        Me.exposureUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.exposureUpDown.Location = New System.Drawing.Point(99, 21)
        Me.exposureUpDown.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.exposureUpDown.Name = "exposureUpDown"
        Me.exposureUpDown.Size = New System.Drawing.Size(52, 20)
        Me.exposureUpDown.TabIndex = 13
        Me.exposureUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.exposureUpDown.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(157, 26)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(47, 13)
        Me.label4.TabIndex = 14
        Me.label4.Text = "Duration"
        '
        'openShutterCheckBox
        '
        Me.openShutterCheckBox.AutoSize = True
        Me.openShutterCheckBox.Location = New System.Drawing.Point(99, 50)
        Me.openShutterCheckBox.Name = "openShutterCheckBox"
        Me.openShutterCheckBox.Size = New System.Drawing.Size(89, 17)
        Me.openShutterCheckBox.TabIndex = 15
        Me.openShutterCheckBox.Text = "Open Shutter"
        Me.openShutterCheckBox.UseVisualStyleBackColor = True
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.westButton)
        Me.groupBox1.Controls.Add(Me.eastButton)
        Me.groupBox1.Controls.Add(Me.southButton)
        Me.groupBox1.Controls.Add(Me.northButton)
        Me.groupBox1.Location = New System.Drawing.Point(748, 11)
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.Size = New System.Drawing.Size(107, 130)
        Me.groupBox1.TabIndex = 16
        Me.groupBox1.TabStop = False
        Me.groupBox1.Text = "Guider"
        '
        'westButton
        '
        Me.westButton.Enabled = False
        Me.westButton.Location = New System.Drawing.Point(18, 51)
        Me.westButton.Name = "westButton"
        Me.westButton.Size = New System.Drawing.Size(26, 22)
        Me.westButton.TabIndex = 17
        Me.westButton.Text = "W"
        Me.westButton.UseVisualStyleBackColor = True
        '
        'eastButton
        '
        Me.eastButton.Enabled = False
        Me.eastButton.Location = New System.Drawing.Point(65, 51)
        Me.eastButton.Name = "eastButton"
        Me.eastButton.Size = New System.Drawing.Size(26, 22)
        Me.eastButton.TabIndex = 17
        Me.eastButton.Text = "E"
        Me.eastButton.UseVisualStyleBackColor = True
        '
        'southButton
        '
        Me.southButton.Enabled = False
        Me.southButton.Location = New System.Drawing.Point(42, 71)
        Me.southButton.Name = "southButton"
        Me.southButton.Size = New System.Drawing.Size(26, 22)
        Me.southButton.TabIndex = 1
        Me.southButton.Text = "S"
        Me.southButton.UseVisualStyleBackColor = True
        '
        'northButton
        '
        Me.northButton.Enabled = False
        Me.northButton.Location = New System.Drawing.Point(42, 31)
        Me.northButton.Name = "northButton"
        Me.northButton.Size = New System.Drawing.Size(26, 22)
        Me.northButton.TabIndex = 0
        Me.northButton.Text = "N"
        Me.northButton.UseVisualStyleBackColor = True
        '
        'PowerTextBox
        '
        Me.PowerTextBox.Enabled = False
        Me.PowerTextBox.Location = New System.Drawing.Point(103, 77)
        Me.PowerTextBox.Name = "PowerTextBox"
        Me.PowerTextBox.Size = New System.Drawing.Size(52, 20)
        Me.PowerTextBox.TabIndex = 17
        Me.PowerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(27, 80)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(70, 13)
        Me.label5.TabIndex = 18
        Me.label5.Text = "Cooler Power"
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.label5)
        Me.groupBox2.Controls.Add(Me.PowerTextBox)
        Me.groupBox2.Controls.Add(Me.heatsinkTextBox)
        Me.groupBox2.Controls.Add(Me.ccdTempTextBox)
        Me.groupBox2.Controls.Add(Me.ccdTempUpDown)
        Me.groupBox2.Controls.Add(Me.label3)
        Me.groupBox2.Controls.Add(Me.coolerOnCheckBox)
        Me.groupBox2.Controls.Add(Me.label2)
        Me.groupBox2.Controls.Add(Me.label1)
        Me.groupBox2.Location = New System.Drawing.Point(206, 11)
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.Size = New System.Drawing.Size(311, 130)
        Me.groupBox2.TabIndex = 19
        Me.groupBox2.TabStop = False
        Me.groupBox2.Text = "Cooler"
        '
        'groupBox3
        '
        Me.groupBox3.Controls.Add(Me.label6)
        Me.groupBox3.Controls.Add(Me.filterWheelComboBox)
        Me.groupBox3.Controls.Add(Me.openShutterCheckBox)
        Me.groupBox3.Controls.Add(Me.label4)
        Me.groupBox3.Controls.Add(Me.exposureUpDown)
        Me.groupBox3.Controls.Add(Me.exposeButton)
        Me.groupBox3.Location = New System.Drawing.Point(522, 11)
        Me.groupBox3.Name = "groupBox3"
        Me.groupBox3.Size = New System.Drawing.Size(220, 130)
        Me.groupBox3.TabIndex = 20
        Me.groupBox3.TabStop = False
        Me.groupBox3.Text = "Exposure"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(27, 89)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(29, 13)
        Me.label6.TabIndex = 22
        Me.label6.Text = "Filter"
        '
        'filterWheelComboBox
        '
        Me.filterWheelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.filterWheelComboBox.Enabled = False
        Me.filterWheelComboBox.FormattingEnabled = True
        Me.filterWheelComboBox.Location = New System.Drawing.Point(84, 86)
        Me.filterWheelComboBox.Name = "filterWheelComboBox"
        Me.filterWheelComboBox.Size = New System.Drawing.Size(120, 21)
        Me.filterWheelComboBox.TabIndex = 21
        '
        'descTextBox
        '
        Me.descTextBox.Enabled = False
        Me.descTextBox.Location = New System.Drawing.Point(12, 40)
        Me.descTextBox.Name = "descTextBox"
        Me.descTextBox.Size = New System.Drawing.Size(156, 20)
        Me.descTextBox.TabIndex = 21
        '
        'nameTextBox
        '
        Me.nameTextBox.Enabled = False
        Me.nameTextBox.Location = New System.Drawing.Point(12, 66)
        Me.nameTextBox.Name = "nameTextBox"
        Me.nameTextBox.Size = New System.Drawing.Size(156, 20)
        Me.nameTextBox.TabIndex = 22
        '
        'serialTextBox
        '
        Me.serialTextBox.Enabled = False
        Me.serialTextBox.Location = New System.Drawing.Point(12, 91)
        Me.serialTextBox.Name = "serialTextBox"
        Me.serialTextBox.Size = New System.Drawing.Size(156, 20)
        Me.serialTextBox.TabIndex = 23
        '
        'modelNumberTextBox
        '
        Me.modelNumberTextBox.Enabled = False
        Me.modelNumberTextBox.Location = New System.Drawing.Point(12, 117)
        Me.modelNumberTextBox.Name = "modelNumberTextBox"
        Me.modelNumberTextBox.Size = New System.Drawing.Size(156, 20)
        Me.modelNumberTextBox.TabIndex = 24
        '
        'versionTextBox
        '
        Me.versionTextBox.Enabled = False
        Me.versionTextBox.Location = New System.Drawing.Point(12, 143)
        Me.versionTextBox.Name = "versionTextBox"
        Me.versionTextBox.Size = New System.Drawing.Size(156, 20)
        Me.versionTextBox.TabIndex = 25
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ShutterControlButton)
        Me.GroupBox4.Controls.Add(Me.ManualShutterCheckBox)
        Me.GroupBox4.Location = New System.Drawing.Point(860, 43)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(124, 97)
        Me.GroupBox4.TabIndex = 26
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Shutter Control"
        '
        'ManualShutterCheckBox
        '
        Me.ManualShutterCheckBox.AutoSize = True
        Me.ManualShutterCheckBox.Location = New System.Drawing.Point(19, 23)
        Me.ManualShutterCheckBox.Name = "ManualShutterCheckBox"
        Me.ManualShutterCheckBox.Size = New System.Drawing.Size(91, 17)
        Me.ManualShutterCheckBox.TabIndex = 0
        Me.ManualShutterCheckBox.Text = "Manual Mode"
        Me.ManualShutterCheckBox.UseVisualStyleBackColor = True
        '
        'ShutterControlButton
        '
        Me.ShutterControlButton.Enabled = False
        Me.ShutterControlButton.Location = New System.Drawing.Point(19, 52)
        Me.ShutterControlButton.Name = "ShutterControlButton"
        Me.ShutterControlButton.Size = New System.Drawing.Size(84, 23)
        Me.ShutterControlButton.TabIndex = 1
        Me.ShutterControlButton.Text = "Open"
        Me.ShutterControlButton.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(994, 702)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.versionTextBox)
        Me.Controls.Add(Me.modelNumberTextBox)
        Me.Controls.Add(Me.serialTextBox)
        Me.Controls.Add(Me.nameTextBox)
        Me.Controls.Add(Me.descTextBox)
        Me.Controls.Add(Me.groupBox3)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.setupButton)
        Me.Controls.Add(Me.connectButton)
        Me.Controls.Add(Me.saveImageButton)
        Me.Controls.Add(Me.pictureBox1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.pictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ccdTempUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.exposureUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        Me.groupBox3.ResumeLayout(False)
        Me.groupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend label1 As System.Windows.Forms.Label
    Friend WithEvents saveImageButton As System.Windows.Forms.Button
    Friend label2 As System.Windows.Forms.Label
    Friend WithEvents connectButton As System.Windows.Forms.Button
    Friend pictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents setupButton As System.Windows.Forms.Button
    Friend saveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents exposeButton As System.Windows.Forms.Button
    Friend WithEvents tempTimer As System.Windows.Forms.Timer
    Friend WithEvents coolerOnCheckBox As System.Windows.Forms.CheckBox
    Friend label3 As System.Windows.Forms.Label
    Friend WithEvents ccdTempUpDown As System.Windows.Forms.NumericUpDown
    Friend ccdTempTextBox As System.Windows.Forms.TextBox
    Friend heatsinkTextBox As System.Windows.Forms.TextBox
    Friend exposureUpDown As System.Windows.Forms.NumericUpDown
    Friend label4 As System.Windows.Forms.Label
    Friend openShutterCheckBox As System.Windows.Forms.CheckBox
    Friend groupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents westButton As System.Windows.Forms.Button
    Friend WithEvents eastButton As System.Windows.Forms.Button
    Friend WithEvents southButton As System.Windows.Forms.Button
    Friend WithEvents northButton As System.Windows.Forms.Button
    Friend PowerTextBox As System.Windows.Forms.TextBox
    Friend label5 As System.Windows.Forms.Label
    Friend groupBox2 As System.Windows.Forms.GroupBox
    Friend groupBox3 As System.Windows.Forms.GroupBox
    Friend label6 As System.Windows.Forms.Label
    Friend WithEvents filterWheelComboBox As System.Windows.Forms.ComboBox
    Friend descTextBox As System.Windows.Forms.TextBox
    Friend nameTextBox As System.Windows.Forms.TextBox
    Friend serialTextBox As System.Windows.Forms.TextBox
    Friend modelNumberTextBox As System.Windows.Forms.TextBox
    Friend versionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ShutterControlButton As System.Windows.Forms.Button
    Friend WithEvents ManualShutterCheckBox As System.Windows.Forms.CheckBox

End Class
