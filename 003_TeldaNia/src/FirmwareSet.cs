namespace TeldaNia
{
    public class FirmwareSet
    {
        /// <summary>
        /// One firmware image: its header fields and its Intel HEX record lines.
        /// </summary>
        public class Firmware
        {
            public string Title { get; set; }
            public string Version { get; set; }
            public string Checksum { get; set; }
            public string TargetModel { get; set; }
            public string TargetHWVersion { get; set; }
            public string Hex { get; set; }
        }
    }
}
