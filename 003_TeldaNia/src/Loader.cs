namespace TeldaNia
{
    /// <summary>
    /// Loader takes a camera serial number and firmware, and does the loading if able.
    /// </summary>
    internal class Loader
    {
        /// <summary>
        /// Constructor.
        /// </summary>
        public Loader()
        {
        }

        /// <summary>
        /// Loads hex file onto camera.
        /// </summary>
        /// <param name="serialNum"></param>
        /// <param name="firmware"></param>
        /// <returns></returns>
        public bool LoadHex(string serialNum, ref FirmwareSet.Firmware firmware)
        {
            return load(serialNum, ref firmware, false);
        }

        /// <summary>
        /// Load EEPROM file onto camera.
        /// </summary>
        /// <param name="serialNum"></param>
        /// <param name="firmware"></param>
        /// <returns></returns>
        public bool LoadEEPROM(string serialNum, ref FirmwareSet.Firmware firmware)
        {
            return load(serialNum, ref firmware, true);
        }

        /// <summary>
        /// Load file (hex or EEPROM) onto camera.
        /// </summary>
        /// <param name="serialNum"></param>
        /// <param name="firmware"></param>
        /// <param name="eeprom"></param>
        /// <returns></returns>
        private bool load(string serialNum, ref FirmwareSet.Firmware firmware, bool eeprom)
        {
            bool success = false;

            try {
                // Any exception here, including a bad firmware image or camera open failure, is
                // reported only as a false return.
                IntelHexFile ihf = IntelHexFile.FromFirmware(ref firmware);
                // The serial number is passed as both the second and third constructor arguments.
                DORVILIACamera camera = new DORVILIACamera("", serialNum, serialNum);

                // Progress reporting.
                camera.LoadProgress += new DORVILIACamera.LoadProgressEvent(loadProgressEvent);

                if (eeprom) {
                    success = camera.LoadEEPROM(ref ihf);
                } else {
                    success = camera.LoadFirmware(ref ihf);
                }

                // Detaching and closing run only on the success path; after an exception neither
                // is reached.
                camera.LoadProgress -= new DORVILIACamera.LoadProgressEvent(loadProgressEvent);
                camera.Close();
            } catch (System.Exception) {
                success = false;
            }

            return success;
        }

        /// <summary>
        /// Progress reporting.
        /// </summary>
        /// <param name="source"></param>
        /// <param name="lpa"></param>
        private void loadProgressEvent(object source, LoadProgressArgs lpa)
        {
            // Copying to a local keeps the null check and the invoke on the same delegate if a
            // subscriber detaches in between.
            LoadProgressEvent handler = LoadProgress;
            if (handler != null)
                handler.Invoke(this, lpa);
        }

        public delegate void LoadProgressEvent(object source, LoadProgressArgs args);
        public event LoadProgressEvent LoadProgress;
    }
}
