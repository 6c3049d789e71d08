/*
 * Runs one camera through QSICameraLib from a Windows Forms window. The constructor creates the
 * camera object and selects the first device reported. connectButton_Click toggles the connection
 * and fills or clears the UI, and the other handlers pass cooler, filter, guiding, shutter and
 * trigger settings to the camera. Exposures run on a separate thread in doExposure, which polls
 * ImageReady and then marshals showImage back to the UI thread; showImage turns the raw array into
 * a stretched grayscale bitmap kept in bmp for saving. A one-second timer refreshes the
 * temperature and power readouts, and triggerTerminated is shared between the abort button and the
 * exposure thread.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Threading;
using System.Drawing.Imaging;
using QSICameraLib;




namespace QSI
{
    public partial class Form1 : System.Windows.Forms.Form
    {
        /// <summary>
        /// The camera object that all handlers read and write. It is created once in the
        /// constructor and reused across connects and disconnects.
        /// </summary>
        private CCDCamera cam;
        /// <summary>
        /// The last image built by showImage. saveImageButton_Click writes it out, and the same
        /// object is assigned to pictureBox1.Image.
        /// </summary>
        private Bitmap bmp;
        /// <summary>
        /// Holds the most recent exposure thread; each click of the expose button creates a new
        /// one.
        /// </summary>
        private Thread exposeThread;
        private delegate void MyShowDelegate();
        /// <summary>
        /// Built once in the constructor and passed to Invoke so that showImage runs on the UI
        /// thread.
        /// </summary>
        private MyShowDelegate myShowDelegate;
        /// <summary>
        /// Set by AbortTriggerButton_Click on the UI thread, then read and reset by doExposure on
        /// the worker thread once ImageReady becomes true.
        /// </summary>
        private bool triggerTerminated;
        
        public Form1()
        {
            // Must run first, because the lines after it use the controls that InitializeComponent
            // creates.
            InitializeComponent();
            this.cam = new CCDCameraClass();
            // The timer starts before any connection. tempTimer_Tick checks cam.Connected on each
            // tick and blanks the readouts while disconnected.
            tempTimer.Start();
            openShutterCheckBox.CheckState = CheckState.Checked;
            versionTextBox.Text = cam.DriverInfo;
            int c = cam.QSIDeviceCount;
            int l = cam.QSISerialNumbers.Length;
            // If no serial numbers are reported, no device is selected here.
            if (l > 0)
            {
                // The first serial in the list becomes the selected device, so with two cameras
                // attached the one at index 0 is used.
                string d = (string)cam.QSISerialNumbers.GetValue(0);
                cam.QSISelectedDevice = d;
                d = cam.QSISelectedDevice;
            }
            // Keeps the device controls disabled until a connection succeeds. connectButton_Click
            // then enables them group by group, based on what the camera reports.
            enableUI(false);
            myShowDelegate = new MyShowDelegate(showImage);
            triggerTerminated = false;
            
        }

        /// <summary>
        /// Saves the last displayed image as TIFF. It returns with a message when disconnected and
        /// returns silently when the camera reports cameraError. A missing bitmap or any save
        /// failure ends in the catch with the "No image available" message.
        /// </summary>
        private void saveImageButton_Click(object sender, EventArgs e)
        {
            if (cam.Connected == false)
            {
                MessageBox.Show("Camera not connected", "No Image", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            if(cam.CameraState == CameraStateEnum.cameraError){
                return;
            }
            try
            {
                // Throwing here sends the no-image case to the same catch and message as a save
                // failure.
                if (bmp == null) throw new Exception("No Image");
                saveFileDialog.Filter = "*.tif|*.*";
                saveFileDialog.AddExtension = true;
                saveFileDialog.DefaultExt = ".tif";
                if (saveFileDialog.ShowDialog() == DialogResult.OK) bmp.Save(saveFileDialog.FileName,ImageFormat.Tiff);
            }
            catch (Exception ex)
            {
                System.Console.WriteLine(ex.ToString());
                MessageBox.Show("No image available to save", "No Image", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Toggles the connection. On disconnect, the fields and filter list are cleared and the
        /// controls disabled before Connected is set false. On connect, camera properties decide
        /// which controls become usable, and exceptions raised by the connection steps are shown in
        /// a message box. Several optional settings sit in their own try blocks, so a failure there
        /// does not stop the steps after them.
        /// </summary>
        private void connectButton_Click(object sender, EventArgs e)
        {
            if (cam.Connected)
            {
                connectButton.Text = "Connect";
                descTextBox.Text = "";
                nameTextBox.Text = "";
                serialTextBox.Text = "";
                modelNumberTextBox.Text = "";
                filterWheelComboBox.Items.Clear();
                filterWheelComboBox.Text = "";
                enableUI(false);
                cam.Connected = false;
            }
            else
            {
                try
                {

                    cam.Connected = true;
                    // Connected is read back rather than assumed, so the UI is filled only when
                    // the driver reports a connection.
                    if (cam.Connected)
                    {
                        connectButton.Text = "Disconnect";
                        descTextBox.Text = cam.Description;
                        nameTextBox.Text = cam.Name;
                        serialTextBox.Text = cam.SerialNumber;
                        modelNumberTextBox.Text = cam.ModelNumber;
                        if (cam.HasShutter) manualShutterCheckBox.Enabled = true;
                        else manualShutterCheckBox.Enabled = false;
                        if (cam.CanSetCCDTemperature)
                        {
                            if (cam.CoolerOn) coolerOnCheckBox.CheckState = CheckState.Checked;
                            else coolerOnCheckBox.CheckState = CheckState.Unchecked;
                            // Setting Value here raises ccdTempUpDown_ValueChanged when the value
                            // differs. Because Connected is already true, that handler writes the
                            // value back to the camera.
                            ccdTempUpDown.Value = (decimal)cam.SetCCDTemperature;
                        }
                        // HasFilterWheel alone is not enough; if Names is empty, the combo box
                        // stays disabled.
                        if (cam.HasFilterWheel && cam.Names.Length > 0)
                        {
                            cam.SelectedFilterWheel = "Default";
                            filterWheelComboBox.Items.Clear();
                            for (int k = 0; k < cam.Names.GetLength(0); k++) filterWheelComboBox.Items.Add((string)cam.Names.GetValue(k));
                            // A Position of 255 falls back to the first filter. Changing
                            // SelectedIndex raises filterWheelComboBox_SelectedIndexChanged, which
                            // writes that position to the camera.
                            filterWheelComboBox.SelectedIndex = (cam.Position != 255) ? cam.Position : 0;
                            filterWheelComboBox.Enabled = true;
                        }

                        if (cam.CanPulseGuide)
                        {
                            northButton.Enabled = true;
                            southButton.Enabled = true;
                            eastButton.Enabled = true;
                            westButton.Enabled = true;
                        }

                        cam.EnableShutterStatusOutput = true;
                        exposeButton.Enabled = true;
                        // The exposure step follows the camera's minimum exposure. At 0.03 s or
                        // more the step is 0.01 with two decimals. Below that, a minimum of 0.001
                        // for example gives a step of 0.001 with four decimals.
                        if (cam.MinExposureTime >= 0.03)
                        {
                            exposureUpDown.Increment = (decimal)0.01;
                            exposureUpDown.DecimalPlaces = 2;
                        }
                        else
                        {
                            exposureUpDown.Increment = (decimal)cam.MinExposureTime;
                            exposureUpDown.DecimalPlaces = 4;
                        }
                        // Anti-blooming is switched off only when the first three characters of
                        // the model number match one of the four listed values, and errors from
                        // that setter are ignored. A model number shorter than three characters
                        // makes Substring throw, which lands in the outer catch.
                        if (cam.ModelNumber.Substring(0, 3) == "520" || cam.ModelNumber.Substring(0, 3) == "540" || cam.ModelNumber.Substring(0, 3) == "620" || cam.ModelNumber.Substring(0, 3) == "640")
                        {
                            try
                            {
                                cam.AntiBlooming = AntiBloomingEnum.QSI_ANTIBLOOMING_OFF;
                            }
                            catch (System.Exception)
                            { }
                        }

                        try
                        {
                            ShutterStatusCheckBox.Enabled = true;
                            // Setting Checked to false raises ShutterStatusCheckBox_CheckedChanged
                            // only if the box was checked; the next line turns the output off
                            // directly either way.
                            ShutterStatusCheckBox.Checked = false;
                            cam.EnableShutterStatusOutput = false;
                            try
                            {

                                // Starts with trigger mode cancelled, matching the designer
                                // default of Trigger Disabled. The polarity buttons stay disabled
                                // until a short or long trigger is chosen.
                                cam.CancelTriggerMode();
                                DisTrigButton.Enabled = true;
                                ShortTrigButton.Enabled = true;
                                LongTrigButton.Enabled = true;
                                HighToLowButton.Enabled = false;
                                LowToHighButton.Enabled = false;
                            }
                            catch (System.Exception err2)
                            {
                                System.Console.WriteLine(err2.ToString());
                            }
                        }
                        catch
                        {

                        }
                    

                        // set and get mask
                        cam.MaskPixels = true;
                        cam.MaskPixels = false;
                        System.Array x, y;
                        cam.GetPixelMask(out x, out y);
                        int[] ix = new int[1];
                        int[] iy = new int[1];
                        ix[0] = 23;
                        iy[0] = 40;
                        cam.SetPixelMask(ix, iy);
                        cam.MaskPixels = false;
                       

                        try
                        {
                            // Readout speed and gain have their own try block, so a camera that
                            // rejects them still finishes connecting.
                            cam.ReadoutSpeed = ReadoutSpeedEnum.FastReadout;
                            cam.CameraGain = CameraGainEnum.CameraGainLow;
                        }
                        catch (Exception e2)
                        {
                            System.Console.WriteLine(e2.ToString());
                        }

                    }
                }

                catch (Exception ex)
                {
                    System.Console.WriteLine(ex.ToString());
                    MessageBox.Show("Cannot connect to camera: " + ex.Message, "Connection", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        /// <summary>
        /// Must run on the UI thread because it updates lastExpLabel and pictureBox1; doExposure
        /// reaches it through myShowDelegate. It copies the camera's two-dimensional array,
        /// computes the mean and deviation, and writes a 32-bit ARGB bitmap with equal blue, green
        /// and red bytes.
        /// </summary>
        private void showImage()
        {

            if (((Array)cam.ImageArray).Rank != 2)
            {
                MessageBox.Show("Invalid image array - wrong rank", "Show Image", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            int nx = cam.NumX;
            int ny = cam.NumY;
            lastExpLabel.Text = cam.LastExposureStartTime;
            int[,] img = new int[nx, ny];
            // Array.Copy treats both arrays as flat sequences of nx*ny elements, so ImageArray
            // must hold at least that many values of a type assignable to int.
            System.Array.Copy((Array)cam.ImageArray, img, nx * ny);
            double mean = 0;
            double minpixel = 0;
            double maxpixel = 0;
            double sum = 0;
            double stdDev = 0;
            for (int y = 0; y < ny; y++)
            {
                for (int x = 0; x < nx; x++) sum += img[x, y];
            }
            mean = sum / (nx * ny);
            for (int y = 0; y < ny; y++)
            {
                for (int x = 0; x < nx; x++) stdDev += Math.Pow((mean - img[x, y]), 2);
            }
            // The sample standard deviation: the square root of the summed squares over (n - 1).
            stdDev = Math.Sqrt(stdDev / ((nx * ny) - 1));
            // The preview stretch keeps mean ± 3 deviations, clamped to 0..65535. Example: mean
            // 1000 and deviation 100 give 700..1300 and scale = 65535 / 600 ≈ 109.2. Pixel 1000
            // maps to 127, 1300 and above to 255, and 700 and below to 0.
            minpixel = mean - (stdDev * 3.0);
            if (minpixel < 0) minpixel = 0;
            maxpixel = mean + (stdDev * 3.0);
            if (maxpixel > 65535) maxpixel = 65535;
            double range = maxpixel - minpixel;
            bmp = new Bitmap(nx, ny, PixelFormat.Format32bppArgb);
            Rectangle rect = new Rectangle(0, 0, nx, ny);
            BitmapData bmpData = bmp.LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb);
            IntPtr ptr = bmpData.Scan0;
            // Four bytes per pixel, laid out row by row, so each row of values is nx*4 bytes. For
            // 32-bit formats this matches the bitmap's stride, so one Marshal.Copy fills the whole
            // bitmap.
            int bytes = bmp.Width * bmp.Height * 4;
            byte[] values = new byte[bytes];

            byte b;
            int i;
            double v1;
            // The stretch first maps minpixel..maxpixel onto 0..65535, then rescales to 0..255.
            // Together the two steps equal (v - minpixel) * 255 / range.
            double scale = 65535.0 / range;
            for (int y = 0; y < ny; y++)
            {
                for (int x = 0; x < nx; x++)

                {
                    v1 = img[x, y];
                    v1 = (v1 - minpixel) * scale;
                    if (v1 < 0) v1 = 0;
                    v1 = v1 * 255.0 / 65535.0;
                    if (v1 > 255) v1 = 255;
                    b = (byte)(v1);
                    // A 32bppArgb buffer stores blue, green, red and alpha in that order. Writing
                    // b to the first three bytes and 255 to the fourth gives an opaque gray.
                    i = ((y * nx) + x) * 4;
                    values[i + 0] = b;
                    values[i + 1] = b;
                    values[i + 2] = b;
                    values[i + 3] = 255;
                }
            }
            System.Runtime.InteropServices.Marshal.Copy(values, 0, ptr, bytes);

            bmp.UnlockBits(bmpData);



            // The image shown before is released as this one replaces it.
            if (pictureBox1.Image != null) pictureBox1.Image.Dispose();
            pictureBox1.Image = bmp;
            pictureBox1.Update();
        }

        private void setupButton_Click(object sender, EventArgs e)
        {
            cam.SetupDialog();
        }

        /// <summary>
        /// Disables the button before the thread starts, so a second click cannot start another
        /// exposure. doExposure enables it again when it finishes.
        /// </summary>
        private void exposeButton_Click(object sender, EventArgs e)
        {
            exposeButton.Enabled = false;
            exposeThread = new Thread(new ThreadStart(this.doExposure));
            exposeThread.Start();
        }

        /// <summary>
        /// Runs on the worker thread and changes controls only through Invoke. It starts the
        /// exposure with the chosen duration and shutter state, polls ImageReady every 10 ms, and
        /// then either reports a terminated trigger or shows the image. Camera errors appear in a
        /// message box, and in the connected branch the abort and expose buttons are restored at
        /// the end whatever the outcome.
        /// </summary>
        private void doExposure()
        {
            if (cam.Connected == false)
            {
                // This branch only shows a message and does not enable the expose button again.
                this.Invoke(new Action(() =>
                {
                    MessageBox.Show("Camera not connected", "Exposure", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }));
            }
            else
            {
                try
                {
                    exposeButton.Invoke(new MethodInvoker(delegate { exposeButton.Enabled = false; })); // disable expose button in ui thread
                    // The abort button is enabled only when the long-wait trigger is selected.
                    if (LongTrigButton.Checked == true)
                        AbortTriggerButton.Invoke(new MethodInvoker(delegate { AbortTriggerButton.Enabled = true; }));
                    triggerTerminated = false;
                    cam.StartExposure((double)exposureUpDown.Value, openShutterCheckBox.CheckState == CheckState.Checked);
                    // The loop has no timeout. It ends when the camera reports ImageReady, or when
                    // a call throws.
                    while (!cam.ImageReady)
                    {
                        Thread.Sleep(10);
                    }
                    // The flag separates a terminated trigger from a real image, so nothing is
                    // shown in that case.
                    if (triggerTerminated == true)
                    {
                        triggerTerminated = false;
                        this.Invoke(new Action(() =>
                        {
                            MessageBox.Show("Trigger Terminated by User", "Exposure", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }));
                        AbortTriggerButton.Invoke(new MethodInvoker(delegate { AbortTriggerButton.Enabled = false; })); // disable abort button in ui thread
                        exposeButton.Invoke(new MethodInvoker(delegate { exposeButton.Enabled = true; })); // enable expose button in ui thread
                        return;

                    }

                    // Invoke blocks until showImage finishes on the UI thread, so the buttons are
                    // re-enabled below only after the new picture is in place.
                    exposeButton.Invoke(myShowDelegate);
                }
                catch (Exception expError)
                {
                    this.Invoke(new Action(() =>
                    {
                        MessageBox.Show("No Exposure, : " + expError.Message, "Exposure", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }));
                }
                AbortTriggerButton.Invoke(new MethodInvoker(delegate { AbortTriggerButton.Enabled = false; })); // disable abort button in ui thread
                exposeButton.Invoke(new MethodInvoker(delegate { exposeButton.Enabled = true; })); // enable expose button in ui thread
            }
        }

        /// <summary>
        /// Fires every 1000 ms under the designer settings. Values get one decimal, so -9.96 shows
        /// as "-10.0 C".
        /// </summary>
        private void tempTimer_Tick(object sender, EventArgs e)
        {
            if (cam.Connected)
            {
                ccdTempTextBox.Text = String.Format("{0:F1} C", cam.CCDTemperature);
                heatsinkTextBox.Text = String.Format("{0:F1} C", cam.HeatSinkTemperature);
                PowerTextBox.Text = String.Format("{0:F1} %", cam.CoolerPower);
              
            }
            else
            {
                ccdTempTextBox.Text = "";
                heatsinkTextBox.Text = "";
                PowerTextBox.Text = "";
            }

        }

        /// <summary>
        /// Acts only while connected. The CheckState set during connect from CoolerOn therefore
        /// writes that same value back to the camera.
        /// </summary>
        private void coolerOnCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (cam.Connected) cam.CoolerOn = coolerOnCheckBox.CheckState == CheckState.Checked;
        }

        private void ccdTempUpDown_ValueChanged(object sender, EventArgs e)
        {
            if (cam.Connected && cam.CanSetCCDTemperature) cam.SetCCDTemperature = (double)ccdTempUpDown.Value;
        }

        /// <summary>
        /// Guiding is press-and-hold. Mouse down starts a 5000 ms pulse and mouse up sends a 0 ms
        /// pulse in the same direction; the south, east and west handlers repeat this pattern.
        /// </summary>
        private void northButton_MouseDown(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideNorth, 5000);
        }

        private void northButton_MouseUp(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideNorth, 0);
        }

        private void southButton_MouseDown(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideSouth, 5000);
        }

        private void southButton_MouseUp(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideSouth, 0);
        }

        private void eastButton_MouseDown(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideEast, 5000);
        }

        private void eastButton_MouseUp(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideEast, 0);
        }

        private void westButton_MouseDown(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideWest, 5000);
        }

        private void westButton_MouseUp(object sender, MouseEventArgs e)
        {
            if (cam.Connected && cam.CanPulseGuide) cam.PulseGuide(GuideDirections.guideWest, 0);
        }

        /// <summary>
        /// The combo index is used directly as the filter position, so the items must stay in the
        /// order of Names as filled at connect.
        /// </summary>
        private void filterWheelComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cam.Connected)
            {
                filterWheelComboBox.Update();
                cam.Position = (short)filterWheelComboBox.SelectedIndex;
            }
        }

        /// <summary>
        /// Uses the button's own text as the shutter state: "Open" opens the shutter and relabels
        /// the button "Close", and the reverse. It acts only when connected, the camera has a
        /// shutter, and manual mode is checked.
        /// </summary>
        private void ManualShutterOpenButton_Click(object sender, EventArgs e)
        {
            if (cam.Connected)
            {
                if (cam.HasShutter)
                {
                    if (manualShutterCheckBox.Checked == true)
                    {
                        if(ManualShutterOpenButton.Text=="Open") 
                        {
                            cam.ManualShutterOpen = true;
                            ManualShutterOpenButton.Text = "Close";
                        }
                        else
                        {
                            cam.ManualShutterOpen = false;
                            ManualShutterOpenButton.Text = "Open";
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Switches the camera into or out of manual shutter mode, and enables the Open button only
        /// while manual mode is on.
        /// </summary>
        private void manualShutterCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (cam.Connected)
            {
                if (cam.HasShutter)
                {
                    if (manualShutterCheckBox.Checked == true)
                    {
                        cam.ManualShutterMode = true;
                        ManualShutterOpenButton.Enabled = true;
                    }
                    else
                    {
                        cam.ManualShutterMode = false;
                        ManualShutterOpenButton.Enabled = false;
                    }
                }
            }
        }


        /// <summary>
        /// Sets the guiding, exposure, filter, shutter and trigger controls to one state. Setting
        /// manualShutterCheckBox.Checked raises manualShutterCheckBox_CheckedChanged. That handler
        /// changes the camera's manual mode only while connected, and on disconnect this method
        /// runs before Connected is set false.
        /// </summary>
        private void enableUI(bool enable)
        {
            northButton.Enabled = enable;
            southButton.Enabled = enable;
            eastButton.Enabled = enable;
            westButton.Enabled = enable;
            exposeButton.Enabled = enable;
            filterWheelComboBox.Enabled = enable;
            manualShutterCheckBox.Enabled = enable;
            manualShutterCheckBox.Checked = enable;
            ManualShutterOpenButton.Enabled = enable;
            
            DisTrigButton.Enabled = enable;
            ShortTrigButton.Enabled = enable;
            LongTrigButton.Enabled = enable;
            HighToLowButton.Enabled = enable;
            LowToHighButton.Enabled = enable;
            AbortTriggerButton.Enabled = enable;
        }

        /// <summary>
        /// Writes the checkbox state straight to the camera without checking Connected.
        /// </summary>
        private void ShutterStatusCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (ShutterStatusCheckBox.Checked) cam.EnableShutterStatusOutput = true;
            else cam.EnableShutterStatusOutput = false;
        }

        /// <summary>
        /// CheckedChanged fires when the button is checked and when it is unchecked, so this
        /// handler also runs when Trigger Disabled loses its check to another mode.
        /// </summary>
        private void DisTrigButton_CheckedChanged(object sender, EventArgs e)
        {
            cam.CancelTriggerMode();
            HighToLowButton.Enabled = false;
            LowToHighButton.Enabled = false;
            AbortTriggerButton.Enabled = false;

        }

        /// <summary>
        /// The short-wait trigger passes WaitForLowToHigh, with the polarity taken from whichever
        /// polarity button is checked.
        /// </summary>
        private void ShortTrigButton_CheckedChanged(object sender, EventArgs e)
        {
            HighToLowButton.Enabled = true;
            LowToHighButton.Enabled = true;
            if (HighToLowButton.Checked) cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForLowToHigh, TriggerPolarityEnum.HighAssertingExposureStarting);
            else cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForLowToHigh, TriggerPolarityEnum.LowAssertingExposureStarting);

        }

        /// <summary>
        /// The long-wait trigger passes WaitForHighToLow, with the same polarity choice.
        /// </summary>
        private void LongTrigButton_CheckedChanged(object sender, EventArgs e)
        {
            HighToLowButton.Enabled = true;
            LowToHighButton.Enabled = true;

            if (HighToLowButton.Checked) cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForHighToLow, TriggerPolarityEnum.HighAssertingExposureStarting);
            else cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForHighToLow, TriggerPolarityEnum.LowAssertingExposureStarting);
        }

        /// <summary>
        /// Enables trigger mode again with the high-asserting polarity and keeps the short-wait
        /// mode if it is checked; otherwise the long-wait mode is passed. Because both polarity
        /// handlers also fire on uncheck, a polarity switch calls EnableTriggerMode twice.
        /// </summary>
        private void HighToLowButton_CheckedChanged(object sender, EventArgs e)
        {
            if (ShortTrigButton.Checked) cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForLowToHigh, TriggerPolarityEnum.HighAssertingExposureStarting);
            else cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForHighToLow, TriggerPolarityEnum.HighAssertingExposureStarting);

        }

        private void LowToHighButton_CheckedChanged(object sender, EventArgs e)
        {
            if (ShortTrigButton.Checked) cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForLowToHigh, TriggerPolarityEnum.LowAssertingExposureStarting);
            else cam.EnableTriggerMode(TriggerModeEnum.qsiTriggerWaitForHighToLow, TriggerPolarityEnum.LowAssertingExposureStarting);

        }

        /// <summary>
        /// The flag is set after the terminate call. Once ImageReady turns true, doExposure sees
        /// the flag and skips showing an image.
        /// </summary>
        private void AbortTriggerButton_Click(object sender, EventArgs e)
        {
            cam.TerminatePendingTrigger();
            triggerTerminated = true;

        }

       
    }
}
