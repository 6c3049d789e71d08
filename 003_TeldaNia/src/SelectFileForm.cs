/*
 * Sets the page's label and file filter from wizData.LoadFileType, and keeps Next enabled only
 * while the text box names an existing file. On Next it reads that file into wizData according to
 * the load type, records its name, sets the wizard state to LoadProgress and closes. Back picks
 * Start or AdvConfig from the load type. Both buttons only set WizState and close the form.
 */
using System;
using System.IO;
using System.Windows.Forms;

namespace TeldaNia
{
    /// <summary>
    /// Picks the file for the load that wizData.LoadFileType names and reads it into wizData.
    /// </summary>
    public partial class SelectFileForm : Form
    {
        private WizData wizData;

        public SelectFileForm(ref WizData wizData)
        {
            InitializeComponent();
            this.wizData = wizData;

            // Every type other than Hex, XSVF and Bin, EepromBin included, takes the default label
            // and filter.
            switch (wizData.LoadFileType)
            {
                case WizData.LoadType.Hex:
                    FileLabel.Text = "Firmware file";
                    openFileDialog.Filter = "Firmware files (*.hex)|*.hex|All files (*.*)|*.*";
                    break;
                case WizData.LoadType.XSVF:
                    FileLabel.Text = "FPGA configuration (XSVF) file";
                    openFileDialog.Filter = "XSVF files (*.xsvf)|*.xsvf|All files (*.*)|*.*";
                    break;
                case WizData.LoadType.Bin:
                    FileLabel.Text = "Feature file";
                    openFileDialog.Filter = "Feature files (*.bin)|*.bin|All files (*.*)|*.*";
                    break;
                default:
                    FileLabel.Text = "EEPROM image file";
                    openFileDialog.Filter = "EEPROM images (*.bin)|*.bin|All files (*.*)|*.*";
                    break;
            }
            // HexFileName holds the Documents folder at first, then the last file chosen.
            openFileDialog.InitialDirectory = Directory.Exists(wizData.HexFileName) ?
                wizData.HexFileName : Path.GetDirectoryName(wizData.HexFileName);
        }

        private void BrowseButton_Click(object sender, EventArgs e)
        {
            // Only OK copies the chosen name. Cancel leaves the current text, and with it the
            // state of Next.
            if (openFileDialog.ShowDialog() == DialogResult.OK)
                FileNameTB.Text = openFileDialog.FileName;
        }

        private void FileNameTB_TextChanged(object sender, EventArgs e)
        {
            // TextChanged fires both for typing and for Browse setting Text, so both paths gate
            // Next the same way. An empty string or a folder path makes File.Exists return false
            // and leaves Next disabled.
            NextButton.Enabled = File.Exists(FileNameTB.Text);
        }

        private void BackButton_Click(object sender, EventArgs e)
        {
            // A firmware load goes back to Start. Every other type goes back to AdvConfig.
            wizData.WizState = (wizData.LoadFileType == WizData.LoadType.Hex) ?
                WizData.WizardState.Start : WizData.WizardState.AdvConfig;
            Close();
        }

        private void NextButton_Click(object sender, EventArgs e)
        {
            string fileName = FileNameTB.Text;
            // XSVF and Resource have no case, so nothing is read here for them.
            switch (wizData.LoadFileType)
            {
                case WizData.LoadType.Hex:
                    wizData.HexFile = IntelHexFile.FromFile(fileName);
                    break;
                case WizData.LoadType.EepromBin:
                    wizData.HexFile = IntelHexFile.FromEepromBinFile(fileName);
                    break;
                case WizData.LoadType.Bin:
                    wizData.FeatureList = new FeatureFile(fileName).Features;
                    break;
            }
            // An XSVF file is played from its name.
            wizData.HexFileName = fileName;
            // The state is set before Close, so whatever reads WizState once the form has closed
            // sees LoadProgress.
            wizData.WizState = WizData.WizardState.LoadProgress;
            Close();
        }
    }
}
