using System.Text;

namespace TeldaNia
{
    /// <summary>
    /// Features the camera keeps in its settings memory, read from the copy that the camera's
    /// Open() has just read.
    /// </summary>
    public class CameraFeatures
    {
        private const int EEPROMProductNumber = 0x0010;
        private const int ProductNumberLength = 8;
        private DORVILIACamera camera;

        public CameraFeatures(DORVILIACamera camera)
        {
            this.camera = camera;
        }

        /// <summary>
        /// The product number stored in the settings memory, as printable characters up to the
        /// first other byte; "" when none is stored (erased memory reads 0xFF).
        /// </summary>
        public string GetModelNumber()
        {
            StringBuilder model = new StringBuilder();
            for (int i = 0; i < ProductNumberLength; i++)
            {
                byte b = camera.EEPROM[EEPROMProductNumber + i];
                if (b < 0x20 || b > 0x7E)
                    break;
                model.Append((char)b);
            }
            return model.ToString().Trim();
        }
    }
}
