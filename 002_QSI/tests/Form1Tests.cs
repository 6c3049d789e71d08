/*
 * Tests drive Form1 through its private controls and its private camera field, reached by
 * reflection with UI.Get. They click buttons and raise protected mouse and timer handlers as the
 * window system would for a user. Each test builds a shown form, often connects it, then checks
 * that control changes reach the CCDCamera and that camera values appear in the controls.
 * Exposures finish while the test waits in UI.PumpUntil, and modal windows are captured as
 * "caption: message" strings by UI.Dialogs.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;
using QSICameraLib;
using Xunit;

namespace QSI
{
    public class Form1Tests
    {
        /// <summary>
        /// Handles pending window messages after showing, so startup work queued by Show has run
        /// before a test reads any control.
        /// </summary>
        private static Form1 NewForm()
        {
            Form1 f = new Form1();
            f.Show();
            Application.DoEvents();
            return f;
        }

        /// <summary>
        /// The model is written before the click so that whatever the connect handler reads from
        /// ModelNumber sees it; null keeps the camera's own model.
        /// </summary>
        private static Form1 Connected(string model = null)
        {
            Form1 f = NewForm();
            if (model != null) Cam(f).ModelNumber = model;
            Get<Button>(f, "connectButton").PerformClick();
            return f;
        }

        /// <summary>
        /// Reads the form's own camera instance, so tests can both preset values before connecting
        /// and inspect what the form set.
        /// </summary>
        private static CCDCamera Cam(Form1 f) { return UI.Get<CCDCamera>(f, "cam"); }
        private static T Get<T>(Form1 f, string name) { return UI.Get<T>(f, name); }
        private static void Click(Form1 f, string button) { Get<Button>(f, button).PerformClick(); }

        [Fact]
        public void StartSelectsTheFirstCameraAndDisablesControls()
        {
            using (Form1 f = NewForm())
            {
                Assert.Equal((string)Cam(f).QSISerialNumbers.GetValue(0), Cam(f).QSISelectedDevice);
                Assert.Equal(Cam(f).DriverInfo, Get<TextBox>(f, "versionTextBox").Text);
                foreach (string c in new[] { "exposeButton", "northButton", "manualShutterCheckBox", "DisTrigButton", "AbortTriggerButton", "filterWheelComboBox" })
                    Assert.False(Get<Control>(f, c).Enabled, c);
            }
        }

        [Fact]
        public void ConnectSetsTheCameraUpAndDisconnectClearsIt()
        {
            using (Form1 f = Connected("540"))
            {
                CCDCamera cam = Cam(f);
                Assert.Equal(cam.SerialNumber, Get<TextBox>(f, "serialTextBox").Text);
                Assert.Equal(cam.ModelNumber, Get<TextBox>(f, "modelNumberTextBox").Text);
                Assert.Equal((decimal)cam.SetCCDTemperature, Get<NumericUpDown>(f, "ccdTempUpDown").Value);
                Assert.Equal(cam.Names.Length, Get<ComboBox>(f, "filterWheelComboBox").Items.Count);
                Assert.Equal(AntiBloomingEnum.QSI_ANTIBLOOMING_OFF, cam.AntiBlooming);
                Assert.False(cam.EnableShutterStatusOutput);
                Assert.False(cam.TriggerEnabled);
                Assert.True(Get<RadioButton>(f, "LongTrigButton").Enabled);
                // GetPixelMask returns parallel x and y arrays; the form is expected to have set
                // exactly one point, x 23 and y 40.
                Array x, y;
                cam.GetPixelMask(out x, out y);
                Assert.Equal(new[] { 23 }, x);
                Assert.Equal(new[] { 40 }, y);
                Assert.Equal(ReadoutSpeedEnum.FastReadout, cam.ReadoutSpeed);
                Assert.Equal(CameraGainEnum.CameraGainLow, cam.CameraGain);
                Assert.True(Get<Button>(f, "exposeButton").Enabled && Get<Button>(f, "westButton").Enabled);

                // Checking manual shutter before disconnecting shows that disconnect actively
                // turns the mode off and empties the description box.
                Get<CheckBox>(f, "manualShutterCheckBox").Checked = true;
                Click(f, "connectButton");
                Assert.False(cam.Connected);
                Assert.False(cam.ManualShutterMode);
                Assert.Equal("", Get<TextBox>(f, "descTextBox").Text);
                Assert.False(Get<Button>(f, "exposeButton").Enabled || Get<RadioButton>(f, "LongTrigButton").Enabled);
            }
        }

        [Fact]
        public void AntiBloomingStaysOnForOtherModels()
        {
            using (Form1 f = Connected("583ws"))
                Assert.Equal(AntiBloomingEnum.QSI_ANTIBLOOMING_ON, Cam(f).AntiBlooming);
        }

        /// <summary>
        /// The click only starts the exposure; the expose button being enabled again marks its end,
        /// and pumping messages lets the results reach the UI thread.
        /// </summary>
        private static void Expose(Form1 f)
        {
            Click(f, "exposeButton");
            UI.PumpUntil(() => Get<Button>(f, "exposeButton").Enabled);
        }

        [Fact]
        public void ExposeOnAWorkerShowsTheImageAndItsStartTime()
        {
            using (Form1 f = Connected())
            {
                Get<NumericUpDown>(f, "exposureUpDown").Value = 0.2m;
                Expose(f);
                Assert.Equal(0.2, Cam(f).LastExposureDuration);
                Assert.True(Cam(f).LastExposureLight);
                Bitmap bmp = new Bitmap(Get<PictureBox>(f, "pictureBox1").Image);
                Assert.Equal(255, bmp.GetPixel(7, 11).R);
                Assert.InRange(bmp.GetPixel(0, 0).R, 1, 254);
                // The start time must be set and shown exactly as the camera reports it.
                Assert.NotEqual("", Cam(f).LastExposureStartTime);
                Assert.Equal(Cam(f).LastExposureStartTime, Get<Label>(f, "lastExpLabel").Text);
            }
        }

        [Fact]
        public void SaveImageWritesTheShownImageAsTiff()
        {
            string path = Path.Combine(Path.GetTempPath(), "c4.tif");
            File.Delete(path);
            using (Form1 f = Connected())
            {
                Expose(f);
                // The answer callback types the path and presses Save; exactly one modal window,
                // the save dialog, may appear. RawFormat checks the written content, not the
                // extension.
                Assert.Single(UI.Dialogs(() => Click(f, "saveImageButton"), d => UI.Answer(Get<SaveFileDialog>(f, "saveFileDialog"), path)));
                using (Image img = Image.FromFile(path))
                    Assert.Equal(ImageFormat.Tiff, img.RawFormat);
            }
        }

        [Fact]
        public void SaveImageWithoutCameraOrImageGivesItsMessage()
        {
            using (Form1 f = NewForm())
            {
                Assert.Equal(new[] { "No Image: Camera not connected" }, UI.Dialogs(() => Click(f, "saveImageButton")));
                Click(f, "connectButton");
                Assert.Equal(new[] { "No Image: No image available to save" }, UI.Dialogs(() => Click(f, "saveImageButton")));
            }
        }

        [Fact]
        public void SetupOpensTheCameraDialog()
        {
            using (Form1 f = NewForm())
                Assert.Equal("Camera Setup: ", Assert.Single(UI.Dialogs(() => Click(f, "setupButton"))));
        }

        [Fact]
        public void CoolerSettingsReachTheCameraAndTicksShowItsReadings()
        {
            using (Form1 f = Connected())
            {
                CCDCamera cam = Cam(f);
                Get<CheckBox>(f, "coolerOnCheckBox").Checked = true;
                Get<NumericUpDown>(f, "ccdTempUpDown").Value = -20m;
                Assert.True(cam.CoolerOn);
                Assert.Equal(-20.0, cam.SetCCDTemperature);
                // Calling OnTick directly runs one timer tick without waiting for its interval.
                // Readings show one decimal place, e.g. -19.96 gives "-20.0 C".
                UI.Raise(Get<System.Windows.Forms.Timer>(f, "tempTimer"), "OnTick", EventArgs.Empty);
                Assert.Equal(String.Format("{0:F1} C", cam.CCDTemperature), Get<TextBox>(f, "ccdTempTextBox").Text);
                Assert.Equal(String.Format("{0:F1} C", cam.HeatSinkTemperature), Get<TextBox>(f, "heatsinkTextBox").Text);
                Assert.Equal(String.Format("{0:F1} %", cam.CoolerPower), Get<TextBox>(f, "PowerTextBox").Text);
                Assert.NotEqual(0.0, cam.CoolerPower);
            }
        }

        [Fact]
        public void GuiderButtonsPulseWhilePressed()
        {
            using (Form1 f = Connected())
            {
                string[] buttons = { "northButton", "southButton", "eastButton", "westButton" };
                GuideDirections[] ways = { GuideDirections.guideNorth, GuideDirections.guideSouth, GuideDirections.guideEast, GuideDirections.guideWest };
                MouseEventArgs e = new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0);
                for (int i = 0; i < 4; i++)
                {
                    UI.Raise(Get<Button>(f, buttons[i]), "OnMouseDown", e);
                    Assert.Equal(ways[i], Cam(f).GuideDirection);
                    Assert.Equal(5000, Cam(f).GuideDuration);
                    UI.Raise(Get<Button>(f, buttons[i]), "OnMouseUp", e);
                    Assert.Equal(0, Cam(f).GuideDuration);
                }
            }
        }

        [Fact]
        public void PickingAFilterMovesTheWheel()
        {
            using (Form1 f = Connected())
            {
                Get<ComboBox>(f, "filterWheelComboBox").SelectedIndex = 3;
                Assert.Equal(3, Cam(f).Position);
            }
        }

        [Fact]
        public void ReportedPosition255SelectsTheFirstFilter()
        {
            using (Form1 f = NewForm())
            {
                Cam(f).Position = 255;
                Click(f, "connectButton");
                Assert.Equal(0, Get<ComboBox>(f, "filterWheelComboBox").SelectedIndex);
                Assert.Equal(0, Cam(f).Position);
            }
        }

        [Fact]
        public void ManualShutterModeOpensAndClosesTheShutter()
        {
            using (Form1 f = Connected())
            {
                CCDCamera cam = Cam(f);
                Get<CheckBox>(f, "manualShutterCheckBox").Checked = true;
                Assert.True(cam.ManualShutterMode);
                Click(f, "ManualShutterOpenButton");
                Assert.True(cam.ManualShutterOpen);
                Assert.Equal("Close", Get<Button>(f, "ManualShutterOpenButton").Text);
                Click(f, "ManualShutterOpenButton");
                Assert.False(cam.ManualShutterOpen);
                Get<CheckBox>(f, "manualShutterCheckBox").Checked = false;
                Assert.False(cam.ManualShutterMode);
            }
        }

        [Fact]
        public void TriggerModesAndPolaritiesReachTheCamera()
        {
            using (Form1 f = Connected())
            {
                CCDCamera cam = Cam(f);
                Get<RadioButton>(f, "ShortTrigButton").Checked = true;
                Assert.True(cam.TriggerEnabled);
                Assert.Equal(TriggerModeEnum.qsiTriggerWaitForLowToHigh, cam.TriggerMode);
                Assert.Equal(TriggerPolarityEnum.HighAssertingExposureStarting, cam.TriggerPolarity);
                Get<RadioButton>(f, "LowToHighButton").Checked = true;
                Assert.Equal(TriggerModeEnum.qsiTriggerWaitForLowToHigh, cam.TriggerMode);
                Assert.Equal(TriggerPolarityEnum.LowAssertingExposureStarting, cam.TriggerPolarity);
                Get<RadioButton>(f, "LongTrigButton").Checked = true;
                Assert.Equal(TriggerModeEnum.qsiTriggerWaitForHighToLow, cam.TriggerMode);
                Assert.Equal(TriggerPolarityEnum.LowAssertingExposureStarting, cam.TriggerPolarity);
                Get<RadioButton>(f, "HighToLowButton").Checked = true;
                Assert.Equal(TriggerModeEnum.qsiTriggerWaitForHighToLow, cam.TriggerMode);
                Assert.Equal(TriggerPolarityEnum.HighAssertingExposureStarting, cam.TriggerPolarity);
                Get<RadioButton>(f, "DisTrigButton").Checked = true;
                Assert.False(cam.TriggerEnabled);
            }
        }

        [Fact]
        public void TerminatingALongWaitTriggerDropsTheFrame()
        {
            using (Form1 f = Connected())
            {
                // With the long trigger, the exposure waits for a trigger. The abort is clicked
                // only after the camera is waiting and the button is enabled, so it cannot arrive
                // too early.
                Get<RadioButton>(f, "LongTrigButton").Checked = true;
                var seen = UI.Dialogs(() =>
                {
                    Click(f, "exposeButton");
                    UI.PumpUntil(() => Cam(f).CameraState == CameraStateEnum.cameraWaiting && Get<Button>(f, "AbortTriggerButton").Enabled);
                    Click(f, "AbortTriggerButton");
                    UI.PumpUntil(() => Get<Button>(f, "exposeButton").Enabled);
                });
                // Aborting must give exactly this message, show no image and disable the abort
                // button again.
                Assert.Equal(new[] { "Exposure: Trigger Terminated by User" }, seen);
                Assert.Null(Get<PictureBox>(f, "pictureBox1").Image);
                Assert.False(Get<Button>(f, "AbortTriggerButton").Enabled);
            }
        }

        [Fact]
        public void ShutterStatusOutputFollowsTheBox()
        {
            using (Form1 f = Connected())
            {
                Get<CheckBox>(f, "ShutterStatusCheckBox").Checked = true;
                Assert.True(Cam(f).EnableShutterStatusOutput);
                Get<CheckBox>(f, "ShutterStatusCheckBox").Checked = false;
                Assert.False(Cam(f).EnableShutterStatusOutput);
            }
        }
    }
}
