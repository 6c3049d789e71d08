// Stand-in for the camera driver library QSICameraLib (a Windows-only COM driver that is not to
// be had here, and there is no camera). It simulates one camera whose answers are computed from
// what the demos set: cooler, filter wheel, guider, shutter, trigger modes and exposures.
using System;
using System.Windows.Forms;

namespace QSICameraLib
{
    public enum CameraStateEnum { cameraIdle, cameraWaiting, cameraExposing, cameraError }
    public enum GuideDirections { guideNorth, guideSouth, guideEast, guideWest }
    public enum AntiBloomingEnum { QSI_ANTIBLOOMING_ON, QSI_ANTIBLOOMING_OFF }
    public enum ReadoutSpeedEnum { HighImageQuality, FastReadout }
    public enum CameraGainEnum { CameraGainHigh, CameraGainLow }
    // Without a trigger input, a low-to-high wait (the short wait) fires at once and a
    // high-to-low wait (the long wait) holds the exposure until TerminatePendingTrigger.
    public enum TriggerModeEnum { qsiTriggerWaitForLowToHigh, qsiTriggerWaitForHighToLow }
    public enum TriggerPolarityEnum { HighAssertingExposureStarting, LowAssertingExposureStarting }

    public class CCDCamera
    {
        private const double Ambient = 20.0;
        private DateTime exposureEnd = DateTime.MaxValue;
        private double duration;
        private bool light;
        private bool triggerHeld;

        public string DriverInfo { get { return "Camera driver stand-in 1.0"; } }
        public int QSIDeviceCount { get { return 1; } }
        public Array QSISerialNumbers { get { return new string[] { SerialNumber }; } }
        public string QSISelectedDevice { get; set; }
        public string Description { get { return "Simulated CCD camera " + ModelNumber; } }
        public string Name { get { return "CCD Camera"; } }
        public string SerialNumber { get { return "00501234"; } }
        public string ModelNumber { get; set; } = "583ws";
        public bool Connected { get; set; }

        public CameraStateEnum CameraState
        {
            get
            {
                if (triggerHeld) return CameraStateEnum.cameraWaiting;
                return DateTime.Now < exposureEnd ? CameraStateEnum.cameraExposing : CameraStateEnum.cameraIdle;
            }
        }

        public bool CanSetCCDTemperature { get { return true; } }
        public bool CoolerOn { get; set; }
        public double SetCCDTemperature { get; set; } = -10.0;
        /// <summary>
        /// The sensor is at its set point the moment the cooler is on, though never more than 45
        /// degrees below the fixed 20 degree ambient, where a real sensor cools gradually. A set
        /// point of -10 gives -10 C, 66.7% power and a 23.3 C heat sink.
        /// </summary>
        public double CCDTemperature { get { return CoolerOn ? Math.Max(SetCCDTemperature, Ambient - 45.0) : Ambient; } }
        public double CoolerPower { get { return CoolerOn ? Math.Min(100.0, (Ambient - CCDTemperature) * 100.0 / 45.0) : 0.0; } }
        public double HeatSinkTemperature { get { return Ambient + CoolerPower * 0.05; } }

        public bool FilterWheelConnected { get { return true; } }
        public bool HasFilterWheel { get { return true; } }
        public Array Names { get { return new string[] { "Luminance", "Red", "Green", "Blue", "H-alpha" }; } }
        public short Position { get; set; }
        public string SelectedFilterWheel { get; set; }

        public bool CanPulseGuide { get { return true; } }
        public GuideDirections GuideDirection { get; private set; }
        public int GuideDuration { get; private set; } = -1;
        public void PulseGuide(GuideDirections direction, int duration)
        {
            // Only stores the direction and duration for reading back; no guide pulse is timed, so
            // the call returns at once.
            GuideDirection = direction;
            GuideDuration = duration;
        }

        public bool HasShutter { get { return true; } }
        public bool ManualShutterMode { get; set; }
        public bool ManualShutterOpen { get; set; }
        public bool EnableShutterStatusOutput { get; set; }

        public bool CanStopExposure { get { return true; } }
        public bool CanAbortExposure { get { return true; } }
        public double MinExposureTime { get { return 0.03; } }
        public double MaxExposureTime { get { return 3600.0; } }
        public int NumX { get { return 320; } }
        public int NumY { get { return 240; } }
        public string LastExposureStartTime { get; private set; } = "";
        public double LastExposureDuration { get { return duration; } }
        public bool LastExposureLight { get { return light; } }

        public AntiBloomingEnum AntiBlooming { get; set; }
        public ReadoutSpeedEnum ReadoutSpeed { get; set; }
        public CameraGainEnum CameraGain { get; set; }
        public bool MaskPixels { get; set; }
        private Array maskX = new int[0], maskY = new int[0];
        public void GetPixelMask(out Array x, out Array y) { x = maskX; y = maskY; }
        public void SetPixelMask(Array x, Array y) { maskX = x; maskY = y; }

        public bool TriggerEnabled { get; private set; }
        public TriggerModeEnum TriggerMode { get; private set; }
        public TriggerPolarityEnum TriggerPolarity { get; private set; }
        public void EnableTriggerMode(TriggerModeEnum mode, TriggerPolarityEnum polarity)
        {
            TriggerEnabled = true;
            TriggerMode = mode;
            TriggerPolarity = polarity;
        }
        public void CancelTriggerMode() { TriggerEnabled = false; }

        public void StartExposure(double seconds, bool openShutter)
        {
            // Unlike the driver, this neither checks Connected nor rejects durations outside
            // MinExposureTime and MaxExposureTime.
            duration = seconds;
            light = openShutter;
            triggerHeld = TriggerEnabled && TriggerMode == TriggerModeEnum.qsiTriggerWaitForHighToLow;
            if (!triggerHeld) begin();
        }

        // Releases a held long-wait trigger: the exposure starts now.
        public void TerminatePendingTrigger()
        {
            if (!triggerHeld) return;
            triggerHeld = false;
            begin();
        }

        private void begin()
        {
            LastExposureStartTime = DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss.fff");
            exposureEnd = DateTime.Now.AddSeconds(duration);
        }

        public bool ImageReady { get { return !triggerHeld && DateTime.Now >= exposureEnd; } }

        // Bias and a fixed pattern, plus (for light frames) sky and stars that grow with the duration.
        public Array ImageArray
        {
            get
            {
                int[,] img = new int[NumX, NumY];
                for (int x = 0; x < NumX; x++)
                    for (int y = 0; y < NumY; y++)
                    {
                        double v = 100 + (x * 31 + y * 17) % 64;
                        if (light)
                            v += duration * (200 + ((x % 40 == 7 && y % 30 == 11) ? 20000 : 10 * ((x + y) % 16)));
                        img[x, y] = (int)Math.Min(65535, v);
                    }
                return img;
            }
        }

        public void SetupDialog()
        {
            using (Form f = new Form())
            {
                f.Text = "Camera Setup";
                f.Controls.Add(new Label
                {
                    Dock = DockStyle.Fill,
                    Text = string.Format("Model {0}\nSerial {1}\nCooler {2}, set point {3:F1} C\nFilter position {4}\nAnti-blooming {5}\nReadout {6}, gain {7}",
                        ModelNumber, SerialNumber, CoolerOn ? "on" : "off", SetCCDTemperature, Position, AntiBlooming, ReadoutSpeed, CameraGain)
                });
                f.ShowDialog();
            }
        }
    }

    public class CCDCameraClass : CCDCamera
    {
    }
}
