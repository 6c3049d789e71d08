/*
 * Holds the state a multi-step load wizard carries between steps (its current step, what kind of
 * data to load and from which file, a feature list and a camera), and declares byte-addressed read
 * and write access to a camera EEPROM.
 */
using System.Collections.Generic;
using System.IO.Ports;
using System.Net.Sockets;
using System.Resources;
using System.Windows.Forms;

namespace TeldaNia {
    public class WizData {
        public DORVILIACamera Cam;

        public enum LoadType { None, Hex, Bin, XSVF, EepromBin, Resource };
        public enum WizardState { Start, AdvConfig, SpecifyFilename, LoadProgress, Reboot, Exit };

        /// <summary>
        /// Starts at the first step with no load type chosen; the name and feature list begin empty
        /// rather than null, while HexFile and Cam stay null until assigned.
        /// </summary>
        public WizData() {
            WizState = WizardState.Start;
            LoadFileType = LoadType.None;

            HexFile = null;
            HexFileName = string.Empty;
            
            FeatureList = new List<FeatureFile.Feature>();
        }

        public WizardState WizState { get; set; }
        public string HexFileName { get; set; }
        public IntelHexFile HexFile { get; set; }
        public LoadType LoadFileType { get; set; }
        public List<FeatureFile.Feature> FeatureList { get; set; }
    }

    public interface ICameraEeprom {
        byte EepromRead(ushort address);
        void EepromWrite(ushort address, byte value);
        int EepromLength { get; }
        byte[] EepromToByteArray();
    }
}
